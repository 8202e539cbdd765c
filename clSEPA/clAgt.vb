''' <summary>
''' Models a financial institution agent identified by a BIC, following the same two-builder pattern
''' as the account class. GetXMLNode emits Kind/FinInstnId/BIC, and GetErrorNode emits that shape
''' with error children attached under BIC. ErrorOccured is meaningful only after GetErrorNode has
''' run, and because it is only ever set to True, it stays set for the object's lifetime.
''' </summary>
Public Class clAgt
    Private pBIC As String = String.Empty
    ''' <summary>
    ''' This is fixed by the constructor, and its enum member name becomes the outer element's tag.
    ''' </summary>
    Private Kind As sharedFunctions.enKind

    Private pErrorOccured As Boolean = False
    Property BIC() As String
        Get
            Return pBIC
        End Get
        Set(ByVal value As String)
            pBIC = value
        End Set
    End Property
    Sub New(ByVal xKind As sharedFunctions.enKind)
        Kind = xKind
    End Sub

    Public Function GetXMLNode(ByVal MyDocument As Xml.XmlDocument) As Xml.XmlNode
        Try
            Dim MyNode As Xml.XmlNode
            Dim MyElement As Xml.XmlNode
            Dim ReturnNode As Xml.XmlNode
            ReturnNode = MyDocument.CreateElement(Kind.ToString)
            MyElement = MyDocument.CreateElement("FinInstnId")
            ReturnNode.AppendChild(MyElement)
            MyNode = MyDocument.CreateElement("BIC")
            MyNode.InnerText = Me.BIC
            MyElement.AppendChild(MyNode)
            Return ReturnNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

    Public ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property

    Public Function GetErrorNode(ByVal MyErrorDoc As Xml.XmlDocument) As Xml.XmlNode
        Try

            Dim ReturnNode As Xml.XmlNode
            Dim errMsg As String
            Dim errNode As Xml.XmlNode
            Dim MyNode As Xml.XmlNode
            ReturnNode = MyErrorDoc.CreateElement(Kind.ToString)
            MyNode = MyErrorDoc.CreateElement("FinInstnId")
            ReturnNode.AppendChild(MyNode)
            errMsg = String.Empty

            Dim myElement As Xml.XmlNode
            myElement = MyErrorDoc.CreateElement("BIC")
            myElement.InnerText = Me.BIC
            MyNode.AppendChild(myElement)
            ' Only lengths 8 and 11 pass. A 10-character BIC differs from both and gets an Error
            ' child, and an empty BIC fails the same way.
            If BIC.Length <> 8 And BIC.Length <> 11 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: BIC kann nur 8 oder 11 Zeichen lang sein!"
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            ' This runs whatever the length result, so a single BIC can collect both an Error and
            ' an ErrorRegx child. The message comes from errMsg after the call.
            If Not sharedFunctions.isValueOK("BIC", Me.BIC, sharedFunctions.enTypeRegEx.BICIdentifier, errMsg) Then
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
