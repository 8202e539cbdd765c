' clSEPA: messages built the way modSEPA builds them, written with GenerateSEPAMessage and read back.
Public Class LibraryTests
    ''' <summary>
    ''' Valid German IBAN, used as an account in both message tests and as the expected result when
    ''' an IBAN is built from country, bank code and account number.
    ''' </summary>
    Const GoodIBAN As String = "DE89370400440532013000"
    Const BIC As String = "COBADEFFXXX"

    ' The folder is passed with "/" so the library's "\Lastschrift\" part stays below it on any OS.
    Private Shared Function NewDir() As String
        ' A fresh GUID-named folder per test keeps the Assert.Single file searches from seeing
        ' another test's output.
        Dim d = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' The messages use the pain namespace as their default namespace, so XPath needs the "p"
    ''' prefix bound to it. The manager is handed back through ns because it must share the loaded
    ''' document's NameTable.
    ''' </summary>
    Private Shared Function Load(f As String, pain As String, ByRef ns As XmlNamespaceManager) As XmlDocument
        Dim x As New XmlDocument
        x.LoadXml(File.ReadAllText(f))
        ns = New XmlNamespaceManager(x.NameTable)
        ns.AddNamespace("p", "urn:iso:std:iso:20022:tech:xsd:" & pain)
        Return x
    End Function

    ''' <summary>
    ''' Builds one payment block with two transactions of 100.50 and 20.25, so the header and block
    ''' control sums are both 120.75. Only the debtor IBAN varies, which lets the error test pass
    ''' one with wrong check digits.
    ''' </summary>
    Private Shared Function NewLastschrift(dbtrIBAN As String) As clSEPA.clLastschrift
        Dim ls As New clSEPA.clLastschrift(7)
        ls.GrpHdr.InitgPtyNm = "Müller GmbH"
        Dim pi As New clSEPA.clPmtInfLS
        pi.Zahlungsdaten_Nr = "1"
        pi.PmtTpInf.LclInstrmCd = clSEPA.clPmtTpInfLS.enLclInstrmCd.CORE
        ' SeqTp 1 comes out as FRST in the message.
        pi.PmtTpInf.SeqTp = 1
        ' Dates are yyyy-MM-dd strings relative to Today, so the collection stays in the future
        ' and the mandate signature in the past whenever the test runs.
        pi.ReqdColltnDt = Today.AddDays(5).ToString("yyyy-MM-dd")
        pi.Cdtr.Nm = "Mueller GmbH"
        pi.Cdtr.Pstladr.AdrLine1 = "Hauptstr. 1"
        pi.Cdtr.Pstladr.AdrLine2 = "12345 Berlin"
        pi.Cdtr.Pstladr.Ctry = "DE"
        pi.CdtrAcct.IBAN = GoodIBAN
        pi.CdtrAgt.BIC = BIC
        pi.CdtrSchmeId.Id = "DE98ZZZ09999999999"
        ls.PmtInf.Add(pi)
        For Each amt In {100.5D, 20.25D}
            Dim tx As New clSEPA.clDrctDbtTxInf
            tx.InstdAmt = amt
            tx.DrctDbtTx.MndtRltdInf.MndtId = "M-1"
            tx.DrctDbtTx.MndtRltdInf.DtOfSgntr = Today.AddDays(-30).ToString("yyyy-MM-dd")
            tx.Dbtr.Nm = "Erika Mustermann"
            tx.Dbtr.Pstladr.Ctry = "DE"
            tx.DbtrAcct.IBAN = dbtrIBAN
            tx.DbtrAgt.BIC = BIC
            tx.RmtInf.Ustrd = "Rechnung 4711"
            pi.DrctDbtTxInf.Add(tx)
        Next
        Return ls
    End Function

    <Fact>
    Public Sub DirectDebitMessageIsWritten()
        Dim d = NewDir(), ns As XmlNamespaceManager = Nothing
        Dim ls = NewLastschrift("DE02120300000000202051")
        ls.GenerateSEPAMessage(d & "/")
        Assert.False(ls.ErrorOccured)
        ' The message lands in a Lastschrift subfolder, hence the recursive search. Single also
        ' proves that no ERROR_ file was written.
        Dim f = Assert.Single(Directory.GetFiles(d, "*.xml", SearchOption.AllDirectories))
        ' Backslashes are turned into slashes so the suffix check passes whichever separator the
        ' path holds.
        Assert.EndsWith("Lastschrift/" & ls.GrpHdr.MsgId & ".xml", f.Replace("\", "/"))
        Dim x = Load(f, "pain.008.002.02", ns)
        ' The number given to the clLastschrift constructor, 7, shows up in the MsgId prefix.
        Assert.StartsWith("MIDF7A", x.SelectSingleNode("//p:GrpHdr/p:MsgId", ns).InnerText)
        Assert.Equal("2", x.SelectSingleNode("//p:GrpHdr/p:NbOfTxs", ns).InnerText)
        Assert.Equal("120.75", x.SelectSingleNode("//p:GrpHdr/p:CtrlSum", ns).InnerText)
        ' The initiator name was set with an umlaut, and the message carries it transliterated,
        ' with ü becoming ue.
        Assert.Equal("Mueller GmbH", x.SelectSingleNode("//p:GrpHdr/p:InitgPty/p:Nm", ns).InnerText)
        Assert.Equal("2", x.SelectSingleNode("//p:PmtInf/p:NbOfTxs", ns).InnerText)
        Assert.Equal("120.75", x.SelectSingleNode("//p:PmtInf/p:CtrlSum", ns).InnerText)
        Assert.Equal("CORE", x.SelectSingleNode("//p:PmtTpInf/p:LclInstrm/p:Cd", ns).InnerText)
        Assert.Equal("FRST", x.SelectSingleNode("//p:PmtTpInf/p:SeqTp", ns).InnerText)
        Assert.Equal("DE98ZZZ09999999999", x.SelectSingleNode("//p:CdtrSchmeId//p:Othr/p:Id", ns).InnerText)
        Assert.Equal("DE", x.SelectSingleNode("//p:Cdtr/p:PstlAdr/p:Ctry", ns).InnerText)
        Dim amts = x.SelectNodes("//p:DrctDbtTxInf/p:InstdAmt", ns)
        Assert.Equal(2, amts.Count)
        ' Amounts are written with two decimals and a point, so 100.5 gives "100.50". They carry
        ' the currency EUR although no currency was set.
        Assert.Equal("100.50", amts(0).InnerText)
        Assert.Equal("EUR", amts(0).Attributes("Ccy").Value)
        Directory.Delete(d, True)
    End Sub

    <Fact>
    Public Sub CreditTransferMessageIsWritten()
        Dim d = NewDir(), ns As XmlNamespaceManager = Nothing
        Dim uw As New clSEPA.clÜberweisung(3)
        uw.GrpHdr.InitgPtyNm = "Mueller GmbH"
        ' Two blocks, {100} and {49.5, 0.5}, make three transactions totalling 150.00, with the
        ' second block summing to 50.00.
        For Each amts In {New Decimal() {100D}, New Decimal() {49.5D, 0.5D}}
            Dim pi As New clSEPA.clPmtInfÜW
            pi.PmtTpInf.InstrPrty = clSEPA.clPmtTpInfÜW.enInstrPrty.NORM
            pi.ReqdExctnDt = Today.AddDays(1).ToString("yyyy-MM-dd")
            pi.Dbtr.Nm = "Mueller GmbH"
            pi.Dbtr.Pstladr.Ctry = "DE"
            pi.DbtrAcct.IBAN = GoodIBAN
            pi.DbtrAgt.BIC = BIC
            uw.PmtInf.Add(pi)
            For Each amt In amts
                Dim tx As New clSEPA.clCdtTrfTxInf
                tx.Amt.InstdAmt = amt
                tx.Cdtr.Nm = "Lieferant AG"
                tx.CdtrAcct.IBAN = "GB82WEST12345698765432"
                tx.CdtrAgt.BIC = BIC
                tx.RmtInf.Ustrd = "Rechnung 12"
                pi.CdtTrfTxInf.Add(tx)
            Next
        Next
        uw.GenerateSEPAMessage(d & "/")
        Assert.False(uw.ErrorOccured)
        Dim f = Assert.Single(Directory.GetFiles(d, "*.xml", SearchOption.AllDirectories))
        ' The transfer folder is spelled Ueberweisung, without the umlaut.
        Assert.EndsWith("Ueberweisung/" & uw.GrpHdr.MsgId & ".xml", f.Replace("\", "/"))
        Dim x = Load(f, "pain.001.002.03", ns)
        Assert.Equal("3", x.SelectSingleNode("//p:GrpHdr/p:NbOfTxs", ns).InnerText)
        Assert.Equal("150.00", x.SelectSingleNode("//p:GrpHdr/p:CtrlSum", ns).InnerText)
        Dim blocks = x.SelectNodes("//p:CstmrCdtTrfInitn/p:PmtInf", ns)
        Assert.Equal(2, blocks.Count)
        Assert.Equal("TRF", blocks(1).SelectSingleNode("p:PmtMtd", ns).InnerText)
        Assert.Equal("2", blocks(1).SelectSingleNode("p:NbOfTxs", ns).InnerText)
        Assert.Equal("50.00", blocks(1).SelectSingleNode("p:CtrlSum", ns).InnerText)
        Assert.Equal(3, x.SelectNodes("//p:CdtTrfTxInf", ns).Count)
        Directory.Delete(d, True)
    End Sub

    <Fact>
    Public Sub InvalidInputGoesToErrorFile()
        Dim d = NewDir(), ns As XmlNamespaceManager = Nothing
        ' This IBAN differs from GoodIBAN only in its check digits, so it fails validation. It is
        ' used only for the debtors, so the creditor account must stay free of errors.
        Dim ls = NewLastschrift("DE88370400440532013000")
        ' February 30 cannot exist. It is set for the collection date and for the second
        ' transaction's signature date only, so exactly one DtOfSgntr error is expected.
        ls.PmtInf(0).ReqdColltnDt = "2030-02-30"
        ls.PmtInf(0).DrctDbtTxInf(1).DrctDbtTx.MndtRltdInf.DtOfSgntr = "2025-02-30"
        ls.GenerateSEPAMessage(d & "/")
        Assert.True(ls.ErrorOccured)
        Dim f = Assert.Single(Directory.GetFiles(d, "*.xml", SearchOption.AllDirectories))
        ' A failed message is still written, with an ERROR_ prefix, and each faulty field gets an
        ' Error child element holding the message text.
        Assert.EndsWith("Lastschrift/ERROR_" & ls.GrpHdr.MsgId & ".xml", f.Replace("\", "/"))
        Dim x = Load(f, "pain.008.002.02", ns)
        Assert.Equal("@ERROR: Die IBAN konnte nicht validiert werden.", x.SelectSingleNode("//p:DbtrAcct/p:Id/p:IBAN/p:Error", ns).InnerText)
        Assert.Null(x.SelectSingleNode("//p:CdtrAcct//p:Error", ns))
        Assert.NotNull(x.SelectSingleNode("//p:ReqdColltnDt/p:Error", ns))
        Assert.Equal(1, x.SelectNodes("//p:DtOfSgntr/p:Error", ns).Count)
        ' A transfer without initiator name and with a date lacking leading zeros.
        Dim uw As New clSEPA.clÜberweisung(3)
        ' A missing InitgPtyNm gives an Error element. The date without leading zeros fails the
        ' format pattern and is marked ErrorRegx instead.
        uw.PmtInf.Add(New clSEPA.clPmtInfÜW With {.ReqdExctnDt = "2030-1-2"})
        uw.GenerateSEPAMessage(d & "/")
        ' The direct debit's error file shares the folder, so the search keeps only the one under
        ' Ueberweisung.
        x = Load(Assert.Single(Directory.GetFiles(d, "ERROR_*.xml", SearchOption.AllDirectories), Function(n) n.Contains("Ueberweisung")), "pain.001.002.03", ns)
        Assert.NotNull(x.SelectSingleNode("//p:InitgPty/p:Nm/p:Error", ns))
        Assert.NotNull(x.SelectSingleNode("//p:ReqdExctnDt/p:ErrorRegx", ns))
        Directory.Delete(d, True)
    End Sub

    <Fact>
    Public Sub IbanIsBuiltValidatedAndPrinted()
        ' The German account number is left-padded to ten digits, so 532013000 becomes 0532013000,
        ' and the check digits 89 are computed.
        Dim iban As New clSEPA.IBAN("DE", "37040044", "532013000")
        Assert.Equal(GoodIBAN, iban.GetIBAN())
        ' The print form prefixes "IBAN " and groups the characters by four.
        Assert.Equal("IBAN DE89 3704 0044 0532 0130 00", iban.GetIBANForPrint())
        Assert.True(iban.ValidateIBAN(GoodIBAN))
        Assert.True(iban.ValidateIBAN("GB82WEST12345698765432"))
        ' Changing only the last digit must make validation fail.
        Assert.False(iban.ValidateIBAN("DE89370400440532013001"))
        ' IBAN registry examples: Austria's bank code has 5 digits, the Netherlands' 4 letters, Iceland's 4 digits.
        Assert.Equal("AT611904300234573201", New clSEPA.IBAN("AT", "19043", "234573201").GetIBAN())
        Assert.Equal("NL91ABNA0417164300", New clSEPA.IBAN("NL", "ABNA", "417164300").GetIBAN())
        Assert.Equal("IS140159260076545510730339", New clSEPA.IBAN("IS", "159", "260076545510730339").GetIBAN())
    End Sub

    <Fact>
    Public Sub CreditorIdentifierIsChecked()
        Dim ci As New clSEPA.CreditorIdentifier
        Assert.True(ci.ValidateCI("DE98ZZZ09999999999"))
        ' Only the check digits changed, from 98 to 97.
        Assert.False(ci.ValidateCI("DE97ZZZ09999999999"))
    End Sub

    <Fact>
    Public Sub SequenceTypeIsChecked()
        ' FRSTX begins with the valid code FRST but is rejected, so the pattern must match the
        ' whole value.
        Assert.False(clSEPA.sharedFunctions.isValueOK("SeqTp", "FRSTX", clSEPA.sharedFunctions.enTypeRegEx.SequenceType1Code, ""))
    End Sub
End Class
