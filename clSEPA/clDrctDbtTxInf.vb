' Describes one direct-debit transaction: its payment ID, amount, mandate, debtor bank, debtor,
' debtor account and remittance information. GetXMLNode writes these as a DrctDbtTxInf element by
' appending each child object's own node in a fixed order. GetErrorNode rebuilds the same tree in
' a separate error document and hangs Error or ErrorRegx children under any value that fails a
' check. ErrorOccured is set only by GetErrorNode, from the amount checks and from every child's
' flag, so it means something only after GetErrorNode has run. Any exception in either method is
' passed to sharedFunctions.WriteErrLog and Nothing is returned.
Imports System.Xml

Public Class clDrctDbtTxInf
    Private pPmtId As New clPmtID

    Public ReadOnly Property PmtId() As clPmtID
        Get
            Return pPmtId
        End Get
    End Property

    ''' <summary>
    ''' Starts at 0, so a transaction whose amount is never set is written as 0.00 and flagged by
    ''' GetErrorNode. clPmtInfLS adds this value into its CtrlSum.
    ''' </summary>
    Private pInstdAmt As Decimal = 0

    ''' <summary>
    ''' Betrag der Einzelbuchung. Keine Angabe = Keine Einzelbuchung.
    ''' </summary>
    ''' <value>decimal</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InstdAmt() As Decimal
        Get
            Return pInstdAmt
        End Get
        Set(ByVal value As Decimal)
            pInstdAmt = value
        End Set
    End Property

    Private pDrctDbtTx As New clDrctDbtTx

    Public Property DrctDbtTx() As clDrctDbtTx
        Get
            Return pDrctDbtTx
        End Get
        Set(ByVal value As clDrctDbtTx)
            pDrctDbtTx = value
        End Set
    End Property

    ''' <summary>
    ''' Each child is created up front with an enKind value naming its debtor-side role, so these
    ''' properties are not Nothing unless a caller assigns Nothing. The same clAgt and clPerson
    ''' classes are built with creditor kinds in clPmtInfLS.
    ''' </summary>
    Private pDbtrAgt As New clAgt(sharedFunctions.enKind.DbtrAgt)

    Public Property DbtrAgt() As clAgt
        Get
            Return pDbtrAgt
        End Get
        Set(ByVal value As clAgt)
            pDbtrAgt = value
        End Set
    End Property

    Private pDbtr As New clPerson(sharedFunctions.enKind.Dbtr)

    Public Property Dbtr() As clPerson
        Get
            Return pDbtr
        End Get
        Set(ByVal value As clPerson)
            pDbtr = value
        End Set
    End Property

    Private pDbtrAcct As New clAcct(sharedFunctions.enKind.DbtrAcct)

    Public Property DbtrAcct() As clAcct
        Get
            Return pDbtrAcct
        End Get
        Set(ByVal value As clAcct)
            pDbtrAcct = value
        End Set
    End Property

    Private pRmtInf As New clRmtInf

    Public Property RmtInf() As clRmtInf
        Get
            Return pRmtInf
        End Get
        Set(ByVal value As clRmtInf)
            pRmtInf = value
        End Set
    End Property

    Public Function GetXMLNode(ByVal MyDocument As XmlDocument) As XmlNode
        Try
            Dim myNode As XmlNode = MyDocument.CreateElement("DrctDbtTxInf")

            myNode.AppendChild(PmtId.GetXMLNode(MyDocument))

            'Zahlungsbetrag und Währung
            Dim myTempNode As XmlNode = MyDocument.CreateElement("InstdAmt")
            ' Format uses the current culture, so the decimal separator may come out as a comma,
            ' and the Replace forces a dot. For example, 1234.5 becomes "1234,50" under a comma
            ' culture and is written as "1234.50". The pattern "#0.00" has no grouping, so no
            ' thousands separator appears.
            myTempNode.InnerText = Format(InstdAmt, "#0.00").Replace(",", ".")
            Dim oAttr As XmlAttribute
            oAttr = MyDocument.CreateAttribute("Ccy")
            ' The currency attribute is always EUR, whatever the amount.
            oAttr.Value = "EUR"
            myTempNode.Attributes.Append(oAttr)
            myNode.AppendChild(myTempNode)

            'Verwendete Mandatsreferenz
            myNode.AppendChild(DrctDbtTx.GetXMLNode(MyDocument))

            'Bank des Zahlungspflichtigen (nicht Pflicht, kann bei IBAN weggelassen werden)
            myNode.AppendChild(DbtrAgt.GetXMLNode(MyDocument))

            'Zahlungspflichtiger
            myNode.AppendChild(Dbtr.GetXMLNode(MyDocument))

            'Verwendetes Konto des Zahlungspflichtigen (IBAN)
            myNode.AppendChild(DbtrAcct.GetXMLNode(MyDocument))

            'zusätzliche Informationen
            myNode.AppendChild(RmtInf.GetXMLNode(MyDocument))

            Return myNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, , , , False)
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
            Dim myErrorNode As XmlNode = MyErrorDoc.CreateElement("DrctDbtTxInf")
            Dim errMsg As String = String.Empty

            myErrorNode.AppendChild(PmtId.GetErrorNode(MyErrorDoc))

            'Zahlungsbetrag und Währung
            Dim myTempNode As XmlNode = MyErrorDoc.CreateElement("InstdAmt")
            myTempNode.InnerText = Format(InstdAmt, "#0.00").Replace(",", ".")
            Dim oAttr As XmlAttribute
            oAttr = MyErrorDoc.CreateAttribute("Ccy")
            oAttr.Value = "EUR"
            myTempNode.Attributes.Append(oAttr)
            myErrorNode.AppendChild(myTempNode)

            ' Zero and negative amounts both fail here. For example, -5 is written as "-5.00" with
            ' an Error child inside InstdAmt. The pattern check below still runs, so one amount
            ' can carry two error children.
            If InstdAmt <= 0 Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                myTempErrorNode.InnerText = "@ERROR: Betrag darf nicht 0 oder kleiner 0 sein!"
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            ' Validates the same dot-decimal string that is written to the document, so what is
            ' checked matches what is emitted. The content of errMsg after the call becomes the
            ' ErrorRegx text.
            If sharedFunctions.isValueOK("InstdAmt", Format(InstdAmt, "#0.00").Replace(",", "."), _
                                         sharedFunctions.enTypeRegEx.ActiveOrHistoricCurrencyAndAmountSEPA, errMsg) = False Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("ErrorRegx")
                myTempErrorNode.InnerText = "@ERROR: " & errMsg
                myTempNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            'Verwendete Mandatsreferenz
            myErrorNode.AppendChild(DrctDbtTx.GetErrorNode(MyErrorDoc))

            'Bank des Zahlungspflichtigen (nicht Pflicht, kann bei IBAN weggelassen werden)
            myErrorNode.AppendChild(DbtrAgt.GetErrorNode(MyErrorDoc))

            'Zahlungspflichtiger
            myErrorNode.AppendChild(Dbtr.GetErrorNode(MyErrorDoc))

            'Verwendetes Konto des Zahlungspflichtigen (IBAN)
            myErrorNode.AppendChild(DbtrAcct.GetErrorNode(MyErrorDoc))

            'zusätzliche Informationen
            myErrorNode.AppendChild(RmtInf.GetErrorNode(MyErrorDoc))

            '***************** Fehlercheck *****************
            If PmtId.ErrorOccured Then pErrorOccured = True
            ' These reads, and the PmtId one just before them, must stay after all the child
            ' GetErrorNode calls, because each child sets its flag during that call.
            If DrctDbtTx.ErrorOccured Then pErrorOccured = True
            If DbtrAgt.ErrorOccured Then pErrorOccured = True
            If Dbtr.ErrorOccured Then pErrorOccured = True
            If DbtrAcct.ErrorOccured Then pErrorOccured = True
            If RmtInf.ErrorOccured Then pErrorOccured = True

            '***************** Fehlercheck *****************


            Return myErrorNode
        Catch ex As Exception
            ' The exception is logged and Nothing is returned, so the caller gets no DrctDbtTxInf
            ' node at all instead of a partial one.
            sharedFunctions.WriteErrLog(ex, , , , False)
            Return Nothing
        End Try
    End Function

End Class
