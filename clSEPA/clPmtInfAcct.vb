' Builds the account element of a payment block, and a matching error-report element for the same
' account. Both methods name the element after the enKind value given to the constructor and nest
' the IBAN inside an Id child. The error variant also runs three independent IBAN checks and hangs
' each failure under the IBAN element. ErrorOccured reports whether any of those checks has
' failed, so it means something only after GetErrorNode has run.
Imports System.Xml
Imports clSEPA.sharedFunctions

Public Class clPmtInfAcct
    Inherits clAcct

    Private pCcy As String = "EUR"
    ''' <summary>
    ''' Set by GetErrorNode and never cleared in this class, so once True it stays True for the life
    ''' of the object.
    ''' </summary>
    Private pErrorOccured As Boolean = False

    Public Property Ccy() As String
        Get
            Return pCcy
        End Get
        Set(ByVal value As String)
            pCcy = value
        End Set
    End Property

    Public Sub New(ByVal xKind As enKind)
        MyBase.New(xKind)
    End Sub

    Public Overrides Function GetXMLNode(MyDocument As XmlDocument) As XmlNode
        Try
            ' Kind.ToString gives the enKind member name, so that name becomes the tag and the
            ' result is Kind, then Id, then IBAN holding the value.
            Dim MyNode As XmlNode = MyDocument.CreateElement(Me.Kind.ToString)
            Dim MyID As XmlNode = MyDocument.CreateElement("Id")
            MyNode.AppendChild(MyID)
            Dim MyIBAN As XmlNode = MyDocument.CreateElement("IBAN")
            MyIBAN.InnerText = Me.IBAN
            MyID.AppendChild(MyIBAN)
            Return MyNode
        Catch ex As Exception
            ' Any exception is logged and Nothing is returned, so callers must check for Nothing
            ' before appending the node.
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

    Public Overrides ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property

    Public Overrides Function GetErrorNode(ByVal MyErrorDoc As XmlDocument) As XmlNode
        Dim tmperr As String

        Dim MyErrorNode As XmlNode
        Dim MyNode As XmlNode

        Try
            MyErrorNode = MyErrorDoc.CreateElement(Me.Kind.ToString)
            Dim MyID As XmlNode = MyErrorDoc.CreateElement("Id")
            MyErrorNode.AppendChild(MyID)

            tmperr = String.Empty

            Dim MyIBAN As XmlNode = MyErrorDoc.CreateElement("IBAN")
            MyIBAN.InnerText = Me.IBAN
            MyID.AppendChild(MyIBAN)

            ' The three checks are not exclusive: a 35-character IBAN can collect this Error, the
            ' validation Error and an ErrorRegx child together, all under the IBAN element after
            ' its text.
            If Me.IBAN.Length > 34 Then
                MyNode = MyErrorDoc.CreateElement("Error")
                MyNode.InnerText = "@ERROR: Die IBAN darf nur 34 Zeichen lang sein."
                MyIBAN.AppendChild(MyNode)
                pErrorOccured = True
            End If

            Dim oIBAN As New IBAN(Me.IBAN)
            If Not oIBAN.ValidateIBAN(Me.IBAN) Then
                MyNode = MyErrorDoc.CreateElement("Error")
                MyNode.InnerText = "@ERROR: Die IBAN konnte nicht validiert werden."
                MyIBAN.AppendChild(MyNode)
                pErrorOccured = True
            End If

            If Not isValueOK("IBAN", Me.IBAN, enTypeRegEx.IBAN2007Identifier, tmperr) Then
                MyNode = MyErrorDoc.CreateElement("ErrorRegx")
                MyNode.InnerText = "@ERROR: " & tmperr
                MyIBAN.AppendChild(MyNode)
                pErrorOccured = True
            End If

            Return MyErrorNode
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

End Class
