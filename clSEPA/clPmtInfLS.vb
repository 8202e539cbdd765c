' Models one PmtInf block of a SEPA direct-debit document: the creditor side, the collection date
' and payment type, plus a list of clDrctDbtTxInf transactions. NbOfTxs and CtrlSum are not stored
' but recomputed from that list on every read, so they always match it. GetXMLNode writes
' block-level values and child nodes in a fixed order, then each transaction, without checking
' anything. GetErrorNode builds the same tree in an error document, attaches Error or ErrorRegx
' elements to failing values and gathers every child's and transaction's flag into ErrorOccured.
' That flag therefore means something only after GetErrorNode has run.
Imports System.Xml

Public Class clPmtInfLS
    Private pZahlungsdaten_Nr As String = String.Empty

    ''' <summary>
    ''' Alphanumerischer Text.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Zahlungsdaten_Nr() As String
        Get
            Return pZahlungsdaten_Nr
        End Get
        Set(ByVal value As String)
            pZahlungsdaten_Nr = value
        End Set
    End Property

    ''' <summary>
    ''' Assigned once in the constructor and exposed read-only, so each instance keeps the ID it was
    ''' created with.
    ''' </summary>
    Private pPmtInfId As String

    ''' <summary>
    ''' Gibt die EREF aus. Pro Datei (= pro Auftraggeberkonto) muss diese Nummer unique sein.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PmtInfId() As String
        Get
            Return pPmtInfId
        End Get
    End Property

    ''' <summary>
    ''' Es ist exakt vorgegeben, was hier stehen muss: "DD" für Direct Debit.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PmtMtd() As String
        Get
            Return "DD"
        End Get
    End Property

    ''' <summary>
    ''' Kept as text rather than Boolean. GetErrorNode accepts only the exact lowercase strings
    ''' "true" and "false", so "True" from Boolean.ToString is flagged.
    ''' </summary>
    Private pBtchBookg As String = "true"

    Public Property BtchBookg() As String
        Get
            Return pBtchBookg
        End Get
        Set(ByVal value As String)
            pBtchBookg = value
        End Set
    End Property

    ''' <summary>
    ''' Anzahl der Einzelbuchungen in diesem Block.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NbOfTxs() As Integer
        Get
            ' Counts the list at each read, so adding or removing a transaction changes it at
            ' once.
            Return DrctDbtTxInf.Count
        End Get
    End Property

    ''' <summary>
    ''' Summe aller zu belastenden Konten in diesem Block.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CtrlSum() As Decimal
        Get
            ' Sums the amounts each time it is read. For example, transactions of 10.00 and 5.50
            ' give 15.50, and an empty list gives 0.
            Dim oTX As clDrctDbtTxInf, Summe As Decimal = 0
            For Each oTX In DrctDbtTxInf
                Summe += oTX.InstdAmt
            Next
            Return Summe
        End Get
    End Property

    Private pPmtTpInf As New clPmtTpInfLS

    Public Property PmtTpInf() As clPmtTpInfLS
        Get
            Return pPmtTpInf
        End Get
        Set(ByVal value As clPmtTpInfLS)
            pPmtTpInf = value
        End Set
    End Property

    ''' <summary>
    ''' Written to the document exactly as stored. GetErrorNode expects the yyyy-MM-dd form and
    ''' rejects an empty value.
    ''' </summary>
    Private pReqdColltnDt As String = String.Empty

    Public Property ReqdColltnDt() As String
        Get
            Return pReqdColltnDt
        End Get
        Set(ByVal value As String)
            pReqdColltnDt = value
        End Set
    End Property

    Private pCdtr As New clPerson(sharedFunctions.enKind.Cdtr)

    Public Property Cdtr() As clPerson
        Get
            Return pCdtr
        End Get
        Set(ByVal value As clPerson)
            pCdtr = value
        End Set
    End Property

    ''' <summary>
    ''' The creditor account uses clPmtInfAcct rather than the clAcct used for the debtor account in
    ''' clDrctDbtTxInf.
    ''' </summary>
    Private pCdtrAcct As New clPmtInfAcct(sharedFunctions.enKind.CdtrAcct)

    Public Property CdtrAcct() As clPmtInfAcct
        Get
            Return pCdtrAcct
        End Get
        Set(ByVal value As clPmtInfAcct)
            pCdtrAcct = value
        End Set
    End Property

    Private pCdtrAgt As New clAgt(sharedFunctions.enKind.CdtrAgt)

    Public Property CdtrAgt() As clAgt
        Get
            Return pCdtrAgt
        End Get
        Set(ByVal value As clAgt)
            pCdtrAgt = value
        End Set
    End Property

    ''' <summary>
    ''' Entgeltverrechnung. Das ist hier exakt vorgegeben: "SLEV"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ChrgBr() As String
        Get
            Return "SLEV"
        End Get
    End Property

    Private pCdtrSchmeId As New clCdtrSchmeId

    Public Property CdtrSchmeId() As clCdtrSchmeId
        Get
            Return pCdtrSchmeId
        End Get
        Set(ByVal value As clCdtrSchmeId)
            pCdtrSchmeId = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list. If it stays empty, the block reports NbOfTxs 0 and CtrlSum 0, and
    ''' GetErrorNode flags the zero sum.
    ''' </summary>
    Private pDrctDbtTxInf As List(Of clDrctDbtTxInf) = _
            New List(Of clDrctDbtTxInf)

    ''' <summary>
    ''' Liste der Einzelbuchungen.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DrctDbtTxInf() As List(Of clDrctDbtTxInf)
        Get
            Return pDrctDbtTxInf
        End Get
        Set(ByVal value As List(Of clDrctDbtTxInf))
            pDrctDbtTxInf = value
        End Set
    End Property

    Public Sub New()
        ' The ID comes from sharedFunctions.getNewID with the PID kind, so it exists before any
        ' property is set and cannot be changed afterwards.
        pPmtInfId = sharedFunctions.getNewID(sharedFunctions.enIdKind.PID)
    End Sub

    Public Function GetXMLNode(ByVal MyDocument As XmlDocument) As XmlNode
        Try
            Dim oTX As clDrctDbtTxInf
            ' Children are appended in the same order that GetErrorNode uses, so the output and
            ' error documents line up element by element. No value is validated here.
            Dim myNode As XmlNode = MyDocument.CreateElement("PmtInf")

            Dim myTempNode As XmlNode = MyDocument.CreateElement("PmtInfId")
            myTempNode.InnerText = PmtInfId
            myNode.AppendChild(myTempNode)

            myTempNode = MyDocument.CreateElement("PmtMtd")
            myTempNode.InnerText = PmtMtd
            myNode.AppendChild(myTempNode)

            myTempNode = MyDocument.CreateElement("BtchBookg")
            myTempNode.InnerText = BtchBookg
            myNode.AppendChild(myTempNode)

            myTempNode = MyDocument.CreateElement("NbOfTxs")
            myTempNode.InnerText = CStr(NbOfTxs)
            myNode.AppendChild(myTempNode)

            myTempNode = MyDocument.CreateElement("CtrlSum")
            ' Uses the same formatting as the transaction amounts: two decimals, with the
            ' culture's separator replaced by a dot. For example, 15.5 becomes "15.50".
            myTempNode.InnerText = Format(CtrlSum, "#0.00").Replace(",", ".")
            myNode.AppendChild(myTempNode)

            myNode.AppendChild(PmtTpInf.GetXMLNode(MyDocument))

            myTempNode = MyDocument.CreateElement("ReqdColltnDt")
            myTempNode.InnerText = ReqdColltnDt
            myNode.AppendChild(myTempNode)

            myNode.AppendChild(Cdtr.GetXMLNode(MyDocument))

            myNode.AppendChild(CdtrAcct.GetXMLNode(MyDocument))

            myNode.AppendChild(CdtrAgt.GetXMLNode(MyDocument))

            myTempNode = MyDocument.CreateElement("ChrgBr")
            myTempNode.InnerText = ChrgBr
            myNode.AppendChild(myTempNode)

            myNode.AppendChild(CdtrSchmeId.GetXMLNode(MyDocument))

            ' Transactions follow all block-level elements, in list order.
            For Each oTX In DrctDbtTxInf
                myNode.AppendChild(oTX.GetXMLNode(MyDocument))
            Next

            Return myNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, , , , False)
            ' An exception yields Nothing, so the caller receives no PmtInf node at all.
            Return Nothing
        End Try
    End Function
  

    Private pErrorOccured As Boolean = False

    Public ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property

    Public Function GetErrorNode(ByVal MyErrorDoc As XmlDocument) As XmlNode
        Try
            Dim oTX As clDrctDbtTxInf
            ' Each value is written as in GetXMLNode and then checked. A failed check appends an
            ' Error child (fixed rule) or an ErrorRegx child (pattern from isValueOK) under that
            ' value's element and sets the flag. A failure does not stop the later checks, so all
            ' problems in the block show up in one pass.
            Dim myErrorNode As XmlNode = MyErrorDoc.CreateElement("PmtInf")
            Dim errMsg As String = String.Empty

            Dim myTempNode As XmlNode = MyErrorDoc.CreateElement("PmtInfId")
            myTempNode.InnerText = PmtInfId
            myErrorNode.AppendChild(myTempNode)

            ' The empty, length and pattern checks are independent, so one ID may collect several
            ' error children.
            If PmtInfId.Length = 0 Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                myTempErrorNode.InnerText = "@ERROR: Keine PID !"
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If
            If PmtInfId.Length > 35 Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                myTempErrorNode.InnerText = "@ERROR: Die PID ist auf 35 Zeichen beschränkt."
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If
            If sharedFunctions.isValueOK("PmtInfId", PmtInfId, _
                                         sharedFunctions.enTypeRegEx.RestrictedIdentificationSEPA1, errMsg) = False Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("ErrorRegx")
                myTempErrorNode.InnerText = "@ERROR: " & errMsg
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            myTempNode = MyErrorDoc.CreateElement("PmtMtd")
            myTempNode.InnerText = PmtMtd
            myErrorNode.AppendChild(myTempNode)

            If PmtMtd <> "DD" Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                myTempErrorNode.InnerText = "@ERROR: Zahlungsinstrument muss 'DD' sein."
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            myTempNode = MyErrorDoc.CreateElement("BtchBookg")
            myTempNode.InnerText = BtchBookg
            myErrorNode.AppendChild(myTempNode)

            ' For example, "True" or "yes" fails both comparisons and is flagged, while "false"
            ' passes.
            If BtchBookg <> "true" And BtchBookg <> "false" Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                myTempErrorNode.InnerText = "@ERROR: BatchBooking muss entweder auf 'true' oder auf 'false' stehen."
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            myTempNode = MyErrorDoc.CreateElement("NbOfTxs")
            myTempNode.InnerText = CStr(NbOfTxs)
            myErrorNode.AppendChild(myTempNode)

            If NbOfTxs.ToString.Length > 15 Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                myTempErrorNode.InnerText = "@ERROR: Es sind zu viele Einzelbuchungen in diesem Payment-Block enthalten."
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            If sharedFunctions.isValueOK("NbOfTxs", NbOfTxs.ToString, _
                                         sharedFunctions.enTypeRegEx.Max15NumericText, errMsg) = False Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("ErrorRegx")
                myTempErrorNode.InnerText = "@ERROR: " & errMsg
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            myTempNode = MyErrorDoc.CreateElement("CtrlSum")
            myTempNode.InnerText = Format(CtrlSum, "#0.00").Replace(",", ".")
            myErrorNode.AppendChild(myTempNode)

            ' An empty transaction list makes CtrlSum 0 and is flagged here. So is a block whose
            ' amounts sum to zero or less, such as 10.00 and -10.00.
            If CtrlSum <= 0 Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                myTempErrorNode.InnerText = "@ERROR: Betrag darf nicht 0 oder kleiner 0 sein!"
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            If Format(CtrlSum, "#0.00").Replace(",", ".").IndexOf(",") > 0 Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                myTempErrorNode.InnerText = "@ERROR: Komma im Betrag nicht erlaubt!"
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            ' The payment-type error subtree follows the amount checks, mirroring the order in
            ' GetXMLNode.
            myErrorNode.AppendChild(PmtTpInf.GetErrorNode(MyErrorDoc))

            myTempNode = MyErrorDoc.CreateElement("ReqdColltnDt")
            myTempNode.InnerText = ReqdColltnDt
            myErrorNode.AppendChild(myTempNode)

            ' A value that is not a real date in the form yyyy-MM-dd gets an error here.
            If ReqdColltnDt.Length > 0 Then
                Dim oDocDt As Date
                ' InvariantCulture with an exact pattern means only values laid out as
                ' year-month-day with hyphens parse, regardless of the machine's culture. A
                ' day-first or slash-separated value fails.
                If Not Date.TryParseExact(ReqdColltnDt, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, oDocDt) Then
                    Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                    myTempErrorNode.InnerText = "@ERROR: Das Ausführungsdatum ist kein gültiges Datum."
                    myTempNode.AppendChild(myTempErrorNode)
                    pErrorOccured = True
                ElseIf oDocDt < Now.Date Then
                    Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                    myTempErrorNode.InnerText = "@ERROR: Das Ausführungsdatum darf nicht in der Vergangenheit liegen."
                    myTempNode.AppendChild(myTempErrorNode)
                    pErrorOccured = True
                End If
            Else
                ' An empty date skips the parse and gets its own error.
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                myTempErrorNode.InnerText = "@ERROR: Das Ausführungsdatum muss gesetzt sein."
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            ' The pattern check runs whatever the result above, so one bad date may carry both an
            ' Error and an ErrorRegx child.
            If sharedFunctions.isValueOK("ReqdColltnDt", ReqdColltnDt, _
                                         sharedFunctions.enTypeRegEx.ISODate, errMsg) = False Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("ErrorRegx")
                myTempErrorNode.InnerText = "@ERROR: " & errMsg
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            ' The creditor, its account and its bank add their own error subtrees. Their flags are
            ' read in the error check further down.
            myErrorNode.AppendChild(Cdtr.GetErrorNode(MyErrorDoc))
            myErrorNode.AppendChild(CdtrAcct.GetErrorNode(MyErrorDoc))
            myErrorNode.AppendChild(CdtrAgt.GetErrorNode(MyErrorDoc))

            myTempNode = MyErrorDoc.CreateElement("ChrgBr")
            myTempNode.InnerText = ChrgBr
            myErrorNode.AppendChild(myTempNode)

            If ChrgBr <> "SLEV" Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                myTempErrorNode.InnerText = "@ERROR: Entgeltverrechnung muss auf 'SLEV' gesetzt sein."
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            myErrorNode.AppendChild(CdtrSchmeId.GetErrorNode(MyErrorDoc))


            For Each oTX In DrctDbtTxInf
                ' Each transaction adds its own DrctDbtTxInf error subtree, in list order.
                myErrorNode.AppendChild(oTX.GetErrorNode(MyErrorDoc))
            Next

            '***************** Fehlercheck *****************
            If PmtTpInf.ErrorOccured Then pErrorOccured = True
            ' These reads must stay after the GetErrorNode calls above, because each child sets
            ' its flag during that call. The block flag is only ever set, never cleared.
            If Cdtr.ErrorOccured Then pErrorOccured = True
            If CdtrAcct.ErrorOccured Then pErrorOccured = True
            If CdtrAgt.ErrorOccured Then pErrorOccured = True
            If CdtrSchmeId.ErrorOccured Then pErrorOccured = True

            For Each oTX In DrctDbtTxInf
                ' A single failing transaction marks the whole block as failed.
                If oTX.ErrorOccured Then pErrorOccured = True
            Next
            '***************** Fehlercheck *****************

            Return myErrorNode
        Catch ex As Exception
            ' Any exception is logged through sharedFunctions.WriteErrLog, and Nothing is returned
            ' instead of a partial node.
            sharedFunctions.WriteErrLog(ex, , , , False)
            Return Nothing
        End Try
    End Function
End Class
