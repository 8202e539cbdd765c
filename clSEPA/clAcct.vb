''' <summary>
''' Models an account whose IBAN is written into the XML output, under an outer element named after
''' the account kind. GetXMLNode builds the output shape Kind/Id/IBAN. GetErrorNode builds the same
''' shape and adds an Error or ErrorRegx child under IBAN for each failed check. ErrorOccured
''' reflects those checks only after GetErrorNode has run, and once set it stays True, since nothing
''' resets it.
''' </summary>
Public Class clAcct
    Private pIBAN As String = String.Empty
    ''' <summary>
    ''' The enum member's name, through ToString, becomes the tag of the outer element in both node
    ''' builders.
    ''' </summary>
    Friend Kind As sharedFunctions.enKind
    Private pErrorOccured As Boolean = False
    Property IBAN() As String
        Get
            Return pIBAN
        End Get
        Set(ByVal value As String)
            pIBAN = value
        End Set
    End Property

    Sub New(ByVal xKind As sharedFunctions.enKind)
        Kind = xKind
    End Sub

    Public Overridable Function GetXMLNode(ByVal MyDocument As Xml.XmlDocument) As Xml.XmlNode
        Try
            Dim MyNode As Xml.XmlNode
            Dim MyElement As Xml.XmlNode
            Dim ReturnNode As Xml.XmlNode
            ReturnNode = MyDocument.CreateElement(Kind.ToString)
            MyElement = MyDocument.CreateElement("Id")
            ReturnNode.AppendChild(MyElement)
            MyNode = MyDocument.CreateElement("IBAN")
            MyNode.InnerText = Me.IBAN
            MyElement.AppendChild(MyNode)
            ' On any exception the error is logged and Nothing is returned, so callers never
            ' receive a partial node.
            Return ReturnNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

    Public Overridable ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property
    Public Overridable Function GetErrorNode(ByVal MyErrorDoc As Xml.XmlDocument) As Xml.XmlNode
        Try
            Dim ReturnNode As Xml.XmlNode
            Dim errMsg As String
            Dim errNode As Xml.XmlNode
            Dim MyNode As Xml.XmlNode
            ReturnNode = MyErrorDoc.CreateElement(Kind.ToString)
            MyNode = MyErrorDoc.CreateElement("Id")
            ReturnNode.AppendChild(MyNode)
            errMsg = String.Empty
            Dim myElement As Xml.XmlNode
            myElement = MyErrorDoc.CreateElement("IBAN")
            myElement.InnerText = Me.IBAN
            MyNode.AppendChild(myElement)
            ' An IBAN longer than 34 characters, for example one of 35, gets this Error child. The
            ' later checks still run, so one IBAN can carry several error children.
            If Me.IBAN.Length > 34 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Die IBAN darf nur 34 Zeichen lang sein."
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            ' Validation is handed to clSEPA.IBAN.ValidateIBAN, and only its Boolean result
            ' decides whether an Error child is added.
            Dim myIBAN As New clSEPA.IBAN(Me.IBAN)
            If Not myIBAN.ValidateIBAN(Me.IBAN) Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Die IBAN konnte nicht validiert werden."
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If

            ' This is a pattern check against the IBAN2007Identifier expression. The text added is
            ' whatever errMsg holds after the call, prefixed with @ERROR:.
            If Not sharedFunctions.isValueOK("IBAN", Me.IBAN, sharedFunctions.enTypeRegEx.IBAN2007Identifier, errMsg) Then
                errNode = MyErrorDoc.CreateElement("ErrorRegx")
                errNode.InnerText = "@ERROR: " & errMsg
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If

            Return ReturnNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

End Class
