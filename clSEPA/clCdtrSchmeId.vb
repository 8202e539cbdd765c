''' <summary>
''' Writes a creditor scheme identification as the XML fragment CdtrSchmeId/Id/PrvtId/Othr, with the
''' identifier in Id and the fixed scheme name "SEPA" under SchmeNm/Prtry. GetXMLNode builds the
''' plain fragment. GetErrorNode builds the same tree for a separate error document and adds error
''' elements under the Othr Id when the identifier fails either of two checks, which also sets
''' ErrorOccured. The caller appends the returned node into the document it passed in.
''' </summary>
Public Class clCdtrSchmeId
    Private pId As String
    Public Property Id() As String
        Get
            Return pId
        End Get
        Set(ByVal value As String)
            pId = value
        End Set
    End Property
    Public ReadOnly Property Prtry() As String
        Get
            Return "SEPA"
        End Get
    End Property

    ''' <summary>
    ''' Nodes are created by the document passed in because an XmlNode can only be appended within
    ''' its owner document. Returns Nothing after logging if anything fails.
    ''' </summary>
    Public Function GetXMLNode(ByVal MyDocument As Xml.XmlDocument) As Xml.XmlNode
        Try
            Dim MyCdtrSchmeIdElement As Xml.XmlNode = MyDocument.CreateElement("CdtrSchmeId")

            Dim MyIdElement As Xml.XmlNode = MyDocument.CreateElement("Id")
            MyCdtrSchmeIdElement.AppendChild(MyIdElement)
            Dim MyPrvtIdElement As Xml.XmlNode = MyDocument.CreateElement("PrvtId")
            MyIdElement.AppendChild(MyPrvtIdElement)
            Dim MyOthrElement As Xml.XmlNode = MyDocument.CreateElement("Othr")
            MyPrvtIdElement.AppendChild(MyOthrElement)
            Dim MyOthrIdElement As Xml.XmlNode = MyDocument.CreateElement("Id")
            MyOthrIdElement.InnerText = Id
            MyOthrElement.AppendChild(MyOthrIdElement)
            Dim MySchmeNmElement As Xml.XmlNode = MyDocument.CreateElement("SchmeNm")
            MyOthrElement.AppendChild(MySchmeNmElement)
            Dim PrtryElement As Xml.XmlNode = MyDocument.CreateElement("Prtry")
            PrtryElement.InnerText = Prtry
            MySchmeNmElement.AppendChild(PrtryElement)


            Return MyCdtrSchmeIdElement

        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' GetErrorNode sets this and nothing in the class clears it, so after one failing call it
    ''' stays True for the rest of the object's life.
    ''' </summary>
    Private pErrorOccured As Boolean = False

    Public ReadOnly Property ErrorOccured As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property

    Public Function GetErrorNode(ByVal MyErrorDoc As Xml.XmlDocument) As Xml.XmlNode
        Try
            Dim MyCdtrSchmeIdElement As Xml.XmlNode = MyErrorDoc.CreateElement("CdtrSchmeId")
            Dim MyIdElement As Xml.XmlNode = MyErrorDoc.CreateElement("Id")
            MyCdtrSchmeIdElement.AppendChild(MyIdElement)
            Dim MyPrvtIdElement As Xml.XmlNode = MyErrorDoc.CreateElement("PrvtId")
            MyIdElement.AppendChild(MyPrvtIdElement)
            Dim MyOthrElement As Xml.XmlNode = MyErrorDoc.CreateElement("Othr")
            MyPrvtIdElement.AppendChild(MyOthrElement)
            Dim MyOthrIdElement As Xml.XmlNode = MyErrorDoc.CreateElement("Id")
            ' Error elements appended below follow this text, giving mixed content: the identifier
            ' text, then Error or ErrorRegx children.
            MyOthrIdElement.InnerText = Id
            MyOthrElement.AppendChild(MyOthrIdElement)

            Dim MyErrorMessage As String = String.Empty
            Dim xElement As Xml.XmlNode
            Dim CI As CreditorIdentifier = New CreditorIdentifier
            ' The two checks run independently, so one Id can receive both an Error and an
            ' ErrorRegx child.
            If Not CI.ValidateCI(Id) Then
                xElement = MyErrorDoc.CreateElement("Error")
                xElement.InnerText = "@ERROR: Die Gläubiger-ID konnte nicht validiert werden."
                MyOthrIdElement.AppendChild(xElement)
                pErrorOccured = True
            End If

            ' isValueOK checks Id with the RestrictedPersonIdentifierSEPA rule. The text in
            ' MyErrorMessage afterwards becomes the content of the ErrorRegx element.
            If Not isValueOK("Id", Id, enTypeRegEx.RestrictedPersonIdentifierSEPA, MyErrorMessage) Then
                xElement = MyErrorDoc.CreateElement("ErrorRegx")
                xElement.InnerText = "@ERROR: " & MyErrorMessage
                MyOthrIdElement.AppendChild(xElement)
                pErrorOccured = True
            End If

            Dim MySchmeNmElement As Xml.XmlNode = MyErrorDoc.CreateElement("SchmeNm")
            MyOthrElement.AppendChild(MySchmeNmElement)
            Dim PrtryElement As Xml.XmlNode = MyErrorDoc.CreateElement("Prtry")
            PrtryElement.InnerText = Prtry
            MySchmeNmElement.AppendChild(PrtryElement)


            Return MyCdtrSchmeIdElement

        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

End Class
