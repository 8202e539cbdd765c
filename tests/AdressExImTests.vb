' Address transfer frmAdressExIm: FIBU company addresses into the CRM, both sides Access files
' (stubs/OleDb) or both on the SQL Server stand-in, in databases the test writes.
Public Class AdressExImTests
    ''' <summary>
    ''' For SQL it connects to the server with no database, drops and recreates the named one, then
    ''' reconnects inside it; for Access, name is a file path given to NewAccessFile. The statements
    ''' then run in order on the new database.
    ''' </summary>
    Private Shared Function NewDb(ByVal sql As Boolean, ByVal name As String, ByVal ParamArray statements() As String) As IDbConnection
        Dim db As IDbConnection = Nothing
        If sql Then
            Database.DBConnect(db, SqlServer, "", SqlUser, SqlPassword, Database.EnumConnectionType.SQL)
            Database.DBExecute(db, "DROP DATABASE IF EXISTS " & name)
            Database.DBExecute(db, "CREATE DATABASE " & name)
            Database.DBConnect(db, SqlServer, name, SqlUser, SqlPassword, Database.EnumConnectionType.SQL)
        Else
            db = NewAccessFile(name)
        End If
        For Each s In statements
            Database.DBExecute(db, s)
        Next
        Return db
    End Function

    ''' <summary>
    ''' Each row becomes its values joined by |, with NULL giving an empty field, so whole rows can
    ''' be compared as strings.
    ''' </summary>
    Private Shared Function Rows(ByVal db As IDbConnection, ByVal query As String) As IEnumerable(Of String)
        Dim t As New DataTable
        Database.DBRead(db, t, query)
        Return t.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray))
    End Function

    <Theory, InlineData(False), InlineData(True)>
    Public Sub StartCopiesTheCompanysAddressesOnceAndHoldsTheFlag(ByVal sql As Boolean)
        Dim dir = NewFolder()
        ' On SQL the names are databases on the server; on Access they are files in a fresh
        ' folder.
        Dim fibuName = If(sql, "FIBU9", Path.Combine(dir, "FIBU.mdb")), crmName = If(sql, "CRM9", Path.Combine(dir, "CRM.mdb"))
        ' Company 3 has customer 1001 twice and 1002 once; company 4's address 1003 must not be
        ' copied.
        NewDb(sql, fibuName, "CREATE TABLE FIBFIRM (FFFIRMA INT, FFNAME VARCHAR(100), FFSTRASSE VARCHAR(100), FFPLZ VARCHAR(10), FFORT VARCHAR(100))",
              "CREATE TABLE FIBADR (FAFIRMA INT, FAKULI INT, FANAME1 VARCHAR(100), FANAME2 VARCHAR(100), FASTRASSE VARCHAR(100), FAPLZ VARCHAR(10), FAORT VARCHAR(100), FALAND VARCHAR(3), FAEMAIL VARCHAR(255))",
              "INSERT INTO FIBFIRM VALUES (3, 'Muster GmbH', '', '12345', 'Musterstadt')",
              "INSERT INTO FIBFIRM VALUES (4, 'Andere AG', 'Weg 9', '54321', 'Anderswo')",
              "INSERT INTO FIBADR VALUES (3, 1001, 'O''Neil', 'Bau', 'Weg 1', '11111', 'Alt', 'D', 'a@x.de')",
              "INSERT INTO FIBADR VALUES (3, 1002, 'Beta', '', 'Weg 2', '22222', 'Neu', 'D', 'b@x.de')",
              "INSERT INTO FIBADR VALUES (3, 1001, 'Alpha', '', 'Weg 3', '33333', 'Ort', 'D', 'c@x.de')",
              "INSERT INTO FIBADR VALUES (4, 1003, 'Fremd', '', 'Weg 4', '44444', 'Ort', 'D', 'd@x.de')")
        ' The CRM already holds customer 1002 with two contacts, so the run has to update an
        ' existing address as well as add a new one.
        Dim crm = NewDb(sql, crmName, "CREATE TABLE Adressenstamm (Kunden_Nr VARCHAR(20), Name1 VARCHAR(100), Name2 VARCHAR(100), Reserve13 VARCHAR(100), Straße1 VARCHAR(100), PLZ1 VARCHAR(10), Ort1 VARCHAR(100), Land1 VARCHAR(3), Haupt_Email VARCHAR(255))",
              "CREATE TABLE Ansprechpartner (Kundennummer VARCHAR(20), ID INT, Name VARCHAR(100), EMail VARCHAR(255), Inaktiv INT)",
              "CREATE TABLE Lizenz (Feld1 VARCHAR(100))",
              "INSERT INTO Adressenstamm (Kunden_Nr, Name1) VALUES ('1002', 'Alt')",
              "INSERT INTO Ansprechpartner VALUES ('1002', 1, 'Zentrale', 'alt@x.de', 0)",
              "INSERT INTO Ansprechpartner VALUES ('1002', 2, 'Frau Alt', 'frau@x.de', 0)")

        ' SyncActive must be 0 before the start; with 1 the start refuses, as the end of this test
        ' shows.
        FileIO.INISWrite("Sync", "SyncActive", "0", FileIO.TextEncodings._Default, True, False)
        Dim f As New frmAdressExIm
        f.cbFTyp.SelectedIndex = If(sql, 0, 1)
        f.cbCTyp.SelectedIndex = If(sql, 0, 1)
        f.txtFDatenbank.Text = fibuName
        f.txtCDatenbank.Text = crmName
        Dim login = If(sql, {SqlServer, SqlUser, SqlPassword}, {"", "", ""})
        f.txtFServer.Text = login(0) : f.txtFUser.Text = login(1) : f.txtFPasswort.Text = login(2)
        f.txtCServer.Text = login(0) : f.txtCUser.Text = login(1) : f.txtCPasswort.Text = login(2)
        ' The returned list holds the dialogs' texts in the order the clicks raised them.
        Dim titles = WithDialogsClosed(Sub()
                                           CallPrivate(f, "btnFTesten_Click", f, EventArgs.Empty)
                                           CallPrivate(f, "btnFSpeichern_Click", f, EventArgs.Empty)
                                           CallPrivate(f, "btnCTesten_Click", f, EventArgs.Empty)
                                           CallPrivate(f, "btnCSpeichern_Click", f, EventArgs.Empty)
                                           ' Saved and started with no company chosen: the start says so.
                                           CallPrivate(f, "btnStart_Click", f, EventArgs.Empty)
                                           ' Only after a company is chosen and saved does the
                                           ' start copy anything.
                                           f.icbFFirma.EditValue = 3
                                           CallPrivate(f, "btnFSpeichern_Click", f, EventArgs.Empty)
                                           CallPrivate(f, "btnStart_Click", f, EventArgs.Empty)
                                       End Sub)
        ' Six entries only: the second, successful start shows no dialog.
        Assert.Equal({"Verbindung erfolgreich", "OK", "Verbindung erfolgreich", "OK", "Keine Firma-ID gefunden", "OK"}, titles)
        ' Both companies, 3 and 4, are offered in the company list.
        Assert.Equal(2, f.icbFFirma.Properties.Items.Count)
        ' The quote in O'Neil is stored as ´, Name1 is copied into Reserve13 as well, customer
        ' 1001 keeps the fields of its first row, and 1002's old name is overwritten.
        Assert.Equal({"1001|O´Neil|Bau|O´Neil|Weg 1|11111|Alt|D|a@x.de", "1002|Beta||Beta|Weg 2|22222|Neu|D|b@x.de"},
                     Rows(crm, "SELECT * FROM Adressenstamm ORDER BY Kunden_Nr"))
        Assert.Equal({"1001|1|Zentrale|c@x.de|0", "1002|1|Zentrale|b@x.de|0", "1002|2|Frau Alt|frau@x.de|0"},
                     Rows(crm, "SELECT * FROM Ansprechpartner ORDER BY Kundennummer, ID"))
        ' All three addresses of company 3 are counted, the repeated 1001 included.
        Assert.Equal("3 / 3 Adressen synchronisiert", f.lblStatus2.Text)
        ' After a finished run the flag reads 0 again.
        Assert.Equal("0", FileIO.INISRead("Sync", "SyncActive", "", FileIO.TextEncodings._Default, True, False))

        FileIO.INISWrite("Sync", "SyncActive", "1", FileIO.TextEncodings._Default, True, False)
        ' With SyncActive at 1, the start only reports that a sync is active and leaves the flag
        ' set.
        Assert.Equal({"Synchronisierung aktiv"}, WithDialogsClosed(Sub() CallPrivate(f, "btnStart_Click", f, EventArgs.Empty)))
        Assert.Equal("1", FileIO.INISRead("Sync", "SyncActive", "", FileIO.TextEncodings._Default, True, False))
        ' Reset so other runs find the flag at 0.
        FileIO.INISWrite("Sync", "SyncActive", "0", FileIO.TextEncodings._Default, True, False)
    End Sub
End Class
