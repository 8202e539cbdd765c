''' <summary>
''' Holds the payment identification, whose end-to-end ID is fetched once in the constructor and
''' cannot be changed afterward. GetXMLNode writes the ID as PmtId/EndToEndId. GetErrorNode writes
''' the same structure and adds Error or ErrorRegx children for an empty, overlong or
''' pattern-failing ID. As in the other parts, ErrorOccured is set only by GetErrorNode and never
''' cleared.
''' </summary>
Public Class clPmtID
    Private pEndToEnd As String = String.Empty
    ReadOnly Property EndToEnd() As String
        Get
            Return pEndToEnd
        End Get
    End Property
    Sub New()
        ' The ID is requested once here with kind ETE, and since there is no setter, every later
        ' node uses this same value.
        pEndToEnd = sharedFunctions.getNewID(sharedFunctions.enIdKind.ETE)
    End Sub

    Public Function GetXMLNode(ByVal MyDocument As Xml.XmlDocument) As Xml.XmlNode
        Try
            Dim ReturnNode As Xml.XmlNode
            Dim myNode As Xml.XmlNode
            ReturnNode = MyDocument.CreateElement("PmtId")
            myNode = MyDocument.CreateElement("EndToEndId")
            myNode.InnerText = Me.EndToEnd
            ReturnNode.AppendChild(myNode)
            Return ReturnNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function
    Private pErrorOccured As Boolean = False
    ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property
    Function GetErrorNode(ByVal MyErrorDoc As Xml.XmlDocument) As Xml.XmlNode
        Try
            Dim ReturnNode As Xml.XmlNode
            Dim errMsg As String
            Dim errNode As Xml.XmlNode
            ReturnNode = MyErrorDoc.CreateElement("PmtId")
            errMsg = String.Empty

            Dim myElement As Xml.XmlNode
            myElement = MyErrorDoc.CreateElement("EndToEndId")
            myElement.InnerText = Me.EndToEnd
            ReturnNode.AppendChild(myElement)
            ' Empty and overlong are mutually exclusive, so at most one of these two Error
            ' children appears. The regex check below still runs in every case.
            If Me.EndToEnd.Length = 0 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Keine ETE ID!"
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            ' A 36-character ID, for example, fails here, and 35 is the largest length allowed.
            If Me.EndToEnd.Length > 35 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: ETE ID zu lang. Maximal 35 Zeicehn!"
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            ' This is a pattern check against RestrictedIdentificationSEPA1. The errMsg text
            ' returned from the call becomes the ErrorRegx content.
            If Not sharedFunctions.isValueOK("EndToEnd", Me.EndToEnd, sharedFunctions.enTypeRegEx.RestrictedIdentificationSEPA1, errMsg) Then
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
