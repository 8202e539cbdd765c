''' <summary>
''' Assembles a SEPA direct-debit initiation message (pain.008.002.02) from one group header and a
''' list of payment-information blocks, and writes it to disk. GenerateSEPAMessage first totals the
''' blocks into the header. It then builds two parallel XmlDocuments with the same root and
''' namespaces: one from each part's GetXMLNode and one from its GetErrorNode, which marks invalid
''' values. If the header or any block reports ErrorOccured, only the marked document is saved, as
''' ERROR_&lt;MsgId&gt;.xml. Otherwise the plain one is saved as &lt;MsgId&gt;.xml. Both go into a
''' Lastschrift subfolder of the given path.
''' </summary>
Public Class clLastschrift
    Private pGrpHdr As clGrpHdr
    Public Property GrpHdr As clGrpHdr
        Get
            Return pGrpHdr
        End Get
        Set(ByVal value As clGrpHdr)
            pGrpHdr = value
        End Set
    End Property

    Private pPmtInf As List(Of clPmtInfLS)
    Public Property PmtInf As List(Of clPmtInfLS)
        Get
            Return pPmtInf
        End Get
        Set(ByVal value As List(Of clPmtInfLS))
            pPmtInf = value
        End Set
    End Property

    Private pErrorOccured As Boolean
    Public ReadOnly Property ErrorOccured As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property

    ''' <summary>
    ''' Recomputes CtrlSum and NbOfTxs from scratch as sums over PmtInf, discarding earlier header
    ''' values. Blocks with sums 100.50 and 20 and with 3 and 1 transactions give 120.50 and 4. An
    ''' exception stops the loop with partial totals and is not logged.
    ''' </summary>
    Private Sub fillGroupHeader()
        Try
            GrpHdr.CtrlSum = 0

            GrpHdr.NbOfTxs = 0

            For Each Item As clPmtInfLS In PmtInf
                GrpHdr.CtrlSum += Item.CtrlSum
                GrpHdr.NbOfTxs += Item.NbOfTxs
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Sub GenerateSEPAMessage(ByVal xPath As String)
        Try
            ' ErrPath gets xPath with exactly one trailing backslash.
            ErrPath = IIf(xPath.EndsWith("\"), xPath, xPath & "\")
            Dim MyDoc As New Xml.XmlDocument
            Dim MyErrorDoc As New Xml.XmlDocument
            ' This call must come before GrpHdr.GetXMLNode so the header carries the totals.
            fillGroupHeader()

            ' Declare Header Elements
            Dim MyDocumentElement As Xml.XmlElement = MyDoc.CreateElement("Document")
            Dim MyDocumentErrorElement As Xml.XmlElement = MyErrorDoc.CreateElement("Document")
            MyDoc.AppendChild(MyDocumentElement)
            MyErrorDoc.AppendChild(MyDocumentErrorElement)
            Dim MyXmlnsAttribute As Xml.XmlAttribute = MyDoc.CreateAttribute("xmlns")
            MyXmlnsAttribute.Value = "urn:iso:std:iso:20022:tech:xsd:pain.008.002.02"
            MyDocumentElement.Attributes.Append(MyXmlnsAttribute)

            Dim MyXmlnsErrorAttribute As Xml.XmlAttribute = MyErrorDoc.CreateAttribute("xmlns")
            MyXmlnsErrorAttribute.Value = "urn:iso:std:iso:20022:tech:xsd:pain.008.002.02"
            MyDocumentErrorElement.Attributes.Append(MyXmlnsErrorAttribute)

            MyXmlnsAttribute = MyDoc.CreateAttribute("xmlns:xsi")
            MyXmlnsAttribute.Value = "http://www.w3.org/2001/XMLSchema-instance"
            MyDocumentElement.Attributes.Append(MyXmlnsAttribute)

            MyXmlnsErrorAttribute = MyErrorDoc.CreateAttribute("xmlns:xsi")
            MyXmlnsErrorAttribute.Value = "http://www.w3.org/2001/XMLSchema-instance"
            MyDocumentErrorElement.Attributes.Append(MyXmlnsErrorAttribute)

            MyXmlnsAttribute = MyDoc.CreateAttribute("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance")
            MyXmlnsAttribute.Value = "urn:iso:std:iso:20022:tech:xsd:pain.008.002.02 pain.008.002.02.xsd"
            MyDocumentElement.Attributes.Append(MyXmlnsAttribute)

            MyXmlnsErrorAttribute = MyErrorDoc.CreateAttribute("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance")
            MyXmlnsErrorAttribute.Value = "urn:iso:std:iso:20022:tech:xsd:pain.008.002.02 pain.008.002.02.xsd"
            MyDocumentErrorElement.Attributes.Append(MyXmlnsErrorAttribute)

            Dim MyCstmrDrctDbtInitnElement As Xml.XmlElement = MyDoc.CreateElement("CstmrDrctDbtInitn")
            Dim MyCstmrDrctDbtInitnErrorElement As Xml.XmlElement = MyErrorDoc.CreateElement("CstmrDrctDbtInitn")
            MyDocumentElement.AppendChild(MyCstmrDrctDbtInitnElement)
            MyDocumentErrorElement.AppendChild(MyCstmrDrctDbtInitnErrorElement)

            Dim Declaration As Xml.XmlDeclaration = MyDoc.CreateXmlDeclaration("1.0", "UTF-8", String.Empty)
            Dim ErrorDeclaration As Xml.XmlDeclaration = MyErrorDoc.CreateXmlDeclaration("1.0", "UTF-8", String.Empty)

            ' Inserting before the document element puts the declaration first, and its UTF-8
            ' matches the encoding of the writers below.
            MyDoc.InsertBefore(Declaration, MyDoc.DocumentElement)
            MyErrorDoc.InsertBefore(ErrorDeclaration, MyErrorDoc.DocumentElement)

            'MessageHeader
            MyCstmrDrctDbtInitnElement.AppendChild(GrpHdr.GetXMLNode(MyDoc))
            MyCstmrDrctDbtInitnErrorElement.AppendChild(GrpHdr.GetErrorNode(MyErrorDoc))

            If GrpHdr.ErrorOccured Then
                pErrorOccured = True
            End If

            ' Each block is added to both documents in the same order, which keeps them parallel.
            ' One block with an error is enough to switch to the error file.
            For Each item As clPmtInfLS In PmtInf
                MyCstmrDrctDbtInitnElement.AppendChild(item.GetXMLNode(MyDoc))
                MyCstmrDrctDbtInitnErrorElement.AppendChild(item.GetErrorNode(MyErrorDoc))
                If item.ErrorOccured Then
                    pErrorOccured = True
                End If
            Next

            ' Both "D:\Export" and "D:\Export\" lead to "D:\Export\Lastschrift\". CreateDirectory
            ' also creates any missing parent folders.
            If Not IO.Directory.Exists(IIf(xPath.EndsWith("\"), xPath & "Lastschrift\", xPath & "\Lastschrift\")) Then
                IO.Directory.CreateDirectory(IIf(xPath.EndsWith("\"), xPath & "Lastschrift\", xPath & "\Lastschrift\"))
            End If

            ' pErrorOccured is never reset, so once an error has been seen, later calls on this
            ' object also write the error file.
            If ErrorOccured Then
                ' A file with the same name is overwritten because append is False.
                ' UTF8Encoding(False) writes no byte-order mark.
                Using MyErrorWriter As New IO.StreamWriter(IIf(xPath.EndsWith("\"), xPath & "Lastschrift\", xPath & "\Lastschrift\") & "ERROR_" & GrpHdr.MsgId & ".xml", False, New System.Text.UTF8Encoding(False))
                    MyErrorDoc.Save(MyErrorWriter)
                End Using
            Else
                Using MyWriter As New IO.StreamWriter(IIf(xPath.EndsWith("\"), xPath & "Lastschrift\", xPath & "\Lastschrift\") & GrpHdr.MsgId & ".xml", False, New System.Text.UTF8Encoding(False))
                    MyDoc.Save(MyWriter)
                End Using
            End If

        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try
    End Sub

    Public Sub New()
        pGrpHdr = New clGrpHdr
        pPmtInf = New List(Of clPmtInfLS)

    End Sub
    Public Sub New(ByVal FirmaID As Integer)
        pGrpHdr = New clGrpHdr
        pPmtInf = New List(Of clPmtInfLS)
        pGrpHdr = New clGrpHdr(FirmaID)
    End Sub

End Class
