' Turns open direct-debit (LS) and credit-transfer (UW) rows of the Zahlungsdaten and Transaktion
' tables into clSEPA messages, one per company, grouped into payment blocks by a control break
' over the sorted rows, and lets each message write its SEPA XML. Each transaction's remittance
' text comes from GetVerwendungszweckByTxID, which either joins invoice fields or calls
' AvisErstellen to draw a PDF advice into the message's folder. Advices are recorded in the module
' table dtMail, where CRM_Email finds them by file path to store a mail in the CRM database.
' Collections are then marked DONE or FAIL, files are copied by SicherungErstellen, and
' DruckeProtokoll prints lstCreatedFiles.
Imports Universal4.Database

Module modSEPA
    ' Lastschrift
    Public Sub ErstelleLastschrift(ByVal Lastschrifttyp As clSEPA.clPmtTpInfLS.enLclInstrmCd)
        ' Works in two phases: first every selected row is read into clLastschrift objects with a
        ' control break, then each message is generated, its collections get a status, and its
        ' files are listed, mailed and backed up. Any exception ends the run in the Catch block,
        ' and status and identifier updates already executed stay in the database.
        Dim mySQL As String = String.Empty
        Dim myTable As New DataTable

        Dim myLastschriften As New List(Of clSEPA.clLastschrift)

        ' Merker für Control-Break
        Dim first As Boolean
        ' These markers hold the key of the row handled last. A new message starts when Firma
        ' changes, and a new payment block starts when collection number, execution date or LS_Art
        ' changes within the same company.
        Dim bfällig As Date
        Dim bSeq As clSEPA.clPmtTpInfLS.enSeqTp
        Dim bFirma As Integer
        Dim bZD_Nr As String
        Dim verlauf As New frmVerlauf

        ' These three always refer to the current message, its current payment block and the
        ' transaction added last. The UPDATE at the end of each row reads the last two, so every
        ' branch must leave them pointing at the objects that row went into.
        Dim myLastschrift As New clSEPA.clLastschrift
        Dim myPmtInf As New clSEPA.clPmtInfLS
        Dim myDrctDbtTxInf As New clSEPA.clDrctDbtTxInf

        Try
            ' SQL about Kontobewegungen
            mySQL = "SELECT "
            mySQL += "Zahlungsdaten.Auftraggeber_Name,Zahlungsdaten.Ersteller,Zahlungsdaten.Erstelldatum,Zahlungsdaten.Firma, "
            mySQL += "Zahlungsdaten.Status,Zahlungsdaten.zd_Glaubiger_ID,Zahlungsdaten.zd_Name,Zahlungsdaten.zd_Strasse, "
            mySQL += "Zahlungsdaten.zd_PLZ_Ort,Zahlungsdaten.zd_Land_Kurz,Zahlungsdaten.zd_IBAN,Zahlungsdaten.zd_BIC, "
            mySQL += "Zahlungsdaten.zd_Date,Zahlungsdaten.zd_Programmname,Transaktion.Transaktions_Nr,Transaktion.Zahlungsdaten_Nr, "
            mySQL += "Transaktion.Art,Transaktion.Betrag,Transaktion.tr_Kundennummer,Transaktion.tr_Name,Transaktion.tr_Strasse, "
            mySQL += "Transaktion.tr_PLZ_Ort,Transaktion.tr_Land_Kurz,Transaktion.tr_IBAN,Transaktion.tr_BIC,Transaktion.Ausfuehrungsdatum, "
            mySQL += "Transaktion.LS_Typ,Transaktion.LS_Art,Transaktion.LS_Mandats_Nr,Transaktion.LS_MandatsStartDatum, "
            mySQL += "Transaktion.AVIS_Kennung,Transaktion.tr_Date,Transaktion.tr_Programmname,Transaktion.ETE_Nr "
            mySQL += "FROM Zahlungsdaten INNER JOIN Transaktion "
            mySQL += "ON Zahlungsdaten.Zahlungsdaten_Nr = Transaktion.Zahlungsdaten_Nr "
            mySQL += "WHERE Transaktion.Art = 'LS' "
            ' Only CORE and B2B add an LS_Typ filter (1 and 2). Any other enum value adds no
            ' filter, so LS rows of every type are read.
            Select Case Lastschrifttyp
                Case clSEPA.clPmtTpInfLS.enLclInstrmCd.CORE
                    mySQL += "AND Transaktion.LS_Typ = 1 "
                Case clSEPA.clPmtTpInfLS.enLclInstrmCd.B2B
                    mySQL += "AND Transaktion.LS_Typ = 2 "
            End Select
            ' Collections already marked DONE or FAIL are skipped, which is what keeps a processed
            ' collection from being read again on the next run.
            mySQL += "AND NOT Zahlungsdaten.Status = 'DONE' AND NOT Zahlungsdaten.Status = 'FAIL' "
            ' The control break compares each row only with the row before it. This ordering keeps
            ' all rows of a company adjacent, and within a company all rows of one collection,
            ' date and sequence type. With any other order one company could get several messages
            ' and blocks would be split.
            mySQL += "ORDER BY Zahlungsdaten.Firma, Zahlungsdaten.Zahlungsdaten_Nr, Transaktion.Ausfuehrungsdatum, Transaktion.LS_Art "

            ' The first branch overwrites all markers before any comparison takes place, so these
            ' starting values are never compared with a row.
            bFirma = -1
            bZD_Nr = String.Empty
            bfällig = Now.Date.AddDays(-30)
            bSeq = clSEPA.clPmtTpInfLS.enSeqTp.RCUR
            first = True

            ' These objects are replaced again for the first row, so their state before that is
            ' never used.
            myLastschrift = New clSEPA.clLastschrift
            myPmtInf = New clSEPA.clPmtInfLS
            myDrctDbtTxInf = New clSEPA.clDrctDbtTxInf
            verlauf = New frmVerlauf

            ' SQL about Kontobewegungen ausführen
            MyConnection.SelektionAusfuehren(mySQL, myTable)

            ' With no table the whole run, including the progress window and the protocol, is
            ' skipped.
            If (myTable Is Nothing) = False Then
                If myTable.Rows.Count > 0 Then
                    ' The progress window is sized to the number of rows read. verlauf is shown
                    ' here only when at least one row exists.
                    verlauf = New frmVerlauf("Lastschrift", myTable.Rows.Count)
                    verlauf.Show()

                    'Infos aus Transaktion auslesen und anhand des Firmennamen in die richtige Subliste packen
                    For Each tRow As DataRow In myTable.Rows

                        verlauf.einlesen("Lese ein: Lastschrift " & NINS(tRow("Zahlungsdaten_Nr")))

                        ' The first row always opens a message, a payment block and a transaction,
                        ' whatever the markers hold.
                        If first = True Then
                            first = False

                            ' The message is created with the company number of the row. The
                            ' initiating party name comes from the first row of that company only.
                            myLastschrift = New clSEPA.clLastschrift(NINI(tRow("Firma")))
                            myLastschrift.GrpHdr.InitgPtyNm = NINS(tRow("Auftraggeber_Name"))

                            myPmtInf = New clSEPA.clPmtInfLS
                            myPmtInf.Zahlungsdaten_Nr = NINS(tRow("Zahlungsdaten_Nr"))
                            myPmtInf.PmtTpInf.LclInstrmCd = Lastschrifttyp
                            myPmtInf.PmtTpInf.SeqTp = NINI(tRow("LS_Art"))
                            ' The collection date is built as year-month-day with month and day
                            ' padded to two digits, so month 3 and day 5 give 03 and 05.
                            myPmtInf.ReqdColltnDt = NINT(tRow("Ausfuehrungsdatum")).Year & "-" & _
                                                    NINT(tRow("Ausfuehrungsdatum")).Month.ToString.PadLeft(2, "0") & "-" & _
                                                    NINT(tRow("Ausfuehrungsdatum")).Day.ToString.PadLeft(2, "0")
                            myPmtInf.Cdtr.Nm = NINS(tRow("zd_Name")).Trim
                            myPmtInf.Cdtr.Pstladr.AdrLine1 = NINS(tRow("zd_Strasse")).Trim
                            myPmtInf.Cdtr.Pstladr.AdrLine2 = NINS(tRow("zd_PLZ_Ort")).Trim
                            myPmtInf.Cdtr.Pstladr.Ctry = NINS(tRow("zd_Land_Kurz")).Trim

                            myPmtInf.CdtrAcct.IBAN = NINS(tRow("zd_IBAN")).Trim

                            myPmtInf.CdtrAgt.BIC = NINS(tRow("zd_BIC")).Trim

                            myPmtInf.CdtrSchmeId.Id = NINS(tRow("zd_Glaubiger_ID")).Trim

                            ' The block is added to the message before its first transaction is
                            ' filled in. Later rows reach it through myPmtInf.
                            myLastschrift.PmtInf.Add(myPmtInf)

                            myDrctDbtTxInf = New clSEPA.clDrctDbtTxInf
                            myDrctDbtTxInf.InstdAmt = NIND(tRow("Betrag"))
                            myDrctDbtTxInf.DrctDbtTx.MndtRltdInf.MndtId = NINS(tRow("LS_Mandats_Nr")).Trim
                            ' The mandate signature date uses the same year-month-day format as
                            ' the collection date.
                            myDrctDbtTxInf.DrctDbtTx.MndtRltdInf.DtOfSgntr = NINT(tRow("LS_MandatsStartDatum")).Year & "-" & _
                                                                            NINT(tRow("LS_MandatsStartDatum")).Month.ToString.PadLeft(2, "0") & "-" & _
                                                                            NINT(tRow("LS_MandatsStartDatum")).Day.ToString.PadLeft(2, "0")

                            myDrctDbtTxInf.Dbtr.Nm = NINS(tRow("tr_Name")).Trim
                            myDrctDbtTxInf.Dbtr.Pstladr.AdrLine1 = NINS(tRow("tr_Strasse")).Trim
                            myDrctDbtTxInf.Dbtr.Pstladr.AdrLine2 = NINS(tRow("tr_PLZ_Ort")).Trim
                            myDrctDbtTxInf.Dbtr.Pstladr.Ctry = NINS(tRow("tr_Land_Kurz")).Trim

                            myDrctDbtTxInf.DbtrAcct.IBAN = NINS(tRow("tr_IBAN")).Trim

                            myDrctDbtTxInf.DbtrAgt.BIC = NINS(tRow("tr_BIC")).Trim

                            ' GetVerwendungszweckByTxID may save an advice PDF in the folder named
                            ' after this message's MsgId, so myLastschrift must already be the
                            ' message of this row. The returned text, either joined invoice fields
                            ' or an advice number, is trimmed.
                            myDrctDbtTxInf.RmtInf.Ustrd = GetVerwendungszweckByTxID(NINS(tRow("Transaktions_Nr")), NINS(tRow("Art")), myLastschrift.GrpHdr.MsgId).Trim
                            myPmtInf.DrctDbtTxInf.Add(myDrctDbtTxInf)

                            ' The message is listed as soon as it is created. All later rows of
                            ' the same company change it through myLastschrift.
                            myLastschriften.Add(myLastschrift)

                            'Merker hochsetzen
                            bFirma = NINI(tRow("Firma"))
                            ' All markers are set from this row so the next row is compared with
                            ' it.
                            bZD_Nr = NINS(tRow("Zahlungsdaten_Nr"))
                            bfällig = NINT(tRow("Ausfuehrungsdatum"))
                            ' LS_Art is stored as the sequence type enum. The comparison below
                            ' then works on its numeric value.
                            bSeq = CType(NINI(tRow("LS_Art")), clSEPA.clPmtTpInfLS.enSeqTp)
                        ElseIf bFirma <> NINI(tRow("Firma")) Then
                            ' A different company closes the current message and starts a new one
                            ' with its own first block and transaction, built in the same way as
                            ' for the first row.
                            myLastschrift = New clSEPA.clLastschrift(NINI(tRow("Firma")))
                            myLastschrift.GrpHdr.InitgPtyNm = NINS(tRow("Auftraggeber_Name"))

                            myPmtInf = New clSEPA.clPmtInfLS
                            myPmtInf.Zahlungsdaten_Nr = NINS(tRow("Zahlungsdaten_Nr"))
                            myPmtInf.PmtTpInf.LclInstrmCd = Lastschrifttyp
                            myPmtInf.PmtTpInf.SeqTp = NINI(tRow("LS_Art"))
                            myPmtInf.ReqdColltnDt = NINT(tRow("Ausfuehrungsdatum")).Year & "-" & _
                                                    NINT(tRow("Ausfuehrungsdatum")).Month.ToString.PadLeft(2, "0") & "-" & _
                                                    NINT(tRow("Ausfuehrungsdatum")).Day.ToString.PadLeft(2, "0")
                            myPmtInf.Cdtr.Nm = NINS(tRow("zd_Name")).Trim
                            myPmtInf.Cdtr.Pstladr.AdrLine1 = NINS(tRow("zd_Strasse")).Trim
                            myPmtInf.Cdtr.Pstladr.AdrLine2 = NINS(tRow("zd_PLZ_Ort")).Trim
                            myPmtInf.Cdtr.Pstladr.Ctry = NINS(tRow("zd_Land_Kurz")).Trim

                            myPmtInf.CdtrAcct.IBAN = NINS(tRow("zd_IBAN")).Trim

                            myPmtInf.CdtrAgt.BIC = NINS(tRow("zd_BIC")).Trim

                            myPmtInf.CdtrSchmeId.Id = NINS(tRow("zd_Glaubiger_ID")).Trim

                            myLastschrift.PmtInf.Add(myPmtInf)

                            myDrctDbtTxInf = New clSEPA.clDrctDbtTxInf
                            myDrctDbtTxInf.InstdAmt = NIND(tRow("Betrag"))
                            myDrctDbtTxInf.DrctDbtTx.MndtRltdInf.MndtId = NINS(tRow("LS_Mandats_Nr")).Trim
                            myDrctDbtTxInf.DrctDbtTx.MndtRltdInf.DtOfSgntr = NINT(tRow("LS_MandatsStartDatum")).Year & "-" & _
                                                                            NINT(tRow("LS_MandatsStartDatum")).Month.ToString.PadLeft(2, "0") & "-" & _
                                                                            NINT(tRow("LS_MandatsStartDatum")).Day.ToString.PadLeft(2, "0")

                            myDrctDbtTxInf.Dbtr.Nm = NINS(tRow("tr_Name")).Trim
                            myDrctDbtTxInf.Dbtr.Pstladr.AdrLine1 = NINS(tRow("tr_Strasse")).Trim
                            myDrctDbtTxInf.Dbtr.Pstladr.AdrLine2 = NINS(tRow("tr_PLZ_Ort")).Trim
                            myDrctDbtTxInf.Dbtr.Pstladr.Ctry = NINS(tRow("tr_Land_Kurz")).Trim

                            myDrctDbtTxInf.DbtrAcct.IBAN = NINS(tRow("tr_IBAN")).Trim

                            myDrctDbtTxInf.DbtrAgt.BIC = NINS(tRow("tr_BIC")).Trim

                            myDrctDbtTxInf.RmtInf.Ustrd = GetVerwendungszweckByTxID(NINS(tRow("Transaktions_Nr")), NINS(tRow("Art")), myLastschrift.GrpHdr.MsgId).Trim
                            myPmtInf.DrctDbtTxInf.Add(myDrctDbtTxInf)

                            myLastschriften.Add(myLastschrift)

                            'Merker hochsetzen
                            bFirma = NINI(tRow("Firma"))
                            bZD_Nr = NINS(tRow("Zahlungsdaten_Nr"))
                            bfällig = NINT(tRow("Ausfuehrungsdatum"))
                            bSeq = CType(NINI(tRow("LS_Art")), clSEPA.clPmtTpInfLS.enSeqTp)
                        Else ' bFirma = NINI(tRow("Firma")) //Firma und Datensammlung ist identisch
                            ' Within one company a new block starts when collection number,
                            ' execution date or LS_Art differ from the previous row. For example,
                            ' two rows of one collection with different execution dates give two
                            ' blocks in the same message.
                            If bZD_Nr <> NINS(tRow("Zahlungsdaten_Nr")) Or bfällig <> NINT(tRow("Ausfuehrungsdatum")) Or bSeq <> NINI(tRow("LS_Art")) Then
                                myPmtInf = New clSEPA.clPmtInfLS
                                myPmtInf.Zahlungsdaten_Nr = NINS(tRow("Zahlungsdaten_Nr"))
                                myPmtInf.PmtTpInf.LclInstrmCd = Lastschrifttyp
                                myPmtInf.PmtTpInf.SeqTp = NINI(tRow("LS_Art"))
                                myPmtInf.ReqdColltnDt = NINT(tRow("Ausfuehrungsdatum")).Year & "-" & _
                                                        NINT(tRow("Ausfuehrungsdatum")).Month.ToString.PadLeft(2, "0") & "-" & _
                                                        NINT(tRow("Ausfuehrungsdatum")).Day.ToString.PadLeft(2, "0")
                                myPmtInf.Cdtr.Nm = NINS(tRow("zd_Name")).Trim
                                myPmtInf.Cdtr.Pstladr.AdrLine1 = NINS(tRow("zd_Strasse")).Trim
                                myPmtInf.Cdtr.Pstladr.AdrLine2 = NINS(tRow("zd_PLZ_Ort")).Trim
                                myPmtInf.Cdtr.Pstladr.Ctry = NINS(tRow("zd_Land_Kurz")).Trim

                                myPmtInf.CdtrAcct.IBAN = NINS(tRow("zd_IBAN")).Trim

                                myPmtInf.CdtrAgt.BIC = NINS(tRow("zd_BIC")).Trim

                                myPmtInf.CdtrSchmeId.Id = NINS(tRow("zd_Glaubiger_ID")).Trim

                                ' The new block goes into the message opened earlier for this
                                ' company, not into a new message.
                                myLastschrift.PmtInf.Add(myPmtInf)

                                myDrctDbtTxInf = New clSEPA.clDrctDbtTxInf
                                myDrctDbtTxInf.InstdAmt = NIND(tRow("Betrag"))
                                myDrctDbtTxInf.DrctDbtTx.MndtRltdInf.MndtId = NINS(tRow("LS_Mandats_Nr")).Trim
                                myDrctDbtTxInf.DrctDbtTx.MndtRltdInf.DtOfSgntr = NINT(tRow("LS_MandatsStartDatum")).Year & "-" & _
                                                                                NINT(tRow("LS_MandatsStartDatum")).Month.ToString.PadLeft(2, "0") & "-" & _
                                                                                NINT(tRow("LS_MandatsStartDatum")).Day.ToString.PadLeft(2, "0")

                                myDrctDbtTxInf.Dbtr.Nm = NINS(tRow("tr_Name")).Trim
                                myDrctDbtTxInf.Dbtr.Pstladr.AdrLine1 = NINS(tRow("tr_Strasse")).Trim
                                myDrctDbtTxInf.Dbtr.Pstladr.AdrLine2 = NINS(tRow("tr_PLZ_Ort")).Trim
                                myDrctDbtTxInf.Dbtr.Pstladr.Ctry = NINS(tRow("tr_Land_Kurz")).Trim

                                myDrctDbtTxInf.DbtrAcct.IBAN = NINS(tRow("tr_IBAN")).Trim

                                myDrctDbtTxInf.DbtrAgt.BIC = NINS(tRow("tr_BIC")).Trim

                                myDrctDbtTxInf.RmtInf.Ustrd = GetVerwendungszweckByTxID(NINS(tRow("Transaktions_Nr")), NINS(tRow("Art")), myLastschrift.GrpHdr.MsgId).Trim
                                myPmtInf.DrctDbtTxInf.Add(myDrctDbtTxInf)

                                'Merker hochsetzen
                                bFirma = NINI(tRow("Firma"))
                                bZD_Nr = NINS(tRow("Zahlungsdaten_Nr"))
                                bfällig = NINT(tRow("Ausfuehrungsdatum"))
                                bSeq = CType(NINI(tRow("LS_Art")), clSEPA.clPmtTpInfLS.enSeqTp)
                            Else
                                ' Same company, collection, date and sequence type: only a
                                ' transaction is appended to the current block, and the markers
                                ' stay as they are.
                                myDrctDbtTxInf = New clSEPA.clDrctDbtTxInf
                                myDrctDbtTxInf.InstdAmt = NIND(tRow("Betrag"))
                                myDrctDbtTxInf.DrctDbtTx.MndtRltdInf.MndtId = NINS(tRow("LS_Mandats_Nr")).Trim
                                myDrctDbtTxInf.DrctDbtTx.MndtRltdInf.DtOfSgntr = NINT(tRow("LS_MandatsStartDatum")).Year & "-" & _
                                                                                NINT(tRow("LS_MandatsStartDatum")).Month.ToString.PadLeft(2, "0") & "-" & _
                                                                                NINT(tRow("LS_MandatsStartDatum")).Day.ToString.PadLeft(2, "0")

                                myDrctDbtTxInf.Dbtr.Nm = NINS(tRow("tr_Name")).Trim
                                myDrctDbtTxInf.Dbtr.Pstladr.AdrLine1 = NINS(tRow("tr_Strasse")).Trim
                                myDrctDbtTxInf.Dbtr.Pstladr.AdrLine2 = NINS(tRow("tr_PLZ_Ort")).Trim
                                myDrctDbtTxInf.Dbtr.Pstladr.Ctry = NINS(tRow("tr_Land_Kurz")).Trim

                                myDrctDbtTxInf.DbtrAcct.IBAN = NINS(tRow("tr_IBAN")).Trim

                                myDrctDbtTxInf.DbtrAgt.BIC = NINS(tRow("tr_BIC")).Trim

                                myDrctDbtTxInf.RmtInf.Ustrd = GetVerwendungszweckByTxID(NINS(tRow("Transaktions_Nr")), NINS(tRow("Art")), myLastschrift.GrpHdr.MsgId).Trim
                                myPmtInf.DrctDbtTxInf.Add(myDrctDbtTxInf)
                            End If
                        End If

                        ' Whichever branch the row took, its Transaktion record gets the
                        ' end-to-end value of the transaction object and the identifier of the
                        ' block it went into. Each value passes through SqlWert so quotes do not
                        ' end the literal.
                        Dim sql As String = "UPDATE Transaktion SET ETE_Nr = '" & SqlWert(myDrctDbtTxInf.PmtId.EndToEnd) & "' , PID_Nr = '" & SqlWert(myPmtInf.PmtInfId) & "' WHERE Transaktions_Nr = '" & SqlWert(NINS(tRow("Transaktions_Nr"))) & "'"
                        myConnection.AbfrageAusfuehren(sql)
                    Next
                End If

                ' This step also runs when no rows were read. In that case the list is empty and
                ' the loop below does nothing.
                verlauf.InitSchritt2("Verarbeite Lastschrift", myLastschriften.Count)

                ' lstCreatedFiles is module state that DruckeProtokoll reads. Clearing it here
                ' keeps entries of an earlier run out of this protocol.
                lstCreatedFiles.Clear()
                For Each myLastschrift In myLastschriften
                    verlauf.verarbeiten("Verarbeite Lastschrift: " & myLastschrift.GrpHdr.MsgId)

                    ' The checks further down look for MsgId.xml or ERROR_MsgId.xml in the
                    ' Lastschrift folder below Ausgabepfad.
                    myLastschrift.GenerateSEPAMessage(Ausgabepfad)

                    ' The loop runs backwards because failing blocks are removed inside it.
                    ' Counting down keeps the indices of the blocks still to visit valid.
                    For iCounter As Integer = myLastschrift.PmtInf.Count - 1 To 0 Step -1
                        '' Bad Workaround
                        myLastschrift.PmtInf.Item(iCounter).GetErrorNode(New Xml.XmlDocument)

                        ' The status is written per collection number. The selection query
                        ' excludes DONE and FAIL, so a marked collection is not picked up again by
                        ' a later run. Good blocks of an ERROR_ message stay open for the next run.
                        If myLastschrift.PmtInf.Item(iCounter).ErrorOccured = True Then
                            ' FAIL is written per collection number, so every row of that
                            ' collection is left out of later runs.
                            mySQL = "UPDATE Zahlungsdaten SET Status = 'FAIL' WHERE Zahlungsdaten_Nr = '" & SqlWert(myLastschrift.PmtInf.Item(iCounter).Zahlungsdaten_Nr) & "' "
                            myConnection.AbfrageAusfuehren(mySQL)

                            ' The failed block is dropped from the message object after its status
                            ' has been written.
                            myLastschrift.PmtInf.Remove(myLastschrift.PmtInf.Item(iCounter))

                            ' Only the first failing block finds the folder under its plain MsgId.
                            ' Once it is renamed to ERROR_MsgId, this check is false for further
                            ' failing blocks of the same message. A message without advices has no
                            ' folder at all.
                            If IO.Directory.Exists(Ausgabepfad & "Lastschrift\" & myLastschrift.GrpHdr.MsgId) = True Then
                                My.Computer.FileSystem.RenameDirectory(Ausgabepfad & "Lastschrift\" & myLastschrift.GrpHdr.MsgId, "ERROR_" & myLastschrift.GrpHdr.MsgId)
                            End If
                            ' The error count grows by one per failing block, not per message.
                            verlauf.addFehler()
                        ElseIf Not myLastschrift.ErrorOccured Then
                            ' DONE is written only when the message as a whole reports no error.
                            ' Blocks without their own error inside a failed message keep their
                            ' status.
                            mySQL = "UPDATE Zahlungsdaten SET Status = 'DONE' WHERE Zahlungsdaten_Nr = '" & SqlWert(myLastschrift.PmtInf.Item(iCounter).Zahlungsdaten_Nr) & "' "
                            myConnection.AbfrageAusfuehren(mySQL)
                        End If
                    Next

                    ' This branch finds the plain MsgId.xml. When a failing block has renamed the
                    ' advice folder, the folder check inside finds nothing, so those advices are
                    ' neither listed nor mailed.
                    If IO.File.Exists(Ausgabepfad & "Lastschrift\" & myLastschrift.GrpHdr.MsgId & ".xml") = True Then
                        lstCreatedFiles.Add("Lastschriftdatei " & Lastschrifttyp.ToString & ": ""Ausgabepfad""\Lastschrift\" & myLastschrift.GrpHdr.MsgId & ".xml")
                        ' Avisse finden und anhängen
                        If IO.Directory.Exists(Ausgabepfad & "Lastschrift\" & myLastschrift.GrpHdr.MsgId) = True Then

                            ' PdfDateien builds each path as folder plus backslash plus name,
                            ' which is the form CRM_Email compares against the paths stored in
                            ' dtMail.
                            Dim myDateien() As String = PdfDateien(Ausgabepfad & "Lastschrift\" & myLastschrift.GrpHdr.MsgId)

                            lstCreatedFiles.Add("Avisordner: ""Ausgabepfad""\Lastschrift\" & myLastschrift.GrpHdr.MsgId)

                            For Each myDatei In myDateien
                                ' Right keeps everything from the last backslash onwards. For
                                ' "Out\A.pdf" (length 9, last backslash at 3) it takes 6
                                ' characters and gives "\A.pdf".
                                lstCreatedFiles.Add(" --> Avisdatei: " & Microsoft.VisualBasic.Right(myDatei, myDatei.Length - myDatei.LastIndexOf("\")))
                                ' A CRM mail is created only in this branch, so advices of an
                                ' ERROR_ message are backed up but never mailed.
                                CRM_Email(myDatei)
                                SicherungErstellen(myDatei)
                            Next
                        End If

                        ' The XML is backed up after its advices. SicherungErstellen copies it
                        ' only if the path lies under Ausgabepfad.
                        SicherungErstellen(Ausgabepfad & "Lastschrift\" & myLastschrift.GrpHdr.MsgId & ".xml")
                    ElseIf IO.File.Exists(Ausgabepfad & "Lastschrift\ERROR_" & myLastschrift.GrpHdr.MsgId & ".xml") = True Then
                        ' Only the ERROR_ file exists. It and its advices are listed and backed
                        ' up, but no CRM mail is created for them.
                        lstCreatedFiles.Add("Lastschriftdatei " & Lastschrifttyp.ToString & ": ""Ausgabepfad""\Lastschrift\ERROR_" & myLastschrift.GrpHdr.MsgId & ".xml")
                        ' Avisse finden und anhängen
                        If IO.Directory.Exists(Ausgabepfad & "Lastschrift\ERROR_" & myLastschrift.GrpHdr.MsgId) = True Then

                            Dim myDateien() As String = PdfDateien(Ausgabepfad & "Lastschrift\ERROR_" & myLastschrift.GrpHdr.MsgId)

                            lstCreatedFiles.Add("Avisordner: ""Ausgabepfad""\Lastschrift\ERROR_" & myLastschrift.GrpHdr.MsgId)

                            For Each myDatei In myDateien
                                lstCreatedFiles.Add(" --> Avisdatei: " & Microsoft.VisualBasic.Right(myDatei, myDatei.Length - myDatei.LastIndexOf("\")))
                                SicherungErstellen(myDatei)
                            Next
                        End If
                        SicherungErstellen(Ausgabepfad & "Lastschrift\ERROR_" & myLastschrift.GrpHdr.MsgId & ".xml")
                    End If
                    ' Each message's entries end with a separator line in the protocol.
                    lstCreatedFiles.Add("-------------------------------------------------------------------------------------------")
                Next
                ' Protokoll erzeugen
                If lstCreatedFiles.Count > 0 Then
                    ' DruckeProtokoll draws lstCreatedFiles into the report's detail area, so it
                    ' is attached just before the document is built.
                    AddHandler verlauf.lkProtokoll.CreateDetailArea, AddressOf DruckeProtokoll
                    ' Building the document raises CreateDetailArea, which runs DruckeProtokoll.
                    verlauf.lkProtokoll.CreateDocument()
                    ' The protocol folder is created on demand below Ausgabepfad.
                    If Not IO.Directory.Exists(Ausgabepfad & "Protokoll\") Then
                        IO.Directory.CreateDirectory(Ausgabepfad & "Protokoll\")
                    End If
                    ' The file name joins the current time parts with underscores. Milliseconds
                    ' are padded only to two digits, so 7 ms gives 07 and 123 ms stays 123.
                    verlauf.lkProtokoll.ExportToPdf(Ausgabepfad & "Protokoll\" & "Lastschrift_" & Now.Year.ToString & "_" & Now.Month.ToString.PadLeft(2, "0") & "_" & Now.Day.ToString.PadLeft(2, "0") & "_" & Now.Hour.ToString.PadLeft(2, "0") & "_" & Now.Minute.ToString.PadLeft(2, "0") & "_" & Now.Second.ToString.PadLeft(2, "0") & "_" & Now.Millisecond.ToString.PadLeft(2, "0") & ".pdf")
                    ' The preview opens after the PDF is written, so the protocol file exists
                    ' whatever is done in the preview.
                    verlauf.lkProtokoll.ShowPreviewDialog()
                    ' The handler is detached so DruckeProtokoll is not attached twice to the same
                    ' report.
                    RemoveHandler verlauf.lkProtokoll.CreateDetailArea, AddressOf DruckeProtokoll
                End If
                'Ende
                verlauf.Visible = False
                ' The form is hidden first because ShowDialog on a form that is already visible
                ' throws an InvalidOperationException.
                verlauf.ShowDialog()
            End If
        Catch ex As Exception
            ' All errors of both phases end here, and only the log records them.
            WriteErrLog(ex)
        End Try
    End Sub
    ' Überweisung
    Public Sub ErstelleÜberweisung()
        ' Builds credit-transfer messages the same way ErstelleLastschrift builds direct debits,
        ' with two differences: there is no sequence type, and the Zahlungsdaten party is the
        ' debtor while the transaction party is the creditor.
        Dim mySQL As String = String.Empty
        Dim myTable As New DataTable

        Dim myÜberweisungen As New List(Of clSEPA.clÜberweisung)

        ' Merker für Control-Break
        Dim first As Boolean
        ' No sequence marker is needed: transfer blocks break only on company, collection number
        ' and execution date.
        Dim bfällig As Date
        Dim bFirma As Integer
        Dim bZD_Nr As String
        Dim verlauf As New frmVerlauf

        Dim myÜberweisung As New clSEPA.clÜberweisung
        Dim myPmtInf As New clSEPA.clPmtInfÜW
        Dim myCdtTrfTxInf As New clSEPA.clCdtTrfTxInf

        Try
            ' SQL about Kontobewegungen
            mySQL = "SELECT "
            mySQL += "Zahlungsdaten.Auftraggeber_Name,Zahlungsdaten.Ersteller,Zahlungsdaten.Erstelldatum,Zahlungsdaten.Firma, "
            mySQL += "Zahlungsdaten.Status,Zahlungsdaten.zd_Glaubiger_ID,Zahlungsdaten.zd_Name,Zahlungsdaten.zd_Strasse, "
            mySQL += "Zahlungsdaten.zd_PLZ_Ort,Zahlungsdaten.zd_Land_Kurz,Zahlungsdaten.zd_IBAN,Zahlungsdaten.zd_BIC, "
            mySQL += "Zahlungsdaten.zd_Date,Zahlungsdaten.zd_Programmname,Transaktion.Transaktions_Nr,Transaktion.Zahlungsdaten_Nr, "
            mySQL += "Transaktion.Art,Transaktion.Betrag,Transaktion.tr_Kundennummer,Transaktion.tr_Name,Transaktion.tr_Strasse, "
            mySQL += "Transaktion.tr_PLZ_Ort,Transaktion.tr_Land_Kurz,Transaktion.tr_IBAN,Transaktion.tr_BIC,Transaktion.Ausfuehrungsdatum, "
            mySQL += "Transaktion.LS_Typ,Transaktion.LS_Art,Transaktion.LS_Mandats_Nr,Transaktion.LS_MandatsStartDatum, "
            mySQL += "Transaktion.AVIS_Kennung,Transaktion.tr_Date,Transaktion.tr_Programmname,Transaktion.ETE_Nr "
            mySQL += "FROM Zahlungsdaten INNER JOIN Transaktion "
            mySQL += "ON Zahlungsdaten.Zahlungsdaten_Nr = Transaktion.Zahlungsdaten_Nr "
            ' Only UW rows are read, with no type filter.
            mySQL += "WHERE Transaktion.Art = 'UW' "
            mySQL += "AND NOT Zahlungsdaten.Status = 'DONE' AND NOT Zahlungsdaten.Status = 'FAIL' "
            ' As for direct debits, this ordering makes the control break group each company's
            ' rows and, within them, each collection and date.
            mySQL += "ORDER BY Zahlungsdaten.Firma, Zahlungsdaten.Zahlungsdaten_Nr, Transaktion.Ausfuehrungsdatum"

            bFirma = -1
            bZD_Nr = String.Empty
            ' Like in the direct-debit run, the first branch overwrites these values before any
            ' comparison.
            bfällig = Now.Date.AddDays(-30)
            first = True

            myÜberweisung = New clSEPA.clÜberweisung
            myPmtInf = New clSEPA.clPmtInfÜW
            myCdtTrfTxInf = New clSEPA.clCdtTrfTxInf
            verlauf = New frmVerlauf

            ' SQL about Kontobewegungen ausführen
            MyConnection.SelektionAusfuehren(mySQL, myTable)

            If (myTable Is Nothing) = False Then
                If myTable.Rows.Count > 0 Then
                    ' The progress window is created and shown only when rows exist.
                    verlauf = New frmVerlauf("Überweisung", myTable.Rows.Count)
                    verlauf.Show()

                    'Infos aus Transaktion auslesen und anhand des Firmennamen in die richtige Subliste packen
                    For Each tRow As DataRow In myTable.Rows
                        verlauf.einlesen("Lese ein: Überweisung " & NINS(tRow("Zahlungsdaten_Nr")))

                        If first = True Then
                            first = False

                            ' The raw Firma field value is passed to the constructor, unlike the
                            ' direct-debit run, which converts it with NINI first.
                            myÜberweisung = New clSEPA.clÜberweisung(tRow("Firma"))
                            myÜberweisung.GrpHdr.InitgPtyNm = NINS(tRow("Auftraggeber_Name"))

                            myPmtInf = New clSEPA.clPmtInfÜW
                            myPmtInf.Zahlungsdaten_Nr = NINS(tRow("Zahlungsdaten_Nr"))
                            ' Every transfer block gets priority NORM. No column of the row
                            ' chooses it.
                            myPmtInf.PmtTpInf.InstrPrty = clSEPA.clPmtTpInfÜW.enInstrPrty.NORM
                            ' The requested execution date uses year-month-day with two-digit
                            ' month and day.
                            myPmtInf.ReqdExctnDt = NINT(tRow("Ausfuehrungsdatum")).Year & "-" & _
                                                    NINT(tRow("Ausfuehrungsdatum")).Month.ToString.PadLeft(2, "0") & "-" & _
                                                    NINT(tRow("Ausfuehrungsdatum")).Day.ToString.PadLeft(2, "0")
                            ' In a transfer the Zahlungsdaten side pays, so its name, address,
                            ' IBAN and BIC fill the block's debtor fields.
                            myPmtInf.Dbtr.Nm = NINS(tRow("zd_Name")).Trim
                            myPmtInf.Dbtr.Pstladr.AdrLine1 = NINS(tRow("zd_Strasse")).Trim
                            myPmtInf.Dbtr.Pstladr.AdrLine2 = NINS(tRow("zd_PLZ_Ort")).Trim
                            myPmtInf.Dbtr.Pstladr.Ctry = NINS(tRow("zd_Land_Kurz")).Trim

                            myPmtInf.DbtrAcct.IBAN = NINS(tRow("zd_IBAN")).Trim

                            myPmtInf.DbtrAgt.BIC = NINS(tRow("zd_BIC")).Trim

                            myÜberweisung.PmtInf.Add(myPmtInf)

                            myCdtTrfTxInf = New clSEPA.clCdtTrfTxInf
                            myCdtTrfTxInf.Amt.InstdAmt = NIND(tRow("Betrag"))
                            ' The payee comes from the transaction row and fills the creditor
                            ' fields of the transaction.
                            myCdtTrfTxInf.Cdtr.Nm = NINS(tRow("tr_Name")).Trim
                            myCdtTrfTxInf.Cdtr.Pstladr.AdrLine1 = NINS(tRow("tr_Strasse")).Trim
                            myCdtTrfTxInf.Cdtr.Pstladr.AdrLine2 = NINS(tRow("tr_PLZ_Ort")).Trim
                            myCdtTrfTxInf.Cdtr.Pstladr.Ctry = NINS(tRow("tr_Land_Kurz")).Trim

                            myCdtTrfTxInf.CdtrAcct.IBAN = NINS(tRow("tr_IBAN")).Trim

                            myCdtTrfTxInf.CdtrAgt.BIC = NINS(tRow("tr_BIC")).Trim

                            ' As with direct debits, the message's MsgId names the folder in which
                            ' an advice may be saved.
                            myCdtTrfTxInf.RmtInf.Ustrd = GetVerwendungszweckByTxID(NINS(tRow("Transaktions_Nr")), NINS(tRow("Art")), myÜberweisung.GrpHdr.MsgId).Trim
                            myPmtInf.CdtTrfTxInf.Add(myCdtTrfTxInf)

                            ' The message is listed when it is created. Later rows of the same
                            ' company change it through myÜberweisung.
                            myÜberweisungen.Add(myÜberweisung)

                            'Merker hochsetzen
                            bFirma = NINI(tRow("Firma"))
                            ' The markers take this row's key for comparison with the next row.
                            bZD_Nr = NINS(tRow("Zahlungsdaten_Nr"))
                            bfällig = NINT(tRow("Ausfuehrungsdatum"))
                        ElseIf bFirma <> NINI(tRow("Firma")) Then
                            ' A new company starts a new message with its own first block.
                            myÜberweisung = New clSEPA.clÜberweisung(tRow("Firma"))
                            myÜberweisung.GrpHdr.InitgPtyNm = NINS(tRow("Auftraggeber_Name"))

                            myPmtInf = New clSEPA.clPmtInfÜW
                            myPmtInf.Zahlungsdaten_Nr = NINS(tRow("Zahlungsdaten_Nr"))
                            myPmtInf.PmtTpInf.InstrPrty = clSEPA.clPmtTpInfÜW.enInstrPrty.NORM
                            myPmtInf.ReqdExctnDt = NINT(tRow("Ausfuehrungsdatum")).Year & "-" & _
                                                    NINT(tRow("Ausfuehrungsdatum")).Month.ToString.PadLeft(2, "0") & "-" & _
                                                    NINT(tRow("Ausfuehrungsdatum")).Day.ToString.PadLeft(2, "0")
                            myPmtInf.Dbtr.Nm = NINS(tRow("zd_Name")).Trim
                            myPmtInf.Dbtr.Pstladr.AdrLine1 = NINS(tRow("zd_Strasse")).Trim
                            myPmtInf.Dbtr.Pstladr.AdrLine2 = NINS(tRow("zd_PLZ_Ort")).Trim
                            myPmtInf.Dbtr.Pstladr.Ctry = NINS(tRow("zd_Land_Kurz")).Trim

                            myPmtInf.DbtrAcct.IBAN = NINS(tRow("zd_IBAN")).Trim

                            myPmtInf.DbtrAgt.BIC = NINS(tRow("zd_BIC")).Trim

                            myÜberweisung.PmtInf.Add(myPmtInf)

                            myCdtTrfTxInf = New clSEPA.clCdtTrfTxInf
                            myCdtTrfTxInf.Amt.InstdAmt = NIND(tRow("Betrag"))
                            myCdtTrfTxInf.Cdtr.Nm = NINS(tRow("tr_Name")).Trim
                            myCdtTrfTxInf.Cdtr.Pstladr.AdrLine1 = NINS(tRow("tr_Strasse")).Trim
                            myCdtTrfTxInf.Cdtr.Pstladr.AdrLine2 = NINS(tRow("tr_PLZ_Ort")).Trim
                            myCdtTrfTxInf.Cdtr.Pstladr.Ctry = NINS(tRow("tr_Land_Kurz")).Trim

                            myCdtTrfTxInf.CdtrAcct.IBAN = NINS(tRow("tr_IBAN")).Trim

                            myCdtTrfTxInf.CdtrAgt.BIC = NINS(tRow("tr_BIC")).Trim

                            myCdtTrfTxInf.RmtInf.Ustrd = GetVerwendungszweckByTxID(NINS(tRow("Transaktions_Nr")), NINS(tRow("Art")), myÜberweisung.GrpHdr.MsgId).Trim
                            myPmtInf.CdtTrfTxInf.Add(myCdtTrfTxInf)

                            myÜberweisungen.Add(myÜberweisung)

                            'Merker hochsetzen
                            bFirma = NINI(tRow("Firma"))
                            bZD_Nr = NINS(tRow("Zahlungsdaten_Nr"))
                            bfällig = NINT(tRow("Ausfuehrungsdatum"))
                        Else ' bFirma = NINI(tRow("Firma")) //Firma und Datensammlung ist identisch
                            ' A block changes only on collection number or execution date.
                            If bZD_Nr <> NINS(tRow("Zahlungsdaten_Nr")) Or bfällig <> NINT(tRow("Ausfuehrungsdatum")) Then
                                ' A new block in the current company's message for a new
                                ' collection number or execution date.
                                myPmtInf = New clSEPA.clPmtInfÜW
                                myPmtInf.Zahlungsdaten_Nr = NINS(tRow("Zahlungsdaten_Nr"))
                                myPmtInf.PmtTpInf.InstrPrty = clSEPA.clPmtTpInfÜW.enInstrPrty.NORM
                                myPmtInf.ReqdExctnDt = NINT(tRow("Ausfuehrungsdatum")).Year & "-" & _
                                                        NINT(tRow("Ausfuehrungsdatum")).Month.ToString.PadLeft(2, "0") & "-" & _
                                                        NINT(tRow("Ausfuehrungsdatum")).Day.ToString.PadLeft(2, "0")
                                myPmtInf.Dbtr.Nm = NINS(tRow("zd_Name")).Trim
                                myPmtInf.Dbtr.Pstladr.AdrLine1 = NINS(tRow("zd_Strasse")).Trim
                                myPmtInf.Dbtr.Pstladr.AdrLine2 = NINS(tRow("zd_PLZ_Ort")).Trim
                                myPmtInf.Dbtr.Pstladr.Ctry = NINS(tRow("zd_Land_Kurz")).Trim

                                myPmtInf.DbtrAcct.IBAN = NINS(tRow("zd_IBAN")).Trim

                                myPmtInf.DbtrAgt.BIC = NINS(tRow("zd_BIC")).Trim

                                ' The block joins the message opened for this company.
                                myÜberweisung.PmtInf.Add(myPmtInf)

                                myCdtTrfTxInf = New clSEPA.clCdtTrfTxInf
                                myCdtTrfTxInf.Amt.InstdAmt = NIND(tRow("Betrag"))
                                myCdtTrfTxInf.Cdtr.Nm = NINS(tRow("tr_Name")).Trim
                                myCdtTrfTxInf.Cdtr.Pstladr.AdrLine1 = NINS(tRow("tr_Strasse")).Trim
                                myCdtTrfTxInf.Cdtr.Pstladr.AdrLine2 = NINS(tRow("tr_PLZ_Ort")).Trim
                                myCdtTrfTxInf.Cdtr.Pstladr.Ctry = NINS(tRow("tr_Land_Kurz")).Trim

                                myCdtTrfTxInf.CdtrAcct.IBAN = NINS(tRow("tr_IBAN")).Trim

                                myCdtTrfTxInf.CdtrAgt.BIC = NINS(tRow("tr_BIC")).Trim

                                myCdtTrfTxInf.RmtInf.Ustrd = GetVerwendungszweckByTxID(NINS(tRow("Transaktions_Nr")), NINS(tRow("Art")), myÜberweisung.GrpHdr.MsgId).Trim
                                myPmtInf.CdtTrfTxInf.Add(myCdtTrfTxInf)

                                'Merker hochsetzen
                                bFirma = NINI(tRow("Firma"))
                                bZD_Nr = NINS(tRow("Zahlungsdaten_Nr"))
                                bfällig = NINT(tRow("Ausfuehrungsdatum"))
                            Else
                                ' The key is unchanged, so only a transaction is appended to the
                                ' current block.
                                myCdtTrfTxInf = New clSEPA.clCdtTrfTxInf
                                myCdtTrfTxInf.Amt.InstdAmt = NIND(tRow("Betrag"))
                                myCdtTrfTxInf.Cdtr.Nm = NINS(tRow("tr_Name")).Trim
                                myCdtTrfTxInf.Cdtr.Pstladr.AdrLine1 = NINS(tRow("tr_Strasse")).Trim
                                myCdtTrfTxInf.Cdtr.Pstladr.AdrLine2 = NINS(tRow("tr_PLZ_Ort")).Trim
                                myCdtTrfTxInf.Cdtr.Pstladr.Ctry = NINS(tRow("tr_Land_Kurz")).Trim

                                myCdtTrfTxInf.CdtrAcct.IBAN = NINS(tRow("tr_IBAN")).Trim

                                myCdtTrfTxInf.CdtrAgt.BIC = NINS(tRow("tr_BIC")).Trim

                                myCdtTrfTxInf.RmtInf.Ustrd = GetVerwendungszweckByTxID(NINS(tRow("Transaktions_Nr")), NINS(tRow("Art")), myÜberweisung.GrpHdr.MsgId).Trim
                                myPmtInf.CdtTrfTxInf.Add(myCdtTrfTxInf)
                            End If
                        End If

                        ' Each row's Transaktion record stores the end-to-end value of its
                        ' transaction and the identifier of its block.
                        Dim sql As String = "UPDATE Transaktion SET ETE_Nr = '" & SqlWert(myCdtTrfTxInf.PmtID.EndToEnd) & "' , PID_Nr = '" & SqlWert(myPmtInf.PmtInfId) & "' WHERE Transaktions_Nr = '" & SqlWert(NINS(tRow("Transaktions_Nr"))) & "'"
                        myConnection.AbfrageAusfuehren(sql)
                    Next
                End If

                ' This step also runs with an empty list when no rows were read.
                verlauf.InitSchritt2("Verarbeite Überweisung", myÜberweisungen.Count)
                ' The protocol list is cleared so only this run's files are printed.
                lstCreatedFiles.Clear()
                For Each myÜberweisung In myÜberweisungen
                    verlauf.verarbeiten("Verarbeite Überweisung: " & myÜberweisung.GrpHdr.MsgId)

                    ' Files are expected in the Ueberweisung folder below Ausgabepfad, named after
                    ' MsgId.
                    myÜberweisung.GenerateSEPAMessage(Ausgabepfad)

                    ' The loop runs backwards because failing blocks are removed during it.
                    For iCounter As Integer = myÜberweisung.PmtInf.Count - 1 To 0 Step -1
                        '' Bad Workaround
                        myÜberweisung.PmtInf.Item(iCounter).GetErrorNode(New Xml.XmlDocument)

                        If myÜberweisung.PmtInf.Item(iCounter).ErrorOccured = True Then
                            ' FAIL keeps the whole collection out of later selections.
                            mySQL = "UPDATE Zahlungsdaten SET Status = 'FAIL' WHERE Zahlungsdaten_Nr = '" & SqlWert(myÜberweisung.PmtInf.Item(iCounter).Zahlungsdaten_Nr) & "'"
                            myConnection.AbfrageAusfuehren(mySQL)

                            ' The failed block is removed after its status has been written.
                            myÜberweisung.PmtInf.Remove(myÜberweisung.PmtInf.Item(iCounter))

                            ' Only the first failing block finds the plain folder. After the
                            ' rename the check is false.
                            If IO.Directory.Exists(Ausgabepfad & "Ueberweisung\" & myÜberweisung.GrpHdr.MsgId) = True Then
                                My.Computer.FileSystem.RenameDirectory(Ausgabepfad & "Ueberweisung\" & myÜberweisung.GrpHdr.MsgId, "ERROR_" & myÜberweisung.GrpHdr.MsgId)
                            End If
                            verlauf.addFehler()
                        ElseIf Not myÜberweisung.ErrorOccured Then
                            ' DONE only when the message reports no error as a whole.
                            mySQL = "UPDATE Zahlungsdaten SET Status = 'DONE' WHERE Zahlungsdaten_Nr = '" & SqlWert(myÜberweisung.PmtInf.Item(iCounter).Zahlungsdaten_Nr) & "'"
                            myConnection.AbfrageAusfuehren(mySQL)
                        End If
                    Next

                    ' Plain file found: its advices are listed, mailed and backed up.
                    If IO.File.Exists(Ausgabepfad & "Ueberweisung\" & myÜberweisung.GrpHdr.MsgId & ".xml") = True Then
                        lstCreatedFiles.Add("Lastschriftdatei: ""Ausgabepfad""\Ueberweisung\" & myÜberweisung.GrpHdr.MsgId & ".xml")
                        ' Avisse finden und anhängen
                        If IO.Directory.Exists(Ausgabepfad & "Ueberweisung\" & myÜberweisung.GrpHdr.MsgId) = True Then

                            Dim myDateien() As String = PdfDateien(Ausgabepfad & "Ueberweisung\" & myÜberweisung.GrpHdr.MsgId)

                            lstCreatedFiles.Add("Avisordner: ""Ausgabepfad""\Ueberweisung\" & myÜberweisung.GrpHdr.MsgId)

                            For Each myDatei In myDateien
                                lstCreatedFiles.Add(" --> Avisdatei: " & Microsoft.VisualBasic.Right(myDatei, myDatei.Length - myDatei.LastIndexOf("\")))
                                ' CRM mails are created only for advices of a message without the
                                ' ERROR_ prefix.
                                CRM_Email(myDatei)
                                SicherungErstellen(myDatei)
                            Next
                        End If

                        SicherungErstellen(Ausgabepfad & "Ueberweisung\" & myÜberweisung.GrpHdr.MsgId & ".xml")
                    ElseIf IO.File.Exists(Ausgabepfad & "Ueberweisung\ERROR_" & myÜberweisung.GrpHdr.MsgId & ".xml") = True Then
                        ' ERROR_ file: it and its advices are listed and backed up, with no CRM
                        ' mail.
                        lstCreatedFiles.Add("Lastschriftdatei: ""Ausgabepfad""\Ueberweisung\ERROR_" & myÜberweisung.GrpHdr.MsgId & ".xml")
                        ' Avisse finden und anhängen
                        If IO.Directory.Exists(Ausgabepfad & "Ueberweisung\ERROR_" & myÜberweisung.GrpHdr.MsgId) = True Then

                            Dim myDateien() As String = PdfDateien(Ausgabepfad & "Ueberweisung\ERROR_" & myÜberweisung.GrpHdr.MsgId)

                            lstCreatedFiles.Add("Avisordner: ""Ausgabepfad""\Ueberweisung\ERROR_" & myÜberweisung.GrpHdr.MsgId)

                            For Each myDatei In myDateien
                                lstCreatedFiles.Add(" --> Avisdatei: " & Microsoft.VisualBasic.Right(myDatei, myDatei.Length - myDatei.LastIndexOf("\")))
                                SicherungErstellen(myDatei)
                            Next
                        End If

                        SicherungErstellen(Ausgabepfad & "Ueberweisung\ERROR_" & myÜberweisung.GrpHdr.MsgId & ".xml")
                    End If
                    lstCreatedFiles.Add("-------------------------------------------------------------------------------------------")
                Next
                ' The protocol is built only when at least one entry was listed.
                If lstCreatedFiles.Count > 0 Then
                    'Protokoll generieren
                    AddHandler verlauf.lkProtokoll.CreateDetailArea, AddressOf DruckeProtokoll
                    verlauf.lkProtokoll.CreateDocument()
                    If Not IO.Directory.Exists(Ausgabepfad & "Protokoll\") Then
                        IO.Directory.CreateDirectory(Ausgabepfad & "Protokoll\")
                    End If
                    ' Same time-based file name as for direct debits, prefixed with Überweisung_.
                    ' Milliseconds are padded to two digits only.
                    verlauf.lkProtokoll.ExportToPdf(Ausgabepfad & "Protokoll\" & "Überweisung_" & Now.Year.ToString & "_" & Now.Month.ToString.PadLeft(2, "0") & "_" & Now.Day.ToString.PadLeft(2, "0") & "_" & Now.Hour.ToString.PadLeft(2, "0") & "_" & Now.Minute.ToString.PadLeft(2, "0") & "_" & Now.Second.ToString.PadLeft(2, "0") & "_" & Now.Millisecond.ToString.PadLeft(2, "0") & ".pdf")
                    verlauf.lkProtokoll.ShowPreviewDialog()
                    RemoveHandler verlauf.lkProtokoll.CreateDetailArea, AddressOf DruckeProtokoll
                End If
                'Ende
                verlauf.Visible = False
                ' Hidden first because ShowDialog refuses a form that is already visible.
                verlauf.ShowDialog()
            End If
        Catch ex As Exception
            ' Any error in either phase is logged, and the run ends here.
            WriteErrLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Advice records shared by AvisErstellen, which fills them, and CRM_Email, which reads them by
    ''' AVIS_Pfad. Rows are never removed in this module, so they accumulate over runs.
    ''' </summary>
    Private dtMail As New DataTable
    ''' <summary>
    ''' One-based number of the advice being built. GetVerwendungszweckByTxID raises it before each
    ''' AvisErstellen call, and dtMail_Row maps it to row Index - 1.
    ''' </summary>
    Private Index As Integer = 0

    ''' <summary>
    ''' Adds the six text columns. It is called only while dtMail has no rows.
    ''' </summary>
    Private Sub dtMail_Initial()
        Try
            dtMail.Clear()
            dtMail.Columns.Add("Transaktions_Nr")
            dtMail.Columns.Add("tr_Kundennummer")
            dtMail.Columns.Add("tr_Name")
            dtMail.Columns.Add("AVIS_Pfad")
            dtMail.Columns.Add("AVIS_Kennung")
            dtMail.Columns.Add("Typ")
        Catch ex As Exception
            WriteErrLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the given values into the row for tIndex, creating the row when that index does not
    ''' exist yet. Empty arguments leave the field untouched, so one advice can be filled in over
    ''' several calls.
    ''' </summary>
    Private Sub dtMail_Row(ByVal tIndex As Integer, Optional ByVal Transaktions_Nr As String = "", Optional ByVal tr_Kundennummer As String = "", Optional ByVal tr_Name As String = "", Optional ByVal AVIS_Pfad As String = "", Optional ByVal AVIS_Kennung As String = "", Optional ByVal Typ As String = "")
        Try
            ' The one-based index becomes a zero-based row index. For example, Index 3 addresses
            ' row 2.
            tIndex -= 1
            Dim myRow As DataRow
            ' The columns are set up before the first row is added.
            If dtMail.Rows.Count = 0 Then
                dtMail_Initial()
            End If
            ' The row exists: only the non-empty arguments overwrite its fields.
            If tIndex >= 0 And tIndex < dtMail.Rows.Count And dtMail.Rows.Count > 0 Then
                myRow = dtMail.Rows(tIndex)
                If Transaktions_Nr.Length > 0 Then
                    myRow.Item("Transaktions_Nr") = Transaktions_Nr
                End If
                If tr_Kundennummer.Length > 0 Then
                    myRow.Item("tr_Kundennummer") = tr_Kundennummer
                End If
                If tr_Name.Length > 0 Then
                    myRow.Item("tr_Name") = tr_Name
                End If
                If AVIS_Pfad.Length > 0 Then
                    myRow.Item("AVIS_Pfad") = AVIS_Pfad
                End If
                If AVIS_Kennung.Length > 0 Then
                    myRow.Item("AVIS_Kennung") = AVIS_Kennung
                End If
                If Typ.Length > 0 Then
                    myRow.Item("Typ") = Typ
                End If
                myRow = Nothing
            Else
                ' The index is beyond the table, so a new row is appended at the end. This matches
                ' the index only while each new Index gets its row on its first call, as
                ' AvisErstellen does.
                Dim row As DataRow
                row = dtMail.NewRow
                If Transaktions_Nr.Length > 0 Then
                    row.Item("Transaktions_Nr") = Transaktions_Nr
                End If
                If tr_Kundennummer.Length > 0 Then
                    row.Item("tr_Kundennummer") = tr_Kundennummer
                End If
                If tr_Name.Length > 0 Then
                    row.Item("tr_Name") = tr_Name
                End If
                If AVIS_Pfad.Length > 0 Then
                    row.Item("AVIS_Pfad") = AVIS_Pfad
                End If
                If AVIS_Kennung.Length > 0 Then
                    row.Item("AVIS_Kennung") = AVIS_Kennung
                End If
                If Typ.Length > 0 Then
                    row.Item("Typ") = Typ
                End If
                dtMail.Rows.Add(row)
            End If
        Catch ex As Exception
            WriteErrLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The account ID is placed into the query without quotes, so it has to hold the numeric
    ''' EingangsAccountID as text.
    ''' </summary>
    Public CRMMailKonto As String = ""
    ''' <summary>
    ''' Stores an outgoing mail for one advice PDF in the CRM tables: the mail row, an optional
    ''' recipient row, and an attachment row pointing at the PDF. Nothing is sent from here. Every
    ''' exit before the mail insert leaves the CRM tables untouched.
    ''' </summary>
    Private Sub CRM_Email(ByVal AVIS_Pfad As String)
        Try
            ' Without a CRM connection the advice is only saved and backed up.
            If CRMVerbindung = False Then
                Exit Sub
            End If

            Dim dtAnsprechpartner As DataTable
            Dim dtMailKonto As DataTable
            Dim dBF As New SELDARIO_Database4.DBFields
            Dim strSQL As String
            Dim strLastID As String
            Dim iMailIndex As Integer

            Dim ohneEmpfaenger As Boolean


            dtMailKonto = New DataTable
            dtAnsprechpartner = New DataTable

            strSQL = ""
            strLastID = ""

            ohneEmpfaenger = False

            ' Without a connection object no CRM tables can be written.
            If IsNothing(CRMConn) = True Then
                Exit Sub
            End If
            ' A failed attempt to open is silent: the method just returns, with no log entry.
            If CRMConn.State <> ConnectionState.Open Then
                Try
                    CRMConn.Open()
                Catch ex As Exception
                    Exit Sub
                End Try
            End If
            ' Rechecked because Open can return without the connection ending up open.
            If CRMConn.State <> ConnectionState.Open Then
                Exit Sub
            End If

            ' The row is found by exact string comparison with the path stored by AvisErstellen.
            ' If no row matches, iMailIndex keeps its initial 0 and the first row is used.
            For iB As Integer = 0 To dtMail.Rows.Count - 1
                If dtMail.Rows.Item(iB).Item("AVIS_Pfad") = AVIS_Pfad Then
                    iMailIndex = iB
                    Exit For
                End If
            Next

            ' The mail account gives the sender address, the user ID and the full name for the
            ' signature. Without it no mail is stored.
            strSQL = "SELECT AusgangsAccountID, MitarbeiterID, VollName, EMailAdresse FROM CRM_EMail_Eingangsserver WHERE EingangsAccountID = " & CRMMailKonto
            DBRead(CRMConn, dtMailKonto, strSQL)
            If IsNothing(dtMailKonto) = True OrElse dtMailKonto.Rows.Count = 0 Then
                Exit Sub
            End If

            ' Reads the contacts of the advice's customer number; Inaktiv = 1 excludes a contact,
            ' and NULL counts as active. Only the first row returned is used. The LEFT JOIN keeps
            ' contacts without an Adressenstamm record, leaving Name1 empty.
            strSQL = "SELECT Ansprechpartner.EMail, Adressenstamm.Name1 " & _
                     "FROM Ansprechpartner LEFT JOIN Adressenstamm ON Ansprechpartner.Kundennummer = Adressenstamm.Kunden_Nr " & _
                     "WHERE Kundennummer = '" & SqlWert(NINS(dtMail.Rows.Item(iMailIndex).Item("tr_Kundennummer"))) & "' " & _
                     "AND (NOT Inaktiv = 1 OR Inaktiv IS NULL)"
            DBRead(CRMConn, dtAnsprechpartner, strSQL)
            ' No contact at all also means no recipient.
            If IsNothing(dtAnsprechpartner) = True OrElse dtAnsprechpartner.Rows.Count <= 0 Then
                ohneEmpfaenger = True
            Else
                ' A mail without a usable recipient: no contact, an empty address, or an address
                ' that fails CheckValidMailAddressB. The mail is still stored, but with no recipient
                ' row and with status1 left at 0.
                If NINS(dtAnsprechpartner.Rows.Item(0).Item("EMail")).Trim.Length <= 0 OrElse CheckValidMailAddressB(NINS(dtAnsprechpartner.Rows.Item(0).Item("EMail")).Trim) = False Then
                    ohneEmpfaenger = True
                End If
            End If

            ' Base fields of every stored mail. UserID is the employee of the mail account, and
            ' kategorie marks it as sent.
            dBF.Add("Datum", Now, SELDARIO_Database4.DBFieldArray.DatenTyp.Datum)
            dBF.Add("UserID", NINI(dtMailKonto.Rows.Item(0).Item("MitarbeiterID")), SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
            dBF.Add("kategorie", "Gesendet")
            dBF.Add("Assigned", 1, SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
            dBF.Add("public1", 0, SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
            dBF.Add("geloescht", 0, SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)

            ' Typ other than LS or UW adds no subject field. Without a recipient, the customer
            ' number and, if present, Name1 are added to the subject so the mail can still be
            ' matched by hand.
            Select Case NINS(dtMail.Rows.Item(iMailIndex).Item("Typ"))
                Case "LS"
                    If ohneEmpfaenger = False Then
                        dBF.Add("betreff", "Einzugsavis: " & NINS(dtMail.Rows.Item(iMailIndex).Item("AVIS_Kennung")))
                    Else
                        If IsNothing(dtAnsprechpartner) = False AndAlso dtAnsprechpartner.Rows.Count > 0 AndAlso NINS(dtAnsprechpartner.Rows.Item(0).Item("Name1")).Trim.Length > 0 Then
                            dBF.Add("betreff", "Einzugsavis: " & NINS(dtMail.Rows.Item(iMailIndex).Item("AVIS_Kennung")) & " - " & NINS(dtMail.Rows.Item(iMailIndex).Item("tr_Kundennummer")) & " " & NINS(dtAnsprechpartner.Rows.Item(0).Item("Name1")))
                        Else
                            dBF.Add("betreff", "Einzugsavis: " & NINS(dtMail.Rows.Item(iMailIndex).Item("AVIS_Kennung")) & " - " & NINS(dtMail.Rows.Item(iMailIndex).Item("tr_Kundennummer")))
                        End If
                    End If
                Case "UW"
                    If ohneEmpfaenger = False Then
                        dBF.Add("betreff", "Zahlungsavis: " & NINS(dtMail.Rows.Item(iMailIndex).Item("AVIS_Kennung")))
                    Else
                        If IsNothing(dtAnsprechpartner) = False AndAlso dtAnsprechpartner.Rows.Count > 0 AndAlso NINS(dtAnsprechpartner.Rows.Item(0).Item("Name1")).Trim.Length > 0 Then
                            dBF.Add("betreff", "Zahlungsavis: " & NINS(dtMail.Rows.Item(iMailIndex).Item("AVIS_Kennung")) & " - " & NINS(dtMail.Rows.Item(iMailIndex).Item("tr_Kundennummer")) & " " & NINS(dtAnsprechpartner.Rows.Item(0).Item("Name1")))
                        Else
                            dBF.Add("betreff", "Zahlungsavis: " & NINS(dtMail.Rows.Item(iMailIndex).Item("AVIS_Kennung")) & " - " & NINS(dtMail.Rows.Item(iMailIndex).Item("tr_Kundennummer")))
                        End If
                    End If
            End Select
            ' The HTML body repeats the advice number and signs with the account's full name.
            dBF.Add("HTMLCode1", CRM_Email_HTMLCode1(NINS(dtMail.Rows.Item(iMailIndex).Item("Typ")), dtMail.Rows.Item(iMailIndex).Item("AVIS_Kennung"), NINS(dtMailKonto.Rows.Item(0).Item("VollName"))))
            dBF.Add("Absender", NINS(dtMailKonto.Rows.Item(0).Item("EMailAdresse")))


            ' HatAnhang is set because the attachment row below is always written.
            dBF.Add("HatAnhang", 1, SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
            dBF.Add("status1", 0, SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
            dBF.Add("prioritaet", 0, SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
            dBF.Add("Empfangsbestaetigung", 0, SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
            dBF.Add("ausgangsaccountID", NINI(dtMailKonto.Rows.Item(0).Item("AusgangsAccountID")), SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)

            ' Without an auto-increment ID the query is built with an ID column, and the new ID is
            ' read back from the text of that query.
            If EMailAutoID = False Then
                strSQL = dBF.CreateQuery(SELDARIO_Database4.DBFields.QueryType.INSERT, EnumConnectionType.SQLServer, "CRM_EMail", "", "ID")
                ' The ID is taken as the text between the last ", " and the last ")". For a query
                ' ending in ", 0, 57)" this gives 57.
                strLastID = strSQL.Substring(strSQL.LastIndexOf(", ") + 2)
                strLastID = strLastID.Substring(0, strLastID.LastIndexOf(")"))
                DBExecute(CRMConn, strSQL)
            Else
                strSQL = dBF.CreateQuery(SELDARIO_Database4.DBFields.QueryType.INSERT, EnumConnectionType.SQLServer, "CRM_EMail", "", "")
                ' With an identity column the insert and SCOPE_IDENTITY run in one batch, so the
                ' returned value is the ID created by this insert. This call goes through
                ' DBMailSQL rather than CRMConn.
                strSQL &= "; SELECT SCOPE_IDENTITY()"
                strLastID = NINI(SELDARIO_Database4.Execute.ExecuteScalar(DBMailSQL, strSQL, True)).ToString
            End If
            ' The field collection is reused for the next insert, so it must be emptied between
            ' inserts.
            dBF.Clear()

            ' A recipient row is written only for a mail with a recipient. The attachment row
            ' below is written in both cases.
            If ohneEmpfaenger = False Then
                ' The recipient row links to the mail by its ID and carries the first contact's
                ' address.
                dBF.Add("ID", NINI(strLastID), SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
                dBF.Add("geloescht", 0, SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
                dBF.Add("Adresse", NINS(dtAnsprechpartner.Rows.Item(0).Item("EMail")))
                dBF.Add("Versandart", 0, SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
                strSQL = dBF.CreateQuery(SELDARIO_Database4.DBFields.QueryType.INSERT, EnumConnectionType.SQLServer, "CRM_EMail_Empfaenger", "", "")
                DBExecute(CRMConn, strSQL)
                dBF.Clear()
            End If

            ' The attachment row links the PDF path to the mail.
            dBF.Add("ID", NINI(strLastID), SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
            dBF.Add("geloescht", 0, SELDARIO_Database4.DBFieldArray.DatenTyp.ZahlINT)
            dBF.Add("DateiPfad", NINS(dtMail.Rows.Item(iMailIndex).Item("AVIS_Pfad")))
            strSQL = dBF.CreateQuery(SELDARIO_Database4.DBFields.QueryType.INSERT, EnumConnectionType.SQLServer, "CRM_EMail_Anhaenge", "", "")
            DBExecute(CRMConn, strSQL)
            dBF.Clear()

            ' status1 is raised to 2 only after the recipient and attachment rows exist.
            If ohneEmpfaenger = False Then
                DBExecute(CRMConn, "UPDATE crm_email SET status1 = 2 WHERE ID = " & NINI(strLastID))
            Else
                DBExecute(CRMConn, "UPDATE crm_email SET status1 = 0 WHERE ID = " & NINI(strLastID))
            End If
        Catch ex As Exception
            ' Any failure after the mail row was inserted leaves that row in place with status1 0.
            WriteErrLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a short German HTML body for an advice mail. A Typ other than LS or UW returns an
    ''' empty string. The advice number and sender name are inserted as they are, without HTML
    ''' escaping.
    ''' </summary>
    Public Function CRM_Email_HTMLCode1(ByVal Typ As String, ByVal AVIS_Kennung As String, ByVal Absender As String) As String
        Dim strReturn As String = ""
        Try
            Select Case Typ
                Case "LS"
                    strReturn = "<html>" & vbCrLf & _
                                "<head>" & vbCrLf & _
                                "<title>Einzugsavis: " & AVIS_Kennung & "</title>" & vbCrLf & _
                                "</head>" & vbCrLf & _
                                "<body>" & vbCrLf & _
                                "<p>Sehr geehrte Damen und Herren,<br>" & vbCrLf & _
                                "<br>" & vbCrLf & _
                                "mit dem Einzug, Avisnummer: " & AVIS_Kennung & ",<br>ziehen wir folgende Rechnungen ein.<br>" & vbCrLf & _
                                "<br>" & vbCrLf & _
                                "Mit freundlichen Grüßen<br>" & vbCrLf & _
                                Absender & "</br>" & vbCrLf & _
                                "</body>" & vbCrLf & _
                                "</html>"

            Case "UW"
                    strReturn = "<html>" & vbCrLf & _
                                "<head>" & vbCrLf & _
                                "<title>Zahlungsavis: " & AVIS_Kennung & "</title>" & vbCrLf & _
                                "</head>" & vbCrLf & _
                                "<body>" & vbCrLf & _
                                "<p>Sehr geehrte Damen und Herren,<br>" & vbCrLf & _
                                "<br>" & vbCrLf & _
                                "mit der Zahlung, Avisnummer: " & AVIS_Kennung & ",<br>werden wir folgende Rechnungen überweisen.<br>" & vbCrLf & _
                                "<br>" & vbCrLf & _
                                "Mit freundlichen Grüßen<br>" & vbCrLf & _
                                Absender & "</br>" & vbCrLf & _
                                "</body>" & vbCrLf & _
                                "</html>"
            End Select

            Return strReturn
        Catch ex As Exception
            Return strReturn
        End Try
    End Function

    ''' <summary>
    ''' Checks an address against a pattern. It returns False for Nothing, for anything shorter than
    ''' 6 characters, and on any regex error, which is also logged.
    ''' </summary>
    Public Function CheckValidMailAddressB(ByVal MailAddy As String) As Boolean
        Dim strRegex As String
        Try
            If MailAddy Is Nothing Then
                Return False
            End If
            ' The pattern needs at least 8 characters anyway (two around @, two before the dot,
            ' two after it), so this only rejects very short input early.
            If MailAddy.Length < 6 Then
                Return False
            End If

            ' The part before @ and the domain name must each start and end with a letter or digit
            ' and have at least two characters. The last label after a dot must be letters only,
            ' may contain further dots, and needs at least two letters.
            strRegex = "^[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"
            If (System.Text.RegularExpressions.Regex.Match(MailAddy, strRegex).Success) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            WriteErrLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the remittance text for one transaction. It is either the enabled invoice fields
    ''' joined per invoice, or the number of a PDF advice made by AvisErstellen when the invoices do
    ''' not fit or the program name asks for an advice. If the transaction has no Verwendungszweck
    ''' rows, it returns an empty string.
    ''' </summary>
    Private Function GetVerwendungszweckByTxID(ByVal Transaktionsnummer As String, ByVal xTyp As String, ByVal MsgID As String) As String
        Dim mySQL As String = String.Empty
        Dim myTable As New DataTable
        Dim myVerwendungszweck As String = String.Empty
        Dim Limit_Anzahl_Positionen As Integer = 0
        Dim vKundennummer As Boolean ' Verwendungszweckstring
        Dim iRechnungsnummer As Boolean
        Dim iBruttoBetrag As Boolean
        Dim iSkontoBetrag As Boolean
        Dim iNettoBetrag As Boolean
        Dim myRow As DataRow

        Try
            myTable = New DataTable

            Dim dtTx = New DataTable

            iRechnungsnummer = False
            vKundennummer = False
            iBruttoBetrag = False
            iSkontoBetrag = False
            iNettoBetrag = False

            myTable = New DataTable

            ' Anzahl Rechnungen pro Verwendungszweck ermitteln
            mySQL = "SELECT * FROM LayoutVZ "
            ' Only the first LayoutVZ row is used. It switches the fields and sets the width
            ' budget per invoice.
            MyConnection.SelektionAusfuehren(mySQL, myTable)

            If (myTable Is Nothing = False) AndAlso myTable.Rows.Count > 0 Then
                Dim iPositionsbreite As Integer

                iPositionsbreite = 0

                ' Each switch adds the field's width: 19 for the invoice number, 8 for the
                ' customer number, 13 for each amount.
                If NINB(myTable.Rows.Item(0).Item("RechnungsnummerInVz")) = True Then
                    iPositionsbreite = iPositionsbreite + 19
                    iRechnungsnummer = True
                End If
                If NINB(myTable.Rows.Item(0).Item("KundennummerInVz")) = True Then
                    iPositionsbreite = iPositionsbreite + 8
                    vKundennummer = True
                End If
                If NINB(myTable.Rows.Item(0).Item("Brutto_BetragInVZ")) = True Then
                    iPositionsbreite = iPositionsbreite + 13
                    iBruttoBetrag = True
                End If
                If NINB(myTable.Rows.Item(0).Item("Skonto_BetragInVZ")) = True Then
                    iPositionsbreite = iPositionsbreite + 13
                    iSkontoBetrag = True
                End If
                If NINB(myTable.Rows.Item(0).Item("Netto_BetragInVZ")) = True Then
                    iPositionsbreite = iPositionsbreite + 13
                    iNettoBetrag = True
                End If
                ' Each enabled field adds its width to iPositionsbreite, and the limit is how many
                ' invoices fit into 144 at that width. Example: invoice number 19 plus net amount
                ' 13 gives 32, and Int(144 / 32) allows 4 invoices.
                ' With every field switched off the limit stays 0, as without a LayoutVZ row.
                If iPositionsbreite > 0 Then Limit_Anzahl_Positionen = Int(144 / iPositionsbreite)
            End If

            myTable = New DataTable
            ' Reads all invoice lines of the transaction. The subquery adds the transaction's
            ' customer number to every row as the column Kundennummer.
            mySQL = "SELECT *,(SELECT tr_Kundennummer FROM Transaktion WHERE Transaktions_Nr = '" & SqlWert(Transaktionsnummer) & "') AS Kundennummer FROM Verwendungszweck WHERE Transaktions_Nr = '" & SqlWert(Transaktionsnummer) & "'"
            MyConnection.SelektionAusfuehren(mySQL, myTable)

            If (myTable Is Nothing) = False AndAlso myTable.Rows.Count > 0 Then
                ' Instatitieren
                dtTx = New DataTable
                ' The program name decides whether an advice is forced. A missing transaction row
                ' makes Rows.Item(0) throw, and the Catch block then returns an empty text.
                mySQL = "SELECT tr_kundennummer, tr_programmname FROM Transaktion WHERE Transaktions_Nr = '" & SqlWert(Transaktionsnummer) & "'"
                MyConnection.SelektionAusfuehren(mySQL, dtTx)
                ' A program name starting with "1" always gets an advice, whatever the invoice
                ' count.
                If Mid(NINS(dtTx.Rows.Item(0).Item("tr_programmname")), 1, 1) = "1" Then
                    ' Index is raised before AvisErstellen so its dtMail_Row calls address a new
                    ' row, Index - 1.
                    Index = Index + 1
                    myVerwendungszweck = AvisErstellen(Transaktionsnummer, myTable, xTyp, MsgID)
                ElseIf myTable.Rows.Count > Limit_Anzahl_Positionen Then
                    Index = Index + 1
                    myVerwendungszweck = AvisErstellen(Transaktionsnummer, myTable, xTyp, MsgID)
                Else
                    ' Joins each invoice's enabled fields in the order customer number, invoice
                    ' number, gross, discount, net, ending each invoice with "/". Invoices R1 with
                    ' net 10 and R2 with net 5.5, and only those two fields on, give "R1 10.00/R2
                    ' 5.50/". The decimal separator follows the current culture.
                    myVerwendungszweck = ""
                    For Each myRow In myTable.Rows
                        If vKundennummer = True Then
                            myVerwendungszweck &= NINS(myRow.Item("Kundennummer")).Trim & " "
                        End If
                        If iRechnungsnummer = True Then
                            myVerwendungszweck &= NINS(myRow.Item("Rechnungsnummer")).Trim & " "
                        End If
                        If iBruttoBetrag = True Then
                            myVerwendungszweck &= Format(NIND(myRow.Item("Brutto_Betrag")), "#0.00") & " "
                        End If
                        If iSkontoBetrag = True Then
                            myVerwendungszweck &= Format(NIND(myRow.Item("Skonto_Betrag")), "#0.00") & " "
                        End If
                        If iNettoBetrag = True Then
                            myVerwendungszweck &= Format(NIND(myRow.Item("Netto_Betrag")), "#0.00") & " "
                        End If
                        ' Trim removes the space after the last field, so each invoice ends with
                        ' "/" directly.
                        myVerwendungszweck = myVerwendungszweck.Trim & "/"
                    Next
                End If
            End If
            ' The caller trims the result again.
            Return myVerwendungszweck
        Catch ex As Exception
            ' On error the text built so far is returned, which may be partial or empty.
            Return myVerwendungszweck
        End Try
    End Function

    ''' <summary>
    ''' Draws a PDF advice listing all invoice lines of one transaction, saves it in the MsgId
    ''' folder of the message, records it in dtMail, and writes the new advice number to Transaktion
    ''' and Verwendungszweck. It returns that number, or an empty string after a logged error.
    ''' </summary>
    Private Function AvisErstellen(ByVal xTransaktionsnummer As String, ByVal dtAvis As DataTable, ByVal xTyp As String, ByVal MsgId As String) As String
        Try
            ' Parameter-Variablen
            Dim mySQL As String

            ' Laufvariable
            Dim counter As Integer

            ' Schriftposition
            Dim lCorner As Single
            Dim FontSize As Integer

            Dim myFirma As Integer
            Dim dtAdress As New DataTable
            Dim dtAccount As New DataTable

            ' Avisobjekt
            Dim myAvis As New clSEPA.clZahlungsavis

            Dim SpeicherPfad As String

            Dim myRow As DataRow

            Dim gesamtNetto As Decimal = 0

            Dim myTable As Gnostice.PDFOne.PDFTable
            Dim AnzahlZeilen As Integer

            Dim AvissatzStandard As clSEPA.clAvissatz

            ' Avispage
            Dim pagAvis As Gnostice.PDFOne.PDFPage
            Dim lstAvis As List(Of Gnostice.PDFOne.PDFPage)

            ' LCorner
            lCorner = 1.0

            ' FontSize Breite
            FontSize = 10
            ' At most 25 invoice rows go on one page before the table is closed and a new page
            ' starts.
            AnzahlZeilen = 25

            ' Avispositionen ermitteln
            dtAvis = New DataTable
            mySQL = ""

            ' Anzahl Pages pro Avis
            counter = 0

            ' Objet definieren
            myAvis = New clSEPA.clZahlungsavis

            ' Lokale Variablen
            myFirma = -1

            SpeicherPfad = ""

            ' Avisnummer
            myAvis.Avisnummer = clSEPA.sharedFunctions.getNewID(clSEPA.sharedFunctions.enIdKind.AVIS)
            ' The first call for this Index appends the dtMail row with transaction number, advice
            ' number and type. Later calls with the same Index fill in more fields.
            dtMail_Row(Index, xTransaktionsnummer, , , , myAvis.Avisnummer, xTyp)

            ' Empfaenger - Sender
            dtAdress = New DataTable
            ' The recipient address comes from the transaction itself and fills the advice's
            ' recipient fields.
            mySQL = "SELECT DISTINCT tr_Kundennummer,tr_Name,tr_Strasse,tr_PLZ_Ort,tr_Land_Kurz FROM Transaktion WHERE Transaktions_Nr = '" & SqlWert(xTransaktionsnummer) & "'"
            MyConnection.SelektionAusfuehren(mySQL, dtAdress)
            If (dtAdress Is Nothing) = False AndAlso dtAdress.Rows.Count > 0 Then
                Dim BeginDataRow As DataRow
                BeginDataRow = dtAdress.Rows.Item(0)

                myAvis.Empfänger_KdNr = NINS(BeginDataRow.Item("tr_Kundennummer"))
                myAvis.Empfänger_Name = NINS(BeginDataRow.Item("tr_Name"))
                myAvis.Empfänger_Adresse.AdrLine1 = NINS(BeginDataRow.Item("tr_Strasse"))
                myAvis.Empfänger_Adresse.AdrLine2 = NINS(BeginDataRow.Item("tr_PLZ_Ort"))
                myAvis.Empfänger_Adresse.Ctry = NINS(BeginDataRow.Item("tr_Land_Kurz"))
                ' Adds customer number and name to this advice's dtMail row. CRM_Email uses the
                ' customer number to find the contact.
                dtMail_Row(Index, xTransaktionsnummer, NINS(BeginDataRow.Item("tr_Kundennummer")), NINS(BeginDataRow.Item("tr_Name")), , , xTyp)
                BeginDataRow = Nothing
            End If

            dtAdress = New DataTable
            ' The sender is the Zahlungsdaten record with the highest collection number among the
            ' transaction's rows.
            mySQL = "SELECT Firma,zd_Name,zd_Strasse,zd_PLZ_Ort,zd_Land_Kurz FROM Zahlungsdaten WHERE Zahlungsdaten_Nr = (SELECT MAX(Zahlungsdaten_Nr) FROM Transaktion WHERE Transaktions_Nr = '" & SqlWert(xTransaktionsnummer) & "')"
            MyConnection.SelektionAusfuehren(mySQL, dtAdress)
            If (dtAdress Is Nothing) = False AndAlso dtAdress.Rows.Count > 0 Then
                Dim BeginDataRow As DataRow
                BeginDataRow = dtAdress.Rows.Item(0)

                ' The company number from this record selects the contact person data below. It
                ' stays -1 when no record is found.
                myFirma = NIND(BeginDataRow.Item("Firma"))

                myAvis.Sender_Name = NINS(BeginDataRow.Item("zd_Name"))
                myAvis.Sender_Adresse.AdrLine1 = NINS(BeginDataRow.Item("zd_Strasse"))
                myAvis.Sender_Adresse.AdrLine2 = NINS(BeginDataRow.Item("zd_PLZ_Ort"))
                myAvis.Sender_Adresse.Ctry = NINS(BeginDataRow.Item("zd_Land_Kurz"))
                BeginDataRow = Nothing
            End If

            dtAccount = New DataTable
            ' The contact person shown on the first page comes from the first Avisdaten row of the
            ' company.
            mySQL = "SELECT * FROM Avisdaten WHERE Firmennummer = " & myFirma
            MyConnection.SelektionAusfuehren(mySQL, dtAccount)
            If (dtAccount Is Nothing) = False AndAlso dtAccount.Rows.Count > 0 Then
                Dim BeginDataRow As DataRow
                BeginDataRow = dtAccount.Rows.Item(0)

                myAvis.Sachbearbeiter.Anrede = NINS(BeginDataRow.Item("Anrede"))
                myAvis.Sachbearbeiter.Nachname = NINS(BeginDataRow.Item("Nachname"))
                myAvis.Sachbearbeiter.Telefonnummer = NINS(BeginDataRow.Item("Telefonnummer"))
                myAvis.Sachbearbeiter.Faxnummer = NINS(BeginDataRow.Item("Faxnummer"))
                myAvis.Sachbearbeiter.EMail = NINS(BeginDataRow.Item("EMail"))
                BeginDataRow = Nothing
            End If


            dtAvis = New DataTable
            ' Invoice lines are read again here, so the table passed in as dtAvis is never used.
            mySQL = "SELECT * FROM Verwendungszweck WHERE Transaktions_Nr = '" & SqlWert(xTransaktionsnummer) & "'"
            MyConnection.SelektionAusfuehren(mySQL, dtAvis)
            If (dtAvis Is Nothing) = False AndAlso dtAvis.Rows.Count > 0 Then
                ' Avispositionen intern
                For Each myRow In dtAvis.Rows
                    ' Each invoice line becomes one advice record, in the order the query returns
                    ' them.
                    AvissatzStandard = New clSEPA.clAvissatz
                    AvissatzStandard.Rechnungsnummer = NINS(myRow.Item("Rechnungsnummer"))
                    AvissatzStandard.Rechnungsdatum = NINS(myRow.Item("Rechnungsdatum"))
                    AvissatzStandard.Brutto_Betrag = NIND(myRow.Item("Brutto_Betrag"))
                    AvissatzStandard.Skonto_Betrag = NIND(myRow.Item("Skonto_Betrag"))
                    AvissatzStandard.Netto_Betrag = NIND(myRow.Item("Netto_Betrag"))

                    myAvis.Avissätze.Add(AvissatzStandard)
                Next
            End If

            ' Page initialisieren
            lstAvis = New List(Of Gnostice.PDFOne.PDFPage)
            ' The first page is created here and replaced at once by newAvisPage, which also draws
            ' the page header and addresses.
            pagAvis = New Gnostice.PDFOne.PDFPage(Drawing.Printing.PaperKind.A4)

            ' ----------------------------------------------------
            ' LKS = Lastschrift / Gutschrift
            ' Generierung Anschluss 1
            ' ----------------------------------------------------
            newAvisPage(pagAvis, myAvis, lCorner, lstAvis.Count + 1)

            ' Rahmen um Schrift
            pagAvis.DrawRectangle(New Pen(Color.Black, 1), 4.5, 1.4, 3, 2.6, False, True)

            ' Überschrift
            Select Case xTyp
                ' The heading follows the type. For any other type the heading is left out.
                Case "LS"
                    pagAvis.WriteText("Einzugsavis", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 16), 4.55, 1.4)
                Case "UW"
                    pagAvis.WriteText("Zahlungsavis", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 16), 4.55, 1.4)
            End Select

            ' Each label is written in 8 point with its value 0.1 below in 12 point, inside the
            ' frame drawn above.
            pagAvis.WriteText("Datum", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 8), 4.55, 1.7)
            pagAvis.WriteText(Now.Date.ToShortDateString, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), 4.55, 1.8)

            pagAvis.WriteText("Sachbearbeiter", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 8), 4.55, 2.0)
            pagAvis.WriteText(myAvis.Sachbearbeiter.Anrede & " " & myAvis.Sachbearbeiter.Nachname, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), 4.55, 2.1)

            pagAvis.WriteText("Telefon", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 8), 4.55, 2.4)
            pagAvis.WriteText(myAvis.Sachbearbeiter.Telefonnummer, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), 4.55, 2.5)

            pagAvis.WriteText("Fax", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 8), 4.55, 2.8)
            pagAvis.WriteText(myAvis.Sachbearbeiter.Faxnummer, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), 4.55, 2.9)

            pagAvis.WriteText("eMail", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 8), 4.55, 3.2)
            pagAvis.WriteText(myAvis.Sachbearbeiter.EMail, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), 4.55, 3.3)

            ' Kundennummer Textfeld Highlighten
            pagAvis.WriteText("Ihre Kundennummer", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 8), 4.55, 3.6)
            pagAvis.WriteText(myAvis.Empfänger_KdNr, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), 4.55, 3.7)

            ' The greeting and the introduction appear only on the first page. Later pages carry
            ' only the header from newAvisPage and the table.
            pagAvis.WriteText("Sehr geehrte Damen und Herren,", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), lCorner, 4.0)

            Select Case xTyp
                Case "LS"
                    pagAvis.WriteText("mit dem Einzug , Avisnummer: " & myAvis.Avisnummer & ", ziehen wir folgende", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), lCorner, 4.4)
                    pagAvis.WriteText("Rechnungen ein.", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), lCorner, 4.6)
                Case "UW"
                    pagAvis.WriteText("mit der Zahlung , Avisnummer: " & myAvis.Avisnummer & ", werden wir folgende", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), lCorner, 4.4)
                    pagAvis.WriteText("Rechnungen überweisen.", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), lCorner, 4.6)
            End Select
            ' Writes the advice number and type to the dtMail row again. These values are the same
            ' as in the first call.
            dtMail_Row(Index, xTransaktionsnummer, , , , myAvis.Avisnummer, xTyp)

            ' Tabelle initialisieren
            myTable = New Gnostice.PDFOne.PDFTable(5)

            ' Spaltenueberschriften erzeugen
            newAvisTable(myTable, FontSize)

            ' Avissätze erzeugen
            For Each AvissatzStandard In myAvis.Avissätze

                ' Counter erhöhen
                counter = counter + 1

                ' Avissatz erstellen
                myTable.AddCell(1, 1, System.Drawing.Color.White, AvissatzStandard.Rechnungsnummer.Trim, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Left)
                ' One table row per invoice: number and date aligned left, the three amounts
                ' aligned right, each amount formatted with two decimals.
                myTable.AddCell(1, 1, System.Drawing.Color.White, AvissatzStandard.Rechnungsdatum, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Left)
                myTable.AddCell(1, 1, System.Drawing.Color.White, Format(AvissatzStandard.Brutto_Betrag, "#0.00"), New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Right)
                myTable.AddCell(1, 1, System.Drawing.Color.White, Format(AvissatzStandard.Skonto_Betrag, "#0.00"), New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Right)
                myTable.AddCell(1, 1, System.Drawing.Color.White, Format(AvissatzStandard.Netto_Betrag, "#0.00"), New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Right)

                ' When 25 rows are full, the table is placed on the current page, that page is
                ' stored, and both are replaced by new ones. With 30 invoices, page 1 holds 25
                ' rows and page 2 holds 5 rows plus the total. With exactly 25, page 2 holds only
                ' the header rows and the total.
                If counter = AnzahlZeilen Then
                    pagAvis.AddTable(lCorner, 5, myTable)
                    lstAvis.Add(pagAvis)
                    newAvisTable(myTable, FontSize)
                    newAvisPage(pagAvis, myAvis, lCorner, lstAvis.Count + 1)
                    ' Avisposition goes new Avis
                    counter = 0
                End If

                ' Gesamtsumme Netto
                gesamtNetto = gesamtNetto + AvissatzStandard.Netto_Betrag
            Next

            ' Gesamtsumme
            counter = counter + 1
            ' The total label spans the first four columns, so the sum lands in the net column.
            Select Case xTyp
                Case "LS"
                    myTable.AddCell(1, 4, System.Drawing.Color.White, "Lastschrift:", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Left)
                Case "UW"
                    myTable.AddCell(1, 4, System.Drawing.Color.White, "Überweisung:", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Left)
            End Select

            ' The total is the sum of the net amounts only.
            myTable.AddCell(1, 1, System.Drawing.Color.White, Format(gesamtNetto, "#0.00"), New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Right)
            ' Here counter lies between 1 and 25, so the last table is placed and its page stored.
            If counter > 0 And counter <= AnzahlZeilen Then
                pagAvis.AddTable(lCorner, 5, myTable)
                lstAvis.Add(pagAvis)
            End If

            ' pdAvis is a module field, replaced for each advice and closed below.
            pdAvis = New Gnostice.PDFOne.PDFDocument

            For Each myPage As Gnostice.PDFOne.PDFPage In lstAvis
                pdAvis.AddPage(myPage)
            Next

            Select Case xTyp
                Case "LS"
                    ' Lastschrift Speicherpfad
                    If IO.Directory.Exists(Ausgabepfad & "Lastschrift\" & MsgId & "\") = False Then
                        ' The MsgId folder is created with the first advice of a message. Its
                        ' existence later tells the run methods that advices exist.
                        IO.Directory.CreateDirectory(Ausgabepfad & "Lastschrift\" & MsgId & "\")
                    End If
                    ' The file is named AVIS_customer number_name_advice number.pdf inside the
                    ' MsgId folder, each character of the name that a file name cannot hold
                    ' replaced by _. This path is stored in dtMail and matched again by CRM_Email.
                    SpeicherPfad = (Ausgabepfad & "Lastschrift\" & _
                                   MsgId & _
                                   "\AVIS_" & myAvis.Empfänger_KdNr & "_" & _
                                   String.Join("_", myAvis.Empfänger_Name.Split(IO.Path.GetInvalidFileNameChars)) & "_" & _
                                   myAvis.Avisnummer & ".pdf")
                    ' Saving the PDF throws if the path is not writable, and the Catch block then
                    ' returns an empty advice number.
                    pdAvis.Save(SpeicherPfad)
                Case "UW"
                    ' Ueberweisung Speicherpfad
                    If IO.Directory.Exists(Ausgabepfad & "Ueberweisung\" & MsgId & "\") = False Then
                        IO.Directory.CreateDirectory(Ausgabepfad & "Ueberweisung\" & MsgId & "\")
                    End If
                    SpeicherPfad = (Ausgabepfad & "Ueberweisung\" & _
                                   MsgId & _
                                   "\AVIS_" & myAvis.Empfänger_KdNr & "_" & _
                                   String.Join("_", myAvis.Empfänger_Name.Split(IO.Path.GetInvalidFileNameChars)) & "_" & _
                                   myAvis.Avisnummer & ".pdf")
                    pdAvis.Save(SpeicherPfad)
            End Select

            ' The saved path is what CRM_Email looks for. For a type other than LS or UW the path
            ' stays empty, and the field is left untouched.
            dtMail_Row(Index, xTransaktionsnummer, , , SpeicherPfad, , xTyp)
            ' The document is closed after saving, so the next advice starts with a fresh one.
            pdAvis.Close()
            pdAvis.Dispose()

            ' The advice number is stored on the transaction and on each of its invoice lines.
            mySQL = "UPDATE Transaktion SET AVIS_Kennung = '" & SqlWert(myAvis.Avisnummer) & "' WHERE Transaktions_Nr = '" & SqlWert(xTransaktionsnummer) & "'"
            MyConnection.AbfrageAusfuehren(mySQL)

            mySQL = "UPDATE Verwendungszweck SET AVIS_Kennung = '" & SqlWert(myAvis.Avisnummer) & "' WHERE Transaktions_Nr = '" & SqlWert(xTransaktionsnummer) & "'"
            MyConnection.AbfrageAusfuehren(mySQL)

            ' The caller uses this number as the remittance text.
            Return myAvis.Avisnummer
        Catch ex As Exception
            ' After an error the caller gets an empty remittance text, while dtMail may already
            ' hold a row for this Index.
            WriteErrLog(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Replaces the caller's table, which is passed ByRef, with a new five-column table that
    ''' already holds the heading row and a blank row. This is why AvisErstellen can go on adding
    ''' cells to myTable after calling it.
    ''' </summary>
    Private Sub newAvisTable(ByRef xTable As Gnostice.PDFOne.PDFTable, ByVal FontSize As Integer)
        ' Five columns of 1.27 inch each, 6.35 inch in total, with 0.2 as the further size given
        ' to the constructor.
        xTable = New Gnostice.PDFOne.PDFTable(5, _
                                              New Single() {1.27, 1.27, 1.27, 1.27, 1.27}, _
                                              0.2, _
                                              Gnostice.PDFOne.PDFMeasurementUnit.Inch)

        ' The heading cells are shaded in PaleTurquoise and use the same font size as the invoice
        ' rows.
        xTable.AddCell(1, 1, System.Drawing.Color.PaleTurquoise, "Rechnungsnummer", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Center)
        xTable.AddCell(1, 1, System.Drawing.Color.PaleTurquoise, "Rechnungsdatum", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Center)
        xTable.AddCell(1, 1, System.Drawing.Color.PaleTurquoise, "Bruttobetrag", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Center)
        xTable.AddCell(1, 1, System.Drawing.Color.PaleTurquoise, "Skonto", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Center)
        xTable.AddCell(1, 1, System.Drawing.Color.PaleTurquoise, "Nettobetrag", New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, FontSize), System.Drawing.Color.Black, Gnostice.PDFOne.PDFAlignment.Center)

        ' Leerzeile
        xTable.AddCell(1, 5, "", Gnostice.PDFOne.PDFAlignment.Center)

        ' Tabelleneinstellungen
        xTable.CellRightMargin = 0.05
        xTable.CellLeftMargin = 0.05
        ' Rows grow in height when a cell's text needs more than one line.
        xTable.AutoAdjustRowHeight = True

    End Sub

    ''' <summary>
    ''' Replaces the caller's page, passed ByRef, with a new A4 page holding the page number, the
    ''' advice number, the sender line and the recipient address. PageCount is the number printed,
    ''' so the caller passes the count of stored pages plus one.
    ''' </summary>
    Private Sub newAvisPage(ByRef xPage As Gnostice.PDFOne.PDFPage, ByVal myAvis As clSEPA.clZahlungsavis, ByVal lCorner As Single, ByVal PageCount As Integer)
        Dim strAbsender As String = String.Empty
        ' A new page object is assigned, so the page the caller held before is no longer
        ' referenced through this variable.
        xPage = New Gnostice.PDFOne.PDFPage(Drawing.Printing.PaperKind.A4)

        ' Seitenzahl schreiben
        xPage.WriteText("Seite " & PageCount & "       " & "Avisnummer: " & myAvis.Avisnummer, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 7), 0.2, 0.2)

        ' Absenderdaten
        strAbsender = myAvis.Sender_Name & " "
        ' The sender line order is name, street, country, then postal code and town, each followed
        ' by a space.
        strAbsender &= myAvis.Sender_Adresse.AdrLine1 & " "
        strAbsender &= myAvis.Sender_Adresse.Ctry & " "
        strAbsender &= myAvis.Sender_Adresse.AdrLine2 & " "

        xPage.WriteText(strAbsender, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 6), lCorner, 1.65)
        Dim fontAbsender As Gnostice.PDFOne.PDFFont
        fontAbsender = New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 6)

        ' The underline is as long as the sender text measured in inches at 6 point, starting at
        ' lCorner.
        xPage.DrawLine(New Pen(Color.Black, 1), New PointF(lCorner, 1.8), New PointF(lCorner + fontAbsender.GetTextWidth(strAbsender, Gnostice.PDFOne.PDFMeasurementUnit.Inch), 1.8))

        ' Empfaengerdaten
        xPage.WriteText(myAvis.Empfänger_Name, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), lCorner, 2.1)
        ' The recipient block prints street, then country and postal code with town on one line.
        xPage.WriteText(myAvis.Empfänger_Adresse.AdrLine1, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), lCorner, 2.3)
        xPage.WriteText(myAvis.Empfänger_Adresse.Ctry & " " & myAvis.Empfänger_Adresse.AdrLine2, New Gnostice.PDFOne.PDFFont(Gnostice.PDFOne.StdType1Font.Helvetica, 12), lCorner, 2.5)
    End Sub

    ''' <summary>
    ''' Draws the protocol into the report's detail area: a title, one line per entry of
    ''' lstCreatedFiles, then a label and a line for a signature. Any exception is ignored, so the
    ''' report is then just missing part of its content.
    ''' </summary>
    Private Sub DruckeProtokoll(ByVal sender As Object, ByVal e As DevExpress.XtraPrinting.CreateAreaEventArgs)
        Try

            ' yPosition is the running top edge. Each item moves it down by its measured height
            ' plus a gap.
            Dim yPosition As Double = 50
            ' A 1x1 bitmap gives a Graphics object used only to measure text heights.
            Dim bmp As Bitmap = New Bitmap(1, 1)
            Dim measureGraphic As Graphics = Graphics.FromImage(bmp)

            Dim myLine As New DevExpress.XtraPrinting.LineBrick

            Dim brick As New DevExpress.XtraPrinting.TextBrick
            brick.Text = "Protokoll der Erzeugten Dateien"
            brick.Font = New Font("Tahoma", 16, FontStyle.Regular)
            brick.Rect = New RectangleF(10, yPosition, 600.0F, measureGraphic.MeasureString(brick.Text, brick.Font).Height)
            yPosition += measureGraphic.MeasureString(brick.Text, brick.Font).Height + 10
            brick.BorderColor = Color.Transparent
            e.Graph.DrawBrick(brick, brick.Rect)

            For Each Eintrag As String In lstCreatedFiles
                Dim myTextBrick As New DevExpress.XtraPrinting.TextBrick

                ' Each entry is drawn in 8 point Tahoma, 600 wide, starting at x = 10.
                myTextBrick.Text = Eintrag
                myTextBrick.Font = New Font("Tahoma", 8, FontStyle.Regular)
                myTextBrick.Rect = New RectangleF(10, yPosition, 600.0F, measureGraphic.MeasureString(myTextBrick.Text, myTextBrick.Font).Height)
                ' 10 units of space follow each entry.
                yPosition += measureGraphic.MeasureString(myTextBrick.Text, myTextBrick.Font).Height + 10
                myTextBrick.BorderColor = Color.Transparent
                e.Graph.DrawBrick(myTextBrick, myTextBrick.Rect)

            Next

            brick = New DevExpress.XtraPrinting.TextBrick
            brick.Text = "Durchgeführt / geprüft von:"
            brick.Font = New Font("Tahoma", 10, FontStyle.Regular)
            ' The signature label sits 20 below the last entry, and yPosition then moves a further
            ' 60 below it to leave room to sign.
            brick.Rect = New RectangleF(10, CSng(yPosition + 20), 600.0F, measureGraphic.MeasureString(brick.Text, brick.Font).Height)
            yPosition += measureGraphic.MeasureString(brick.Text, brick.Font).Height + 60
            brick.BorderColor = Color.Transparent
            e.Graph.DrawBrick(brick, brick.Rect)

            ' The line brick below the label marks where the signature goes.
            myLine = New DevExpress.XtraPrinting.LineBrick()
            myLine.LineWidth = 250
            myLine.BorderStyle = DevExpress.XtraPrinting.BorderSide.Right
            myLine.LineStyle = Drawing2D.DashStyle.DashDot
            myLine.LineDirection = DevExpress.XtraReports.UI.LineDirection.Slant
            myLine.Rect = (New RectangleF(10, yPosition, 250, 1))
            yPosition += 10
            myLine.BorderColor = Color.Black
            e.Graph.DrawBrick(myLine)
            ' The measuring objects are disposed only on success. After an exception they are left
            ' to the garbage collector.
            measureGraphic.Dispose()
            bmp.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copies a file from the Ausgabepfad tree into the same relative place under Sicherungspfad,
    ''' creating folders as needed. Nothing is copied when either path is empty or the file is not
    ''' under Ausgabepfad.
    ''' </summary>
    Private Sub SicherungErstellen(ByVal Dateipfad As String)
        Try
            ' Every condition is checked as written: a Sicherungspfad of Nothing throws and is
            ' logged.
            If Dateipfad.Length > 0 And Sicherungspfad.Length > 0 AndAlso Dateipfad.Contains(Ausgabepfad) = True Then
                Dim xVerzeichnis As String
                Dim xDatei As String
                xVerzeichnis = ""
                xDatei = ""
                ' Every occurrence of Ausgabepfad is replaced. For example, with Ausgabepfad
                ' "D:\Out\" and Sicherungspfad "E:\Bak\", "D:\Out\Lastschrift\M1.xml" becomes
                ' "E:\Bak\Lastschrift\M1.xml".
                xDatei = Dateipfad.Replace(Ausgabepfad, Sicherungspfad)
                If xDatei.Contains("\") = True Then
                    xVerzeichnis = xDatei.Substring(0, xDatei.LastIndexOf("\"))
                    If IO.Directory.Exists(xVerzeichnis) = False Then
                        IO.Directory.CreateDirectory(xVerzeichnis)
                    End If
                    ' File.Copy does not overwrite, so an existing backup with the same name
                    ' throws and is logged, leaving the old copy in place.
                    IO.File.Copy(Dateipfad, xDatei)
                End If
            End If
        Catch ex As Exception
            WriteErrLog(ex)
        End Try
    End Sub

    ' The advice PDFs of a message folder, as folder & "\" & name (Mono's GetFiles joins them with "/").
    Private Function PdfDateien(ByVal Ordner As String) As String()
        ' Only the folder itself is searched, not its subfolders.
        Return IO.Directory.GetFiles(Ordner, "*.pdf").Select(Function(f) Ordner & "\" & IO.Path.GetFileName(f)).ToArray()
    End Function

    ' Text für SQL-Literale maskieren
    Private Function SqlWert(ByVal Wert As String) As String
        ' Doubles each single quote so the value can sit inside a SQL string literal: it's becomes
        ' it''s. Nothing becomes an empty string.
        If Wert Is Nothing Then
            Return ""
        End If
        Return Wert.Replace("'", "''")
    End Function

    ' Varaiblen
    Private pdAvis As New Gnostice.PDFOne.PDFDocument
    ''' <summary>
    ''' Lines of the current run's protocol. The run methods clear and fill the list, and
    ''' DruckeProtokoll prints it.
    ''' </summary>
    Private lstCreatedFiles As New List(Of String)
End Module
