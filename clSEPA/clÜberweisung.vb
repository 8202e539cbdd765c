' Builds a SEPA credit-transfer initiation message in the pain.001.002.03 layout and saves it as
' an XML file. clÜberweisung holds one group header and a list of payment-information blocks. Each
' block holds transactions whose amounts are clAmt objects. GenerateSEPAMessage builds two
' documents side by side: a clean one from each part's GetXMLNode, and a diagnostic one from each
' part's GetErrorNode, where failed checks appear as Error or ErrorRegx child elements. Each part
' sets its own ErrorOccured flag only while its GetErrorNode runs, and parents read the children's
' flags afterwards. The result decides which of the two documents is written.
Option Explicit On
Option Infer On
Imports System.IO
Imports System.Text
Imports System.Xml
Public Class clÜberweisung
#Region "Properties"
    Private pGrpHdr As New clGrpHdr
    Public Property GrpHdr() As clGrpHdr
        Get
            Return pGrpHdr
        End Get
        Set(value As clGrpHdr)
            pGrpHdr = value
        End Set
    End Property
    ''' <summary>
    ''' Blocks are written in list order, so the order of this list is the order of PmtInf elements
    ''' in the file. The setter can replace the whole list.
    ''' </summary>
    Private pPmtInf As New List(Of clPmtInfÜW)
    Public Property PmtInf() As List(Of clPmtInfÜW)
        Get
            Return pPmtInf
        End Get
        Set(value As List(Of clPmtInfÜW))
            pPmtInf = value
        End Set
    End Property
    ''' <summary>
    ''' This flag is only ever set to True, in GenerateSEPAMessage. After one failing run, every
    ''' later run on the same instance also writes the error document.
    ''' </summary>
    Private pErrorOccured As Boolean
    Public ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the header totals from the blocks' derived counts and sums. For example, blocks
    ''' with 3 transactions totalling 150.00 and 2 totalling 75.50 give NbOfTxs 5 and CtrlSum
    ''' 225.50. Any exception is swallowed, which can leave partial totals.
    ''' </summary>
    Private Sub fillGroupHeader()
        Try
            'CtrlSum und NbOfTxs vom Header setzen
            GrpHdr.CtrlSum = 0
            GrpHdr.NbOfTxs = 0
            For Each mPmtInf As clPmtInfÜW In PmtInf
                GrpHdr.CtrlSum += mPmtInf.CtrlSum
                GrpHdr.NbOfTxs += mPmtInf.NbOfTxs
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' SEPA-Überweisungssatz erstellen
    ''' </summary>
    ''' <param name="xPath">Erstellungspfad, Pfad, in welchem ein Ordner "Ueberweisung" angelegt wird</param>
    Public Sub GenerateSEPAMessage(ByVal xPath As String)
        Try
            ' The shared ErrPath is set before anything else and always ends in a backslash, so
            ' "C:\out" becomes "C:\out\".
            sharedFunctions.ErrPath = CStr(IIf(xPath.EndsWith("\"), xPath, xPath & "\"))
            ' Both documents are built in lockstep. Every node added to one has a counterpart in
            ' the other, created by the matching document.
            Dim MyDocument As New XmlDocument
            Dim MyErrorDoc As New XmlDocument
            ' Must run before the header nodes are created, so that the header carries the current
            ' totals.
            fillGroupHeader()
            'nodes bilden
            Dim Document As XmlElement = MyDocument.CreateElement("Document")
            Dim ErrorDocument As XmlElement = MyErrorDoc.CreateElement("Document")
            'nodes ausgeben (document)
            MyDocument.AppendChild(Document)
            MyErrorDoc.AppendChild(ErrorDocument)
            Dim attr As XmlAttribute
            'attribute einfügen
            attr = MyDocument.CreateAttribute("xmlns")
            attr.Value = "urn:iso:std:iso:20022:tech:xsd:pain.001.002.03"
            Document.Attributes.Append(attr)
            attr = MyErrorDoc.CreateAttribute("xmlns")
            attr.Value = "urn:iso:std:iso:20022:tech:xsd:pain.001.002.03"
            ErrorDocument.Attributes.Append(attr)
            attr = MyDocument.CreateAttribute("xmlns:xsi")
            attr.Value = "http://www.w3.org/2001/XMLSchema-instance"
            Document.Attributes.Append(attr)
            attr = MyErrorDoc.CreateAttribute("xmlns:xsi")
            attr.Value = "http://www.w3.org/2001/XMLSchema-instance"
            ErrorDocument.Attributes.Append(attr)
            ' The three-argument overload places schemaLocation in the XML Schema instance
            ' namespace with the xsi prefix.
            attr = MyDocument.CreateAttribute("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance")
            attr.Value = "urn:iso:std:iso:20022:tech:xsd:pain.001.002.03 pain.001.002.03.xsd"
            Document.Attributes.Append(attr)
            attr = MyErrorDoc.CreateAttribute("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance")
            attr.Value = "urn:iso:std:iso:20022:tech:xsd:pain.001.002.03 pain.001.002.03.xsd"
            ErrorDocument.Attributes.Append(attr)
            'nodes bilden
            Dim CstmrCdtTrfInitn As XmlElement = MyDocument.CreateElement("CstmrCdtTrfInitn")
            Dim ErrorCstmrCdtTrfInitn As XmlElement = MyErrorDoc.CreateElement("CstmrCdtTrfInitn")
            Document.AppendChild(CstmrCdtTrfInitn)
            ErrorDocument.AppendChild(ErrorCstmrCdtTrfInitn)
            'XML-Deklaration einbauen
            Dim spXmlDec As XmlDeclaration = MyDocument.CreateXmlDeclaration("1.0", "UTF-8", String.Empty)
            Dim erXmlDec As XmlDeclaration = MyErrorDoc.CreateXmlDeclaration("1.0", "UTF-8", String.Empty)
            MyDocument.InsertBefore(spXmlDec, MyDocument.DocumentElement)
            MyErrorDoc.InsertBefore(erXmlDec, MyErrorDoc.DocumentElement)
            'nodes anhängen
            CstmrCdtTrfInitn.AppendChild(GrpHdr.GetXMLNode(MyDocument))
            ErrorCstmrCdtTrfInitn.AppendChild(GrpHdr.GetErrorNode(MyErrorDoc))
            ' The header's flag is read only after GetErrorNode has run, because that call is what
            ' sets it.
            If Me.GrpHdr.ErrorOccured Then pErrorOccured = True
            ' For each block, the clean node and the error node are produced. The block's flag is
            ' then read, which only works because GetErrorNode has just run.
            For Each mPmtInf As clPmtInfÜW In PmtInf
                CstmrCdtTrfInitn.AppendChild(mPmtInf.GetXMLNode(MyDocument))
                ErrorCstmrCdtTrfInitn.AppendChild(mPmtInf.GetErrorNode(MyErrorDoc))
                'Bei jedem Node auf ErrorOccured prüfen
                If mPmtInf.ErrorOccured Then pErrorOccured = True
            Next
            ' The output folder is "Ueberweisung" under xPath, with or without a trailing
            ' backslash. For example, "C:\out" gives "C:\out\Ueberweisung\". It is created when
            ' missing.
            If Not Directory.Exists(IIf(xPath.EndsWith("\"), xPath & "Ueberweisung\", xPath & "\Ueberweisung\")) Then
                Directory.CreateDirectory(IIf(xPath.EndsWith("\"), xPath & "Ueberweisung\", xPath & "\Ueberweisung\"))
            End If

            ' Writes either ERROR_<MsgId>.xml or <MsgId>.xml, never both. The file is overwritten
            ' if it exists, and UTF8Encoding(False) writes no byte-order mark.
            If Me.ErrorOccured Then
                Using MyStreamWriter As StreamWriter = New StreamWriter(IIf(xPath.EndsWith("\"), xPath & "Ueberweisung\", xPath & "\Ueberweisung\") & "ERROR_" & Me.GrpHdr.MsgId & ".xml", False, New UTF8Encoding(False))
                    MyErrorDoc.Save(MyStreamWriter)
                End Using
            Else
                Using MyStreamWriter As StreamWriter = New StreamWriter(IIf(xPath.EndsWith("\"), xPath & "Ueberweisung\", xPath & "\Ueberweisung\") & Me.GrpHdr.MsgId & ".xml", False, New UTF8Encoding(False))
                    MyDocument.Save(MyStreamWriter)
                End Using
            End If
        Catch ex As Exception
            ' Any exception ends the run after logging. No file may have been written, and
            ' ErrorOccured does not reflect the exception.
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try
    End Sub
#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Replaces the default header with one built from FirmaID. The parameterless constructor keeps
    ''' the default clGrpHdr.
    ''' </summary>
    Public Sub New(ByVal FirmaID As Integer)
        GrpHdr = New clGrpHdr(FirmaID)
    End Sub
End Class
''' <summary>
''' One payment-information block: one debtor with account and agent, one execution date, and a list
''' of transactions. It exports the block either plainly or with validation markers.
''' </summary>
Public Class clPmtInfÜW
#Region "Properties"
    Private pZahlungsdaten_Nr As String = String.Empty
    Public Property Zahlungsdaten_Nr As String
        Get
            Return pZahlungsdaten_Nr
        End Get
        Set(value As String)
            pZahlungsdaten_Nr = value
        End Set
    End Property
    Private pPmtInfId As String = String.Empty
    Public Property PmtInfId As String
        Get
            Return pPmtInfId
        End Get
        Set(value As String)
            pPmtInfId = value
        End Set
    End Property
    ''' <summary>
    ''' Fixed to "TRF", so the later check against "TRF" depends only on this getter.
    ''' </summary>
    Public ReadOnly Property PmtMtd As String
        Get
            Return "TRF"
        End Get
    End Property
    ''' <summary>
    ''' Kept as text. GetErrorNode accepts only the exact lowercase strings "true" and "false".
    ''' </summary>
    Private pBatchBooking As String = "true"
    Public Property BatchBooking As String
        Get
            Return pBatchBooking
        End Get
        Set(value As String)
            pBatchBooking = value
        End Set
    End Property
    Private pNbOfTxs As Integer
    ''' <summary>
    ''' Die Anzahl der Transaktionen pro Satz
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Kann nicht gesetzt werden, wird automatisch berechnet.</remarks>
    Public ReadOnly Property NbOfTxs As Integer
        Get
            'Die Anzahl der Transaktionen = Anzahl der Trx im Satz
            Return Me.CdtTrfTxInf.Count
        End Get
    End Property
    ''' <summary>
    ''' Die Kontrollsumme pro Satz (Summe über alle Trx des Satzes)
    ''' </summary>
    ''' <returns>Kontrollsumme</returns>
    ''' <remarks>Kann nicht gesetzt werden, wird berechnet</remarks>
    Public ReadOnly Property CtrlSum() As Decimal
        Get
            ' Recomputed on every read from each transaction's Amt.InstdAmt. For example, 100.00
            ' and 49.99 give 149.99. An empty list gives 0, which GetErrorNode reports.
            Dim Rueck As Decimal = 0.0
            For Each mCdtTrfTxInf As clCdtTrfTxInf In Me.CdtTrfTxInf
                Rueck += mCdtTrfTxInf.Amt.InstdAmt
            Next
            Return Rueck
        End Get
    End Property
    Private pPmtTpInf As New clPmtTpInfÜW
    Public Property PmtTpInf As clPmtTpInfÜW
        Get
            Return pPmtTpInf
        End Get
        Set(value As clPmtTpInfÜW)
            pPmtTpInf = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as text and written unchanged. GetErrorNode expects the exact form yyyy-MM-dd.
    ''' </summary>
    Private pReqdExctnDt As String = String.Empty
    Public Property ReqdExctnDt As String
        Get
            Return pReqdExctnDt
        End Get
        Set(value As String)
            pReqdExctnDt = value
        End Set
    End Property
    Private pDbtr As New clPerson(enKind.Dbtr)
    Public Property Dbtr As clPerson
        Get
            Return pDbtr
        End Get
        Set(value As clPerson)
            pDbtr = value
        End Set
    End Property
    Private pDbtrAcct As New clPmtInfAcct(enKind.DbtrAcct)
    Public Property DbtrAcct As clPmtInfAcct
        Get
            Return pDbtrAcct
        End Get
        Set(value As clPmtInfAcct)
            pDbtrAcct = value
        End Set
    End Property
    Private pDbtrAgt As New clAgt(enKind.DbtrAgt)
    Public Property DbtrAgt As clAgt
        Get
            Return pDbtrAgt
        End Get
        Set(value As clAgt)
            pDbtrAgt = value
        End Set
    End Property
    ''' <summary>
    ''' Fixed value, so the SLEV check in GetErrorNode depends only on this getter.
    ''' </summary>
    Public ReadOnly Property ChrgBr As String
        Get
            'Für SEPA wird immer als entgeltteilend zwischen Schuldner und Gläubiger gemacht
            Return "SLEV"
        End Get
    End Property
    ''' <summary>
    ''' NbOfTxs and CtrlSum are derived live from this list, so any change to it changes both
    ''' values.
    ''' </summary>
    Private pCdtTrfTxInf As New List(Of clCdtTrfTxInf)
    Public Property CdtTrfTxInf() As List(Of clCdtTrfTxInf)
        Get
            Return pCdtTrfTxInf
        End Get
        Set(value As List(Of clCdtTrfTxInf))
            pCdtTrfTxInf = value
        End Set
    End Property
    Public Sub New()
        ' Every new block draws its own id from getNewID. Setting PmtInfId afterwards replaces it.
        Me.PmtInfId = getNewID(enIdKind.PID)
    End Sub

    ''' <summary>
    ''' Elements appear in the output in the order they are appended here. A new element must be
    ''' added at its matching position, and GetErrorNode must follow the same order.
    ''' </summary>
    Public Function GetXMLNode(ByVal MyDocument As XmlDocument) As XmlNode
        Try
            'NODES ERSTELLEN
            Dim PmtInf As XmlNode = MyDocument.CreateElement("PmtInf")
            Dim childNode As XmlNode

            'Child-node erstellen
            childNode = MyDocument.CreateElement("PmtInfId")
            childNode.InnerText = PmtInfId
            PmtInf.AppendChild(childNode)

            childNode = MyDocument.CreateElement("PmtMtd")
            childNode.InnerText = PmtMtd
            PmtInf.AppendChild(childNode)

            childNode = MyDocument.CreateElement("BtchBookg")
            childNode.InnerText = BatchBooking
            PmtInf.AppendChild(childNode)

            childNode = MyDocument.CreateElement("NbOfTxs")
            childNode.InnerText = CStr(NbOfTxs)
            PmtInf.AppendChild(childNode)

            childNode = MyDocument.CreateElement("CtrlSum")
            ' "#0.00" gives two decimals, no grouping and the current culture's decimal separator.
            ' Replace turns a comma into a dot, so 1234.5 under a comma culture becomes "1234,50"
            ' and then "1234.50".
            childNode.InnerText = Format(CtrlSum, "#0.00").Replace(",", ".")
            PmtInf.AppendChild(childNode)

            PmtInf.AppendChild(PmtTpInf.GetXMLNode(MyDocument))

            childNode = MyDocument.CreateElement("ReqdExctnDt")
            childNode.InnerText = ReqdExctnDt
            PmtInf.AppendChild(childNode)

            PmtInf.AppendChild(Dbtr.GetXMLNode(MyDocument))
            PmtInf.AppendChild(DbtrAcct.GetXMLNode(MyDocument))
            PmtInf.AppendChild(DbtrAgt.GetXMLNode(MyDocument))

            childNode = MyDocument.CreateElement("ChrgBr")
            childNode.InnerText = ChrgBr
            PmtInf.AppendChild(childNode)

            'alle Einzeltransaktionen ausgeben
            For Each mCdtTrfTxInf As clCdtTrfTxInf In CdtTrfTxInf
                ' Transactions follow ChrgBr, in list order.
                PmtInf.AppendChild(mCdtTrfTxInf.GetXMLNode(MyDocument))
            Next
            'Return
            Return PmtInf
        Catch ex As Exception
            ' On failure the exception is logged and Nothing is returned, so the caller gets no
            ' node for this block.
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

#End Region
#Region "Für Fehlerbehandlung"
    Private pErrorOccured As Boolean = False
    Public ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property
    ''' <summary>
    ''' Follows the same element order as GetXMLNode, with checks after each value. A failed check
    ''' appends Error (fixed text) or ErrorRegx (text from isValueOK) under that field's element and
    ''' sets pErrorOccured. At the end, the flags of all child parts are merged in.
    ''' </summary>
    Public Function GetErrorNode(ByVal MyErrorDoc As XmlDocument) As XmlNode
        Try
            'NODES ERSTELLEN
            Dim PmtInf As XmlNode = MyErrorDoc.CreateElement("PmtInf")
            Dim Error_Node As XmlNode
            Dim childNode As XmlNode

            ' Reused for every isValueOK call and read only right after a call that failed.
            Dim sErrorRET As String = String.Empty

            'Child-node erstellen
            childNode = MyErrorDoc.CreateElement("PmtInfId")
            childNode.InnerText = PmtInfId
            PmtInf.AppendChild(childNode)
            'Fehlerbehandlung
            If PmtInfId.Length = 0 Then
                Error_Node = MyErrorDoc.CreateElement("Error")
                Error_Node.InnerText = "@ERROR: Keine PID !"
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If
            'Prüfung via Regex
            If Not isValueOK("PmtInfId", PmtInfId, enTypeRegEx.RestrictedIdentificationSEPA1, sErrorRET) Then
                Error_Node = MyErrorDoc.CreateElement("ErrorRegx")
                Error_Node.InnerText = "@ERROR: " & sErrorRET
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If
            ' Ids longer than 35 characters are reported in addition to any pattern failure.
            If PmtInfId.Length > 35 Then
                Error_Node = MyErrorDoc.CreateElement("Error")
                Error_Node.InnerText = "@ERROR: Die PID ist auf 35 Zeichen beschränkt."
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If

            childNode = MyErrorDoc.CreateElement("PmtMtd")
            childNode.InnerText = PmtMtd
            PmtInf.AppendChild(childNode)
            If PmtMtd <> "TRF" Then
                Error_Node = MyErrorDoc.CreateElement("Error")
                Error_Node.InnerText = "@ERROR: Zahlungsinstrument muss 'TRF' sein."
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If

            childNode = MyErrorDoc.CreateElement("BtchBookg")
            childNode.InnerText = BatchBooking
            PmtInf.AppendChild(childNode)
            'Fehlerbehandlung
            If BatchBooking <> "true" And BatchBooking <> "false" Then
                Error_Node = MyErrorDoc.CreateElement("Error")
                Error_Node.InnerText = "@ERROR: BatchBooking muss entweder auf 'true' oder auf 'false' stehen."
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If

            'maximal 15-stellig
            childNode = MyErrorDoc.CreateElement("NbOfTxs")
            childNode.InnerText = CStr(NbOfTxs)
            PmtInf.AppendChild(childNode)
            If NbOfTxs.ToString.Length > 15 Then
                Error_Node = MyErrorDoc.CreateElement("Error")
                Error_Node.InnerText = "@ERROR: Es sind zu viele Einzelbuchungen in diesem Payment-Block enthalten."
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If
            'Prüfung via Regex
            If Not isValueOK("NbOfTxs", CStr(NbOfTxs), enTypeRegEx.Max15NumericText, sErrorRET) Then
                Error_Node = MyErrorDoc.CreateElement("ErrorRegx")
                Error_Node.InnerText = "@ERROR: " & sErrorRET
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If

            childNode = MyErrorDoc.CreateElement("CtrlSum")
            childNode.InnerText = Format(CtrlSum, "#0.00").Replace(",", ".")
            PmtInf.AppendChild(childNode)
            'Fehlerbehandlung
            If CtrlSum <= 0 Then
                Error_Node = MyErrorDoc.CreateElement("Error")
                Error_Node.InnerText = "@ERROR: Betrag darf nicht 0 oder kleiner 0 sein!"
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If
            'darf kein Komma enthalten
            If Format(CtrlSum, "#0.00").Replace(",", ".").IndexOf(",") > 0 Then
                Error_Node = MyErrorDoc.CreateElement("Error")
                Error_Node.InnerText = "@ERROR: Komma im Betrag nicht erlaubt!"
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If

            PmtInf.AppendChild(PmtTpInf.GetErrorNode(MyErrorDoc))

            childNode = MyErrorDoc.CreateElement("ReqdExctnDt")
            childNode.InnerText = ReqdExctnDt
            PmtInf.AppendChild(childNode)
            'Fehlerbehandlung
            If ReqdExctnDt.Length > 0 Then
                'prüfen, ob das Ausführungsdatum in der Vergangenheit liegt
                Dim dt As Date
                If Not Date.TryParseExact(ReqdExctnDt, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dt) Then
                    Error_Node = MyErrorDoc.CreateElement("Error")
                    Error_Node.InnerText = "@ERROR: Das Ausführungsdatum ist kein gültiges Datum."
                    childNode.AppendChild(Error_Node)
                    pErrorOccured = True
                ElseIf dt < Now.Date Then
                    Error_Node = MyErrorDoc.CreateElement("Error")
                    Error_Node.InnerText = "@ERROR: Das Ausführungsdatum darf nicht in der Vergangenheit liegen."
                    childNode.AppendChild(Error_Node)
                    pErrorOccured = True
                End If
            Else
                'prüfen, ob das Ausführungsdatum gesetzt ist
                Error_Node = MyErrorDoc.CreateElement("Error")
                Error_Node.InnerText = "@ERROR: Das Ausführungsdatum muss gesetzt sein."
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If
            'Prüfung via Regex
            If Not isValueOK("ReqdExctnDt", ReqdExctnDt, enTypeRegEx.ISODate, sErrorRET) Then
                Error_Node = MyErrorDoc.CreateElement("ErrorRegx")
                Error_Node.InnerText = "@ERROR: " & sErrorRET
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If

            ' The child parts write their own markers and set their own flags. Those flags are
            ' merged in below.
            PmtInf.AppendChild(Dbtr.GetErrorNode(MyErrorDoc))
            PmtInf.AppendChild(DbtrAcct.GetErrorNode(MyErrorDoc))
            PmtInf.AppendChild(DbtrAgt.GetErrorNode(MyErrorDoc))

            childNode = MyErrorDoc.CreateElement("ChrgBr")
            childNode.InnerText = ChrgBr
            PmtInf.AppendChild(childNode)
            'Fehlerbehandlung
            If ChrgBr <> "SLEV" Then
                Error_Node = MyErrorDoc.CreateElement("Error")
                Error_Node.InnerText = "@ERROR: Entgeltverrechnung muss auf 'SLEV' gesetzt sein."
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If

            'alle Einzeltransaktionen ausgeben
            For Each mCdtTrfTxInf As clCdtTrfTxInf In CdtTrfTxInf
                PmtInf.AppendChild(mCdtTrfTxInf.GetErrorNode(MyErrorDoc))
            Next
            'Bei jedem Node auf ErrorOccured prüfen
            If PmtTpInf.ErrorOccured Then pErrorOccured = True
            If Me.Dbtr.ErrorOccured Then pErrorOccured = True
            If Me.DbtrAcct.ErrorOccured Then pErrorOccured = True
            If Me.DbtrAgt.ErrorOccured Then pErrorOccured = True
            For Each mCdtTrfTxInf As clCdtTrfTxInf In CdtTrfTxInf
                If mCdtTrfTxInf.ErrorOccured Then pErrorOccured = True
            Next
            'Return
            Return PmtInf
        Catch ex As Exception
            ' On failure, Nothing is returned. Flags set before the exception remain set.
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function
#End Region
End Class
''' <summary>
''' Payment-type part of a block: an execution priority and a service-level code fixed to SEPA.
''' </summary>
Public Class clPmtTpInfÜW
    'Klasse zur Codierung des Zahlungsinstruments im Überweisungssatz
    'für SEPA=fest
#Region "Properties"

    Private pInstrPrty As enInstrPrty = enInstrPrty.NORM
    Public Property InstrPrty() As enInstrPrty
        Get
            Return pInstrPrty
        End Get
        Set(value As enInstrPrty)
            pInstrPrty = value
        End Set
    End Property
    ''' <summary>
    ''' ToString on this enum writes the member name, so the output holds "NORM" or "HIGH" rather
    ''' than 1 or 2.
    ''' </summary>
    Public Enum enInstrPrty
        'Die Ausführungsrangfolge des Auftrags
        NORM = 1 'Normal
        HIGH = 2 'Hoch
    End Enum

    ''' <summary>
    ''' Fixed to "SEPA", so the service-level check in GetErrorNode depends only on this getter.
    ''' </summary>
    Public ReadOnly Property SvcLvlCd As String
        Get
            Return "SEPA"
        End Get
    End Property

    Public Function GetXMLNode(ByVal MyDocument As XmlDocument) As XmlNode
        Try
            'NODES ERSTELLEN
            Dim PmtTpInf As XmlNode = MyDocument.CreateElement("PmtTpInf")
            Dim childNode As XmlNode
            Dim SvcLvl As XmlNode

            'Child-node erstellen
            childNode = MyDocument.CreateElement("InstrPrty")
            childNode.InnerText = InstrPrty.ToString()
            PmtTpInf.AppendChild(childNode)

            SvcLvl = MyDocument.CreateElement("SvcLvl")
            PmtTpInf.AppendChild(SvcLvl)

            childNode = MyDocument.CreateElement("Cd")
            childNode.InnerText = SvcLvlCd
            SvcLvl.AppendChild(childNode)
            'Return
            Return PmtTpInf
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function
#End Region
#Region "Für Fehlerbehandlung"
    Private pErrorOccured As Boolean = False
    Public ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property

    Public Function GetErrorNode(ByVal MyErrorDoc As XmlDocument) As XmlNode
        Try
            'NODES ERSTELLEN
            Dim PmtTpInf As XmlNode = MyErrorDoc.CreateElement("PmtTpInf")
            Dim Error_Node As XmlNode
            Dim SvcLvl As XmlNode
            Dim childNode As XmlNode

            'Child-node erstellen
            childNode = MyErrorDoc.CreateElement("InstrPrty")
            childNode.InnerText = InstrPrty.ToString()
            PmtTpInf.AppendChild(childNode)
            'Fehlerbehandlung
            If InstrPrty <> enInstrPrty.HIGH And InstrPrty <> enInstrPrty.NORM Then
                Error_Node = MyErrorDoc.CreateElement("Error")
                Error_Node.InnerText = "@ERROR: Priorität der Ausführung kann nur 'NORM' oder 'HIGH' sein."
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If

            SvcLvl = MyErrorDoc.CreateElement("SvcLvl")
            PmtTpInf.AppendChild(SvcLvl)

            childNode = MyErrorDoc.CreateElement("Cd")
            childNode.InnerText = SvcLvlCd
            SvcLvl.AppendChild(childNode)
            'Fehlerbehandlung
            If SvcLvlCd <> "SEPA" Then
                Error_Node = MyErrorDoc.CreateElement("Error")
                Error_Node.InnerText = "@ERROR: Als Servicelevelcode ist nur 'SEPA' zugelassen."
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If
            'Return
            Return PmtTpInf
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

#End Region
End Class
''' <summary>
''' Instructed amount of one transaction, always written with currency EUR.
''' </summary>
Public Class clAmt
#Region "Properties"
    Private pInstdAmt As Decimal = 0.0
    Public Property InstdAmt() As Decimal
        Get
            Return pInstdAmt
        End Get
        Set(value As Decimal)
            pInstdAmt = value
        End Set
    End Property
    Public Function GetXMLNode(ByVal MyDocument As XmlDocument) As XmlNode
        Try
            'NODES ERSTELLEN
            Dim Amt As XmlNode = MyDocument.CreateElement("Amt")
            Dim childNode As XmlNode
            'InstdAmt mit Pflichtattribut
            childNode = MyDocument.CreateElement("InstdAmt")
            ' Uses the same two-decimal, dot-separated formatting as the block's CtrlSum, so both
            ' sums are written in the same form.
            childNode.InnerText = Format(InstdAmt, "#0.00").Replace(",", ".")
            Dim attr As XmlAttribute = MyDocument.CreateAttribute("Ccy")
            attr.Value = "EUR"
            childNode.Attributes.Append(attr)
            Amt.AppendChild(childNode)
            'Return
            Return Amt
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function
#End Region
#Region "Für Fehlerbehandlung"
    ''' <summary>
    ''' Set only by GetErrorNode. CtrlSum in the block reads InstdAmt directly and does not depend
    ''' on this flag.
    ''' </summary>
    Private pErrorOccured As Boolean = False
    Public ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property
    Public Function GetErrorNode(ByVal MyErrorDoc As XmlDocument) As XmlNode
        Try
            'NODES ERSTELLEN
            Dim Amt As XmlNode = MyErrorDoc.CreateElement("Amt")
            Dim Error_Node As XmlNode
            Dim childNode As XmlNode

            Dim sErrorRET As String = String.Empty

            'InstdAmt mit Pflichtattribut
            childNode = MyErrorDoc.CreateElement("InstdAmt")
            childNode.InnerText = Format(InstdAmt, "#0.00").Replace(",", ".")
            Dim attr As XmlAttribute = MyErrorDoc.CreateAttribute("Ccy")
            attr.Value = "EUR"
            childNode.Attributes.Append(attr)
            Amt.AppendChild(childNode)
            'Fehlerbehandlung
            If InstdAmt <= 0 Then
                Error_Node = MyErrorDoc.CreateElement("Error")
                Error_Node.InnerText = "@ERROR: Betrag darf nicht 0 oder kleiner 0 sein!"
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If
            'Prüfung via Regex
            If Not isValueOK("InstdAmt", Format(InstdAmt, "#0.00").Replace(",", "."), enTypeRegEx.ActiveOrHistoricCurrencyAndAmountSEPA, sErrorRET) Then
                Error_Node = MyErrorDoc.CreateElement("ErrorRegx")
                Error_Node.InnerText = "@ERROR: " & sErrorRET
                childNode.AppendChild(Error_Node)
                pErrorOccured = True
            End If
            'Return
            Return Amt
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function
#End Region
End Class
