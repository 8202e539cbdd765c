' Opens, creates and migrates the FIBSEPA database, either on SQL Server through SqlClient or as
' an Access .mdb file through OleDb, and runs statements and selects against whichever one is
' open. A constructor checks whether the database exists, creates it and its tables when it does
' not, connects, and then moves the schema forward one version at a time, starting from the value
' stored in systbl. DBType is set only by the DBConnSQL and DBConnACC setters, and it chooses the
' branch in every other method, so a connection must be assigned through those properties before
' tables are created or queries run. Table creation and migration steps go through
' TabelleErstellenOderAendern, which checks whether the table exists and passes the statement to
' AbfrageAusfuehren, where each statement runs in its own transaction on the open connection.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports Universal4.Database
''' <summary>
''' Holds one SqlConnection and one OleDbConnection at the same time, but only the one named by
''' DBType is used for statements; the other stays as the constructor created it or as it was last
''' assigned.
''' </summary>
Public Class clDatabase
#Region "Protected Enumerationen"
    ''' <summary>
    ''' Art der geöffneten Datenbank.
    ''' </summary>
    Public Enum enDBType As Integer
        ''' <summary>
        ''' The values start at 1, so the default 0 of an unset field names neither database type.
        ''' </summary>
        ACCESS = 1
        SQL = 2
    End Enum
    ''' <summary>
    ''' Only the member names reach the database: UpdateDatabase writes Ausgabepfad.ToString and
    ''' Sicherungspfad.ToString as Kennung keys in grundeinstellungen. Renaming a member therefore
    ''' changes the key stored for new databases, while the numbers 0 and 1 are not stored by this
    ''' code.
    ''' </summary>
    Public Enum enGrundeinstellungen As Integer
        Ausgabepfad = 0
        Sicherungspfad = 1
    End Enum
#End Region

#Region "Protected Attributes"
    ''' <summary>
    ''' Art der geöffneten Datenbank.
    ''' </summary>
    Private pDBType As enDBType
    ''' <summary>
    ''' Wird genutzt wenn es sich um eine SQL-Datenbank handelt.
    ''' </summary>
    Private pDBConnSQL As SqlConnection
    ''' <summary>
    ''' Wird genutzt wenn es sich um eine ACCESS-Datenbank handelt.
    ''' </summary>
    Private pDBConnACC As OleDbConnection
    ''' <summary>
    ''' Beschreibung der Verbindung zur Datenbank.
    ''' </summary>
    Private pConnString As String
#End Region

#Region "Kontruktor/Destruktor"
    ''' <summary>
    ''' Setup for the SQL Server case. The calls must run in this order: VerbindeZuDatenbank is the
    ''' first call that assigns DBConnSQL through its setter, which sets DBType to SQL, and
    ''' ErstelleTabellen and UpdateDatabase both choose their statements by DBType. The Boolean
    ''' results of these calls are not consulted, so construction completes whether or not they
    ''' succeeded.
    ''' </summary>
    Public Sub New(ByVal Datenbankserver As String, ByVal Datenbankbenutzer As String, ByVal Datenbankpasswort As String)
        ' These fields are assigned directly, not through the properties, so DBType stays 0 here.
        pDBConnSQL = New SqlConnection()
        pDBConnACC = New OleDbConnection()
        ' ConnString receives a display text that names the server, not a connection string; the
        ' connections get their own strings built later.
        Me.ConnString = "FIBSEPA |  " & "Verbunden mit: " & Datenbankserver
        'Ist die Datenbank vorhanden?
        If DatabaseExists(Datenbankserver, Datenbankbenutzer, Datenbankpasswort) = False Then
            'Datenbank anlegen und mit dieser Verbindung herstellen
            DatenbankErstellen(Datenbankserver, Datenbankbenutzer, Datenbankpasswort)
            'Verbindung mit der Datenbank
            VerbindeZuDatenbank(Datenbankserver, Datenbankbenutzer, Datenbankpasswort)
            'Tabellen Anlegen
            ErstelleTabellen()
            'Datenbank Updaten auf aktuellste Version.
            UpdateDatabase()
        Else
            'Verbindung mit der Datenbank
            VerbindeZuDatenbank(Datenbankserver, Datenbankbenutzer, Datenbankpasswort)
            'Datenbank Updaten auf aktuellste Version.
            UpdateDatabase()
        End If
    End Sub
    ''' <summary>
    ''' Setup for the Access case. Here DatabaseExists already opens and closes the file through
    ''' VerbindeZuDatenbank, so DBType is ACCESS before either branch runs whenever the file exists.
    ''' </summary>
    Public Sub New(ByVal Datenbankpfad As String)
        pDBConnSQL = New SqlConnection()
        pDBConnACC = New OleDbConnection()
        ' Datenbankpfad is joined directly with FIBSEPA.mdb, here and in every Access method, so
        ' it must end with a path separator: D:\Daten\ gives D:\Daten\FIBSEPA.mdb, while D:\Daten
        ' gives D:\DatenFIBSEPA.mdb.
        Me.ConnString = "FIBSEPA |  " & "Verbunden mit: " & Datenbankpfad & "FIBSEPA.mdb"
        'Ist die Datenbank vorhanden?
        If DatabaseExists(Datenbankpfad) = False Then
            'Datenbank anlegen und mit dieser Verbindung herstellen
            DatenbankErstellen(Datenbankpfad)
            'Verbindung mit der Datenbank
            VerbindeZuDatenbank(Datenbankpfad)
            'Tabellen Anlegen
            ErstelleTabellen()
            'Datenbank Updaten auf aktuellste Version.
            UpdateDatabase()
        Else
            'Verbindung mit der Datenbank
            VerbindeZuDatenbank(Datenbankpfad)
            'Datenbank Updaten auf aktuellste Version.
            UpdateDatabase()
        End If
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Art der geöffneten Datenbank.
    ''' </summary>
    Public ReadOnly Property DBType() As enDBType
        Get
            ' Until either connection setter runs, this is 0. That matches neither enum value, so
            ' the Select Case blocks do nothing and AbfrageAusfuehren returns -1.
            Return pDBType
        End Get
    End Property
    ''' <summary>
    ''' Diese Verbindung ist für den Serverbetrieb gedacht.
    ''' </summary>
    Public Property DBConnSQL() As SqlConnection
        Get
            Return Me.pDBConnSQL
        End Get
        Set(ByVal value As SqlConnection)
            Me.pDBConnSQL = value
            ' Every assignment, including the new connection created inside VerbindeZuDatenbank,
            ' marks the object as SQL; whichever of the two setters ran last decides DBType.
            Me.pDBType = enDBType.SQL
        End Set
    End Property
    ''' <summary>
    ''' Diese Verbindung ist für den Einzelplatzbetrieb gedacht.
    ''' </summary>
    Public Property DBConnACC() As OleDbConnection
        Get
            Return Me.pDBConnACC
        End Get
        Set(ByVal value As OleDbConnection)
            Me.pDBConnACC = value
            ' Same rule as the SQL setter: assigning here switches DBType to ACCESS.
            Me.pDBType = enDBType.ACCESS
        End Set
    End Property
    ''' <summary>
    ''' Beschreibung der Verbindung zur Datenbank.
    ''' </summary>
    Public Property ConnString() As String
        Get
            Return Me.pConnString
        End Get
        Set(ByVal value As String)
            Me.pConnString = value
        End Set
    End Property
#End Region

#Region "Methoden"
    ''' <summary>
    ''' Legt die Datenbank auf dem SQL-Server an.
    ''' </summary>
    ''' <param name="Datenbankserver">SQL-Server Bezeichnung</param>
    ''' <param name="Datenbankbenutzer">SQL-Server Login</param>
    ''' <param name="Datenbankpasswort">SQL-Server PW</param>
    ''' <returns>True wenn erfolgreich.</returns>
    Public Function DatenbankErstellen(ByVal Datenbankserver As String, ByVal Datenbankbenutzer As String, ByVal Datenbankpasswort As String) As Boolean
        ' Works only through the DBConnSQL getter, so DBType does not change here. It first points
        ' the connection at the server with no database, creates FIBSEPA if it is missing, and
        ' finally leaves the connection closed with FIBSEPA as its initial catalog. It returns
        ' False when opening or creating fails, but the catalog is set in either case.
        Try
            Dim ergebnis As Boolean = True
            '
            'DB noch nicht vorhanden also eine erstellen
            DBConnSQL.ConnectionString = (New SqlConnectionStringBuilder With {.DataSource = Datenbankserver, .UserID = Datenbankbenutzer, .Password = Datenbankpasswort}).ConnectionString
            ' The first Open only tests the login; the connection is closed again before the
            ' command is built.
            Try
                'Verbindung schließen und Datenbank erstellen
                DBConnSQL.Open()
                If DBConnSQL.State = ConnectionState.Open Then DBConnSQL.Close()
                ' Runs as a plain command rather than through AbfrageAusfuehren. DBType is still 0
                ' at this point, so that method would return -1 without executing, and SQL Server
                ' does not accept CREATE DATABASE inside a user transaction. IF NOT EXISTS turns
                ' the statement into a no-op when the database is already there.
                Dim createCmd As New SqlCommand("IF NOT EXISTS (SELECT [name] FROM sys.databases WHERE [name] = 'FIBSEPA') CREATE DATABASE FIBSEPA", DBConnSQL)
                DBConnSQL.Open()
                createCmd.ExecuteNonQuery()
            Catch ex As Exception
                ergebnis = False
            End Try
            ' Closing first is required because SqlConnection refuses a new ConnectionString while
            ' it is open; this also closes a connection left open when ExecuteNonQuery threw.
            If DBConnSQL.State = ConnectionState.Open Then DBConnSQL.Close()
            ' The connection is left closed; VerbindeZuDatenbank later replaces it with a new
            ' SqlConnection built from the same settings.
            DBConnSQL.ConnectionString = (New SqlConnectionStringBuilder With {.DataSource = Datenbankserver, .InitialCatalog = "FIBSEPA", .UserID = Datenbankbenutzer, .Password = Datenbankpasswort}).ConnectionString
            '
            Return ergebnis
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Creates the .mdb only when it is missing. An existing file is left untouched, and the result
    ''' is True without DBConnACC or DBType changing. For a new file, assigning DBConnACC sets
    ''' DBType to ACCESS, and a test open and close follows, so the connection ends closed.
    ''' </summary>
    Public Function DatenbankErstellen(ByVal Datenbankpfad As String) As Boolean
        Try
            Dim ergebnis As Boolean = True
            '
            'DB noch nicht vorhanden also eine erstellen
            If Not File.Exists(Datenbankpfad & "FIBSEPA.mdb") Then
                Dim objADOX As Object
                ' A catalog COM object is created by name and called late-bound; its create call
                ' writes an empty database file at the path given in the provider string.
                objADOX = CreateObject("ADOX.Catalog")
                objADOX.create("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Datenbankpfad & "FIBSEPA.mdb")
                '
                DBConnACC = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Datenbankpfad & "FIBSEPA.mdb")
                Try
                    DBConnACC.Open()
                    If DBConnACC.State = ConnectionState.Open Then DBConnACC.Close()
                Catch ex As Exception
                    ergebnis = False
                End Try
                ' When Open throws, the state is checked again here and the connection is closed
                ' if it ended up open.
                If DBConnACC.State = ConnectionState.Open Then DBConnACC.Close()
            End If
            '
            Return ergebnis
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Erstelle die für die Verwendung
    ''' benötigten Tabellen inkl. 
    ''' Datenbankbeziehungen.
    ''' </summary>
    ''' <returns>True wenn erfolgreich.</returns>
    Public Function ErstelleTabellen() As Boolean
        ' Builds one CREATE TABLE per table and returns False at the first table whose creation
        ' reports failure, skipping all later tables and the version row. Zahlungsdaten must come
        ' before Transaktion, because Transaktion's foreign key references Zahlungsdaten_Nr.
        ' DBType chooses the column types and the failure test. With DBType 0 no CREATE runs, the
        ' final INSERT returns -1, and the result is False.
        Dim strSql As String = String.Empty
        '
        'Tabellen erstellen sofern sie noch nicht Vorhanden sind.
        'SQL-Anweisung zum erstellen der Tabelle Zahlungsdaten.
        'Ausführen eine neue Tabelle erstellen
        '
        '###################################################################################################################
        '----------
        'Zahlungsdaten
        '----------
        strSql = "CREATE TABLE Zahlungsdaten "
        strSql &= "("
        strSql &= "Zahlungsdaten_Nr VARCHAR(255) NOT NULL,"
        strSql &= "Auftraggeber_Name VARCHAR(70) NOT NULL,"
        strSql &= "Ersteller VARCHAR(255) NOT NULL,"
        strSql &= "Erstelldatum DATETIME NOT NULL,"
        strSql &= "Firma INT NOT NULL,"
        strSql &= "Status VARCHAR(50) NOT NULL DEFAULT 0,"
        strSql &= "Art VARCHAR(2) NOT NULL,"
        'Kopfdaten
        strSql &= "zd_Glaubiger_ID VARCHAR(255) ,"
        strSql &= "zd_Name VARCHAR(70) ,"
        strSql &= "zd_Strasse VARCHAR(70) ,"
        strSql &= "zd_PLZ_Ort VARCHAR(70) ,"
        strSql &= "zd_Land_Kurz VARCHAR(2) ,"
        strSql &= "zd_IBAN VARCHAR(50) ,"
        strSql &= "zd_BIC VARCHAR(50) ,"
        strSql &= "zd_Date VARCHAR(50) ,"
        strSql &= "zd_Programmname VARCHAR(255) ,"
        ' Zahlungsdaten_Nr is the primary key, so each payment batch number can exist once;
        ' Transaktion rows refer to it.
        strSql &= "CONSTRAINT zdZahlungsdaten_Nr_PK PRIMARY KEY (Zahlungsdaten_Nr)"
        strSql &= ");"
        '
        'Ausführen eine neue Tabelle erstellen Zahlungsdaten
        Select Case DBType
            Case enDBType.ACCESS
                ' The Access branch of AbfrageAusfuehren starts at -1 and keeps that value when the
                ' statement throws, so only a negative result counts as failure here. A result of
                ' 0 from an existing table lets creation continue.
                If TabelleErstellenOderAendern(strSql, "Zahlungsdaten") < 0 Then
                    Return False
                End If
            Case enDBType.SQL
                ' On SQL Server, ExecuteNonQuery returns -1 for DDL, and the SQL branch of
                ' AbfrageAusfuehren starts at 0. So 0 here means the statement failed or was not
                ' run because the table already existed.
                If TabelleErstellenOderAendern(strSql, "Zahlungsdaten") = 0 Then
                    Return False
                End If
        End Select

        '----------
        'Zahlungssätze
        '----------
        strSql = "CREATE TABLE Transaktion "
        strSql &= "("
        strSql &= "Transaktions_Nr VARCHAR(255) NOT NULL,"
        strSql &= "Zahlungsdaten_Nr VARCHAR(255) NOT NULL,"
        strSql &= "Art VARCHAR(2) NOT NULL,"
        strSql &= "Betrag DECIMAL(25,2) NOT NULL ,"
        'Empfänger
        strSql &= "tr_Kundennummer VARCHAR(255) ,"
        strSql &= "tr_Name VARCHAR(70) ,"
        strSql &= "tr_Strasse VARCHAR(70) ,"
        strSql &= "tr_PLZ_Ort VARCHAR(70) ,"
        strSql &= "tr_Land_Kurz VARCHAR(2) ,"
        strSql &= "tr_IBAN VARCHAR(50) ,"
        strSql &= "tr_BIC VARCHAR(50) ,"
        strSql &= "Ausfuehrungsdatum DATETIME ,"
        'Lastschrift
        Select Case DBType
            Case enDBType.ACCESS
                ' Access has a Byte type (0 to 255), while SQL Server gets SMALLINT, which holds
                ' more. Values written to LS_Typ and LS_Art must fit 0 to 255 to be storable on
                ' both engines.
                strSql &= "LS_Typ Byte ,"
                strSql &= "LS_Art Byte ,"
            Case enDBType.SQL
                strSql &= "LS_Typ SMALLINT ,"
                strSql &= "LS_Art SMALLINT ,"
        End Select
        strSql &= "LS_Mandats_Nr VARCHAR(50) ,"
        strSql &= "LS_MandatsStartDatum DATETIME ,"
        'Sonstige
        strSql &= "AVIS_Kennung VARCHAR(255) ,"
        strSql &= "tr_Date VARCHAR(50) ,"
        strSql &= "tr_Programmname VARCHAR(255) ,"
        strSql &= "ETE_Nr VARCHAR(255) ,"
        strSql &= "CONSTRAINT trTransaktions_Nr_PK PRIMARY KEY (Transaktions_Nr),"
        ' With this constraint, a Transaktion insert fails unless its Zahlungsdaten_Nr already
        ' exists in Zahlungsdaten, so the parent row has to be written first.
        strSql &= "CONSTRAINT trZahlungsdaten_Nr_FK FOREIGN KEY (Zahlungsdaten_Nr) REFERENCES Zahlungsdaten (Zahlungsdaten_Nr)"
        strSql &= ");"
        '
        'Ausführen eine neue Tabelle erstellen Zahlungssaetze
        Select Case DBType
            Case enDBType.ACCESS
                If TabelleErstellenOderAendern(strSql, "Transaktion") < 0 Then
                    Return False
                End If
            Case enDBType.SQL
                If TabelleErstellenOderAendern(strSql, "Transaktion") = 0 Then
                    Return False
                End If
        End Select
        '----------
        'Verwendungszwecke
        '----------
        strSql = "CREATE TABLE Verwendungszweck "
        strSql &= "("
        Select Case DBType
            Case enDBType.ACCESS
                ' The identity key width differs per engine, INT on Access and BIGINT on SQL
                ' Server, so code reading ID must allow a 64-bit value on SQL Server.
                strSql &= "ID INT IDENTITY(1,1) NOT NULL,"
            Case enDBType.SQL
                strSql &= "ID BIGINT IDENTITY(1,1) NOT NULL,"
        End Select
        strSql &= "Transaktions_Nr VARCHAR(255) NOT NULL,"
        strSql &= "Art VARCHAR(2) NOT NULL,"
        strSql &= "Rechnungsnummer VARCHAR(255) ,"
        strSql &= "Rechnungsdatum DATETIME ,"
        strSql &= "Netto_Betrag DECIMAL(25,2) ,"
        strSql &= "Brutto_Betrag DECIMAL(25,2) ,"
        strSql &= "Skonto_Betrag DECIMAL(25,2) ,"
        strSql &= "AVIS_Kennung VARCHAR(255) ,"
        strSql &= "vz_Date VARCHAR(50) ,"
        strSql &= "vz_Programmname VARCHAR(255) ,"
        strSql &= "CONSTRAINT vzID_PK PRIMARY KEY (ID)"
        strSql &= ");"
        '
        'Ausführen eine neue Tabelle erstellen Verwendungszwecke
        Select Case DBType
            Case enDBType.ACCESS
                If TabelleErstellenOderAendern(strSql, "Verwendungszweck") < 0 Then
                    Return False
                End If
            Case enDBType.SQL
                If TabelleErstellenOderAendern(strSql, "Verwendungszweck") = 0 Then
                    Return False
                End If
        End Select
        '###################################################################################################################
        '----------
        'DBVersion
        '----------
        strSql = "CREATE TABLE systbl "
        strSql &= "("
        Select Case DBType
            Case enDBType.ACCESS
                strSql &= "ID INT IDENTITY(1,1) NOT NULL,"
            Case enDBType.SQL
                strSql &= "ID BIGINT IDENTITY(1,1) NOT NULL,"
        End Select
        strSql &= "DBVERSION VARCHAR(20) NOT NULL,"
        strSql &= "CONSTRAINT stID_PK PRIMARY KEY (ID)"
        strSql &= ");"
        '
        'Ausführen eine neue Tabelle erstellen DBVERSION
        Select Case DBType
            Case enDBType.ACCESS
                If TabelleErstellenOderAendern(strSql, "systbl") < 0 Then
                    Return False
                End If
            Case enDBType.SQL
                If TabelleErstellenOderAendern(strSql, "systbl") = 0 Then
                    Return False
                End If
        End Select

        '----------
        'Layoutdaten zum Verwendungszweck
        '----------
        strSql = "CREATE TABLE LayoutVZ "
        strSql &= "("
        ' LayoutVZ has no key; its five Bit columns are flags, and this code inserts no row into
        ' it.
        strSql &= "RechnungsnummerInVZ Bit ,"
        strSql &= "KundennummerInVZ Bit ,"
        strSql &= "Brutto_BetragInVZ Bit ,"
        strSql &= "Skonto_BetragInVZ Bit ,"
        strSql &= "Netto_BetragInVZ Bit "
        strSql &= ");"
        '
        'Ausführen eine neue Tabelle erstellen LayoutVZ
        Select Case DBType
            Case enDBType.ACCESS
                If TabelleErstellenOderAendern(strSql, "LayoutVZ") < 0 Then
                    Return False
                End If
            Case enDBType.SQL
                If TabelleErstellenOderAendern(strSql, "LayoutVZ") = 0 Then
                    Return False
                End If
        End Select
        '###################################################################################################################
        '----------
        'Avisdaten
        '----------
        strSql = "CREATE TABLE Avisdaten "
        strSql &= "("
        strSql &= "Firmennummer INT NOT NULL,"
        strSql &= "Anrede VARCHAR(100) ,"
        strSql &= "Nachname VARCHAR(100) ,"
        strSql &= "Telefonnummer VARCHAR(100) ,"
        strSql &= "Faxnummer VARCHAR(100) ,"
        strSql &= "EMail VARCHAR(100) ,"
        ' Firmennummer is the primary key, allowing at most one contact row per company number.
        strSql &= "CONSTRAINT avAvisdaten_Nr_PK PRIMARY KEY (Firmennummer)"
        strSql &= ");"
        '
        'Ausführen eine neue Tabelle erstellen Avisdaten
        Select Case DBType
            Case enDBType.ACCESS
                If TabelleErstellenOderAendern(strSql, "Avisdaten") < 0 Then
                    Return False
                End If
            Case enDBType.SQL
                If TabelleErstellenOderAendern(strSql, "Avisdaten") = 0 Then
                    Return False
                End If
        End Select
        '###################################################################################################################
        '----------
        'Initiale Angaben
        '----------
        'Speichern der DB-Version in Systabelle
        strSql = "INSERT INTO systbl (DBVERSION) VALUES ('1.0.0.00')"
        ' For the INSERT, a successful run reports one row written; a failure reports 0 (SQL) or
        ' -1 (Access).
        If AbfrageAusfuehren(strSql) <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Versucht eine Verbindung zur
    ''' SQL-Datenbank aufzubauen.
    ''' </summary>
    ''' <param name="Datenbankserver">SQL-Server Bezeichnung</param>
    ''' <param name="Datenbankbenutzer">SQL-Server Login</param>
    ''' <param name="Datenbankpasswort">SQL-Server PW</param>
    ''' <returns>true wenn erfolgreich</returns>
    Public Function VerbindeZuDatenbank(ByVal Datenbankserver As String, ByVal Datenbankbenutzer As String, ByVal Datenbankpasswort As String) As Boolean
        ' Replaces DBConnSQL with a new connection through the setter, which sets DBType to SQL
        ' even if the open then fails. On success the connection is left open, and it must stay
        ' open: AbfrageAusfuehren starts its transaction on it and does not open it itself.
        ' Failures are passed to WriteErrLog and return False.
        Try
            Dim erfolgreich As Boolean = False
            '####################################################################################################
            ' SQL: verbinde mit dem SQL-Server
            DBConnSQL = New SqlConnection()
            ' Uses the same server, login and FIBSEPA catalog that DatenbankErstellen leaves on
            ' the old connection.
            DBConnSQL.ConnectionString = (New SqlConnectionStringBuilder With {.DataSource = Datenbankserver, .InitialCatalog = "FIBSEPA", .UserID = Datenbankbenutzer, .Password = Datenbankpasswort}).ConnectionString
            Try
                DBConnSQL.Open()
                If DBConnSQL.State = ConnectionState.Open Then
                    erfolgreich = True
                End If
            Catch ex As Exception
                WriteErrLog(ex, "", "\error", "errorlog.txt", False)
                erfolgreich = False
            End Try
            '####################################################################################################
            Return erfolgreich
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Does nothing and returns False when the file is missing, leaving DBConnACC and DBType as
    ''' they were. Otherwise the setter sets DBType to ACCESS before the open is tried, and a
    ''' successful open leaves the connection open for later statements. An open failure returns
    ''' False without a log entry, unlike the SQL overload.
    ''' </summary>
    Public Function VerbindeZuDatenbank(ByVal Datenbankpfad As String) As Boolean
        Try
            Dim erfolgreich As Boolean = False
            '####################################################################################################
            'ACC: verbinde mit der MDB-Datei
            If File.Exists(Datenbankpfad & "FIBSEPA.mdb") Then
                DBConnACC = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Datenbankpfad & "FIBSEPA.mdb")
                Try
                    DBConnACC.Open()
                    If DBConnACC.State = ConnectionState.Open Then
                        erfolgreich = True
                    End If
                Catch ex As Exception
                    erfolgreich = False
                End Try
            End If
            '####################################################################################################
            Return erfolgreich
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Prüft ob die eine bestimmte Tabelle in der Datenbank vorhanden ist, und
    ''' abhängig von der Art der Abfrage diese dann erstellt oder auch ändert.
    ''' </summary>
    ''' <param name="aQuery">Abfrage die Ausgeführte wird.</param>
    ''' <param name="aTableName">Tabellenname der Geprüft werden soll.</param>
    ''' <returns>0 bei Fehler, > 0 erstellt, < 0 aktualisiert.</returns>
    Public Function TabelleErstellenOderAendern(ByVal aQuery As String, _
                                                ByVal aTableName As String) As Long
        ' Returns 0 when the table already exists and nothing runs. Otherwise it returns the
        ' result of AbfrageAusfuehren, whose failure value differs per database type.
        Try
            Dim rueckgabewert As Long = 0
            Dim strSql As String = String.Empty
            Dim tabletmp As New DataTable
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Prüfen ob Tabelle vorhanden ist
            Select Case DBType
                Case enDBType.ACCESS
                    ' On Access, the count query itself is the test: it throws when the table is
                    ' missing, and with ExistCheck that failure comes back as False instead of
                    ' being logged. An existing table gives True, so a CREATE is skipped and 0 is
                    ' returned, while a statement starting with ALTER TABLE runs either way. The
                    ' prefix test uses ToUpper and StartsWith, so a space before ALTER causes the
                    ' statement to be skipped when the table exists.
                    strSql = "SELECT count(*) AS vorhanden FROM " & aTableName
                    'Ist Tabelle nicht vorhanden also erstellen.
                    'Für bestehende Tabellen ALTER TABLE ausführen.
                    If SelektionAusfuehren(strSql, tabletmp, True) = False Or aQuery.ToUpper.StartsWith("ALTER TABLE") Then
                        rueckgabewert = AbfrageAusfuehren(aQuery)
                    End If
                Case enDBType.SQL
                    ' On SQL Server, the test counts matching rows in sys.tables by name, where 0
                    ' means missing. Example: for Transaktion on a fresh database the count is 0
                    ' and the CREATE runs; on an existing table the count is 1 and 0 is returned
                    ' unless the query begins with ALTER TABLE.
                    strSql = "SELECT count([name]) AS vorhanden FROM SYS.TABLES WHERE [name] = '" & aTableName & "'"
                    SelektionAusfuehren(strSql, tabletmp)
                    'Bei Fehlern immer erstellen und andernfalls nur erstellen
                    'wenn nicht auch schon vorhanden.
                    'Für bestehende Tabellen ALTER TABLE ausführen.
                    If tabletmp IsNot Nothing Then
                        ' If the count query failed, it was logged and tabletmp has no rows, so
                        ' nothing runs and 0 is returned.
                        If tabletmp.Rows.Count > 0 Then
                            ' Or evaluates both sides; either a count of 0 or an ALTER TABLE
                            ' statement leads to execution.
                            If tabletmp.Rows(0)("vorhanden") = 0 Or aQuery.ToUpper.StartsWith("ALTER TABLE") Then
                                rueckgabewert = AbfrageAusfuehren(aQuery)
                            End If
                        End If
                    Else
                        rueckgabewert = AbfrageAusfuehren(aQuery)
                    End If
            End Select
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            Return rueckgabewert
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Runs one non-query statement in its own transaction on the already open connection for
    ''' DBType and returns the affected row count, for example 1 for a one-row INSERT.
    ''' BeginTransaction is called before the Try, so on a closed connection its exception leaves
    ''' this method for the caller. A failed statement is logged with its text and rolled back, and
    ''' the starting value is returned. With DBType 0 nothing runs and -1 is returned.
    ''' </summary>
    Public Function AbfrageAusfuehren(ByVal aQuery As String) As Long
        Select Case DBType
            Case enDBType.ACCESS
                Dim newCmd As New OleDbCommand
                Dim ausgabe As Long = -1
                Dim varTransaction As OleDbTransaction = DBConnACC.BeginTransaction()
                Try
                    ' An empty query runs nothing: the transaction is disposed without a commit,
                    ' and the starting value is returned.
                    If aQuery.Length > 0 Then
                        newCmd.Connection = DBConnACC
                        newCmd.Transaction = varTransaction
                        newCmd.CommandText = aQuery
                        ausgabe = newCmd.ExecuteNonQuery()
                        varTransaction.Commit()
                    End If
                    Return ausgabe
                Catch ex As Exception
                    WriteErrLog(ex, aQuery, "\error", "executeerrorlog.txt", False)
                    varTransaction.Rollback()
                    Return ausgabe
                Finally
                    ' This disposal runs on every path, including the returns inside the Try and
                    ' Catch.
                    newCmd.Dispose()
                    varTransaction.Dispose()
                End Try
            Case enDBType.SQL
                Dim newCmd As New SqlCommand
                Dim ausgabe As Long = 0
                Dim varTransaction As SqlTransaction = DBConnSQL.BeginTransaction()
                Try
                    If aQuery.Length > 0 Then
                        newCmd.Connection = DBConnSQL
                        newCmd.Transaction = varTransaction
                        newCmd.CommandText = aQuery
                        ausgabe = newCmd.ExecuteNonQuery()
                        varTransaction.Commit()
                    End If
                    Return ausgabe
                Catch ex As Exception
                    WriteErrLog(ex, aQuery, "\error", "executeerrorlog.txt", False)
                    varTransaction.Rollback()
                    Return ausgabe
                Finally
                    newCmd.Dispose()
                    varTransaction.Dispose()
                End Try
        End Select
        ' Reached only when DBType matches neither engine, because every path in both branches
        ' returns.
        Return -1
    End Function
    ''' <summary>
    ''' Fills the caller's DataTable with the rows of a select on the connection for DBType. Fill
    ''' adds rows to whatever the table already holds, which is why UpdateDatabase creates a new
    ''' table before each read. Failures other than an Access existence check are logged with the
    ''' query text and return False. An empty query or a DBType of 0 fills nothing and still returns
    ''' True.
    ''' </summary>
    Public Function SelektionAusfuehren(ByVal aQuery As String, ByRef aDataTable As DataTable, Optional ByVal ExistCheck As Boolean = False) As Boolean
        Try
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            Dim rueckgabewert As Boolean = True
            If aQuery.Length > 0 Then
                Select Case DBType
                    Case enDBType.ACCESS
                        ' Fill opens a closed connection for the duration of the call and closes
                        ' it again, so selects work in both branches even when the connection is
                        ' closed, unlike AbfrageAusfuehren.
                        Dim adapter As New OleDbDataAdapter
                        Dim newOleDBCmd As New OleDbCommand
                        newOleDBCmd.Connection = DBConnACC
                        newOleDBCmd.CommandText = aQuery
                        adapter.SelectCommand = newOleDBCmd
                        ' Only this branch honours ExistCheck; in the SQL branch, every exception
                        ' reaches the logging handler.
                        If ExistCheck Then
                            Try
                                adapter.Fill(aDataTable)
                                rueckgabewert = True
                            Catch ex As Exception
                                rueckgabewert = False
                            End Try
                        Else
                            adapter.Fill(aDataTable)
                        End If
                        newOleDBCmd.Dispose()
                        adapter.Dispose()
                    Case enDBType.SQL
                        Dim adapter As New SqlDataAdapter
                        Dim newSQLCmd As New SqlCommand
                        newSQLCmd.Connection = DBConnSQL
                        newSQLCmd.CommandText = aQuery
                        adapter.SelectCommand = newSQLCmd
                        adapter.Fill(aDataTable)
                        newSQLCmd.Dispose()
                        adapter.Dispose()
                End Select
            End If
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            Return rueckgabewert
        Catch ex As Exception
            WriteErrLog(ex, aQuery, "\error", "selecterrorlog.txt", False)
            Return False
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Prüft ob die Datenbank auf dem SQL-Server
    ''' bereits vorhanden ist.
    ''' </summary>
    ''' <param name="Datenbankserver">SQL-Server Bezeichnung</param>
    ''' <param name="Datenbankbenutzer">SQL-Server Login</param>
    ''' <param name="Datenbankpasswort">SQL-Server PW</param>
    ''' <returns>true wenn Datenbank vorhanden</returns>
    Private Function DatabaseExists(ByVal Datenbankserver As String, ByVal Datenbankbenutzer As String, ByVal Datenbankpasswort As String) As Boolean
        ' Uses its own connection with no initial catalog, so the check works before FIBSEPA
        ' exists and leaves DBConnSQL and DBType untouched. Any exception, such as a failed login,
        ' is swallowed and yields False, which sends the constructor down the creation path.
        Dim tempconn As New SqlConnection()
        Dim result As Boolean = False
        '####################################################################################################
        'SQL: Prüfen ob DB "FIBSEPA" auf Server vorhanden ist.
        tempconn.ConnectionString = (New SqlConnectionStringBuilder With {.DataSource = Datenbankserver, .UserID = Datenbankbenutzer, .Password = Datenbankpasswort}).ConnectionString
        Dim dt As DataTable
        Try
            tempconn.Open()
            Dim newSelectAdapter As New SqlDataAdapter
            Dim newSelectCmd As New SqlCommand
            dt = New DataTable
            newSelectCmd.Connection = tempconn
            newSelectCmd.CommandText = "SELECT COUNT(*) as vorhanden FROM SYS.DATABASES WHERE [name] = 'FIBSEPA'"
            newSelectAdapter.SelectCommand = newSelectCmd
            newSelectAdapter.Fill(dt)
            'Prüfen ob die Datenbank vorhanden ist.
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    ' COUNT(*) is 0 or 1 here, because database names are unique on a server.
                    If dt.Rows(0)("vorhanden") > 0 Then
                        result = True
                    End If
                End If
            End If
        Catch ex As Exception
        Finally
            If tempconn.State = ConnectionState.Open Then
                tempconn.Close()
            End If
        End Try
        '####################################################################################################
        Return result
    End Function
    ''' <summary>
    ''' The file counts as present only if it also opens. The test connection goes through
    ''' VerbindeZuDatenbank, so DBType becomes ACCESS here, and CloseDB closes the connection again,
    ''' after which the constructor reconnects. A file that exists but fails to open returns False;
    ''' the constructor's creation path then skips file creation because the file is already there.
    ''' </summary>
    Private Function DatabaseExists(ByVal Datenbankpfad As String) As Boolean
        Dim result As Boolean = False
        '####################################################################################################
        'ACC: Prüfen ob die Datendatei auf der Platte vorhanden ist.
        Try
            If File.Exists(Datenbankpfad & "FIBSEPA.mdb") Then
                If VerbindeZuDatenbank(Datenbankpfad) Then
                    result = True
                    CloseDB()
                End If
            End If
        Catch ex As Exception
        End Try
        '####################################################################################################
        Return result
    End Function
    ''' <summary>
    ''' Aktualisiert die Datenbankversion in der 
    ''' Systabelle um auf einem aktuellen Stand zu bleiben.
    ''' </summary>
    Private Function UpdateDatabase() As Boolean
        Try
            Dim strSql As String = String.Empty
            Dim dbVersion As DataTable = New DataTable
            Dim exit_do As Boolean = False
            Dim lastVersion As String = Nothing
            'SQL: alle tabellen prüfen, oder DBVERSION gelesen?
            'Ja dann Abfragen und Abbrechen
            Do Until exit_do
                strSql = "SELECT DBVERSION FROM systbl"
                ' A new table on each pass is required: Fill appends, so a reused table would keep
                ' the old version in Rows(0), and the comparison with lastVersion would end the
                ' loop after one step.
                dbVersion = New DataTable
                SelektionAusfuehren(strSql, dbVersion)
                ' A step whose version UPDATE failed leaves the version as it was: the loop ends
                ' instead of running that step again.
                If dbVersion IsNot Nothing AndAlso dbVersion.Rows.Count > 0 AndAlso NINS(dbVersion.Rows(0)("DBVERSION"), "", "") <> lastVersion Then
                    lastVersion = NINS(dbVersion.Rows(0)("DBVERSION"), "", "")
                    'Aktualisieren nach Version
                    Select Case NINS(dbVersion.Rows(0)("DBVERSION"), "", "")
                        '======================================================
                        Case "1.0.0.00"
                            '====================================================================================================================================================================
                            '----------
                            'GrundeinstellungenL
                            '----------
                            strSql = "CREATE TABLE grundeinstellungen "
                            strSql &= "("
                            Select Case DBType
                                Case enDBType.ACCESS
                                    strSql &= "ID INT IDENTITY(1,1) NOT NULL,"
                                Case enDBType.SQL
                                    strSql &= "ID BIGINT IDENTITY(1,1) NOT NULL,"
                            End Select
                            strSql &= "Kennung VARCHAR(20) NOT NULL,"
                            strSql &= "Wert VARCHAR(255) NOT NULL,"
                            strSql &= "CONSTRAINT geID_PK PRIMARY KEY (ID)"
                            strSql &= ");"
                            '
                            'Ausführen eine neue Tabelle erstellen grundeinstellungen
                            Select Case DBType
                                Case enDBType.ACCESS
                                    If TabelleErstellenOderAendern(strSql, "grundeinstellungen") < 0 Then
                                        Return False
                                    End If
                                Case enDBType.SQL
                                    If TabelleErstellenOderAendern(strSql, "grundeinstellungen") = 0 Then
                                        Return False
                                    End If
                            End Select
                            'Um einen Schritt nach oben führen, die DB-Version speichern
                            strSql = "UPDATE systbl SET DBVERSION = '1.0.0.15'"
                            ' The UPDATE has no WHERE, so every row of systbl receives the new
                            ' version; only Rows(0) is read back.
                            AbfrageAusfuehren(strSql)
                            '=================================================================================================
                        Case "1.0.0.15"
                            '====================================================================================================================================================================
                            strSql = "INSERT INTO grundeinstellungen (Kennung,Wert) VALUES('" & enGrundeinstellungen.Ausgabepfad.ToString & "','" & Application.StartupPath.Replace("'", "''") & "\SEPA-Dateien\')"
                            AbfrageAusfuehren(strSql)
                            '
                            'Um einen Schritt nach oben führen, die DB-Version speichern
                            strSql = "UPDATE systbl SET DBVERSION = '1.0.0.20'"
                            AbfrageAusfuehren(strSql)
                            '====================================================================================================================================================================
                        Case "1.0.0.20"
                            '----------
                            'Erweiterung der Transaktion um eine Persönliche ID-Nr
                            '----------
                            Select Case DBType
                                ' Access requires ADD COLUMN, while SQL Server takes only ADD. The
                                ' ALTER TABLE prefix makes TabelleErstellenOderAendern run the
                                ' statement even though Transaktion exists, and its result is not
                                ' checked, so the version advances even if the column was not
                                ' added.
                                Case enDBType.ACCESS
                                    strSql = "ALTER TABLE [Transaktion] ADD COLUMN [PID_Nr] VARCHAR(255) "
                                Case enDBType.SQL
                                    strSql = "ALTER TABLE [Transaktion] ADD [PID_Nr] VARCHAR(255) "
                            End Select
                            TabelleErstellenOderAendern(strSql, "Transaktion")
                            'Um einen Schritt nach oben führen, die DB-Version speichern
                            strSql = "UPDATE systbl SET DBVERSION = '1.0.0.25'"
                            AbfrageAusfuehren(strSql)
                            '=================================================================================================
                        Case "1.0.0.25"
                            '====================================================================================================================================================================
                            '----------
                            'Protokolltabelle für Umstellungen Lastschrift
                            '----------
                            strSql = "CREATE TABLE Protokoll_Umstellung "
                            strSql &= "("
                            ' FIRMA and ID follow the integer width of each engine, INT on Access
                            ' and BIGINT on SQL Server; as in the first step, a failed creation
                            ' returns before the version changes.
                            Select Case DBType
                                Case enDBType.ACCESS
                                    strSql &= "ID INT IDENTITY(1,1) NOT NULL,"
                                    strSql &= "FIRMA INT,"
                                Case enDBType.SQL
                                    strSql &= "ID BIGINT IDENTITY(1,1) NOT NULL,"
                                    strSql &= "FIRMA BIGINT,"
                            End Select
                            strSql &= "Programm VARCHAR(20),"
                            strSql &= "puDatum Datetime,"
                            strSql &= "KDNR VARCHAR(40),"
                            strSql &= "KD_Name VARCHAR(100),"
                            strSql &= "BLZ VARCHAR(40),"
                            strSql &= "BIC VARCHAR(40),"
                            strSql &= "Kto VARCHAR(40),"
                            strSql &= "IBAN VARCHAR(40),"
                            strSql &= "Fehlertext Text,"
                            strSql &= "CONSTRAINT puID_PK PRIMARY KEY (ID)"
                            strSql &= ");"
                            Select Case DBType
                                Case enDBType.ACCESS
                                    If TabelleErstellenOderAendern(strSql, "Protokoll_Umstellung") < 0 Then
                                        Return False
                                    End If
                                Case enDBType.SQL
                                    If TabelleErstellenOderAendern(strSql, "Protokoll_Umstellung") = 0 Then
                                        Return False
                                    End If
                            End Select
                            'Um einen Schritt nach oben führen, die DB-Version speichern
                            strSql = "UPDATE systbl SET DBVERSION = '1.0.0.30'"
                            AbfrageAusfuehren(strSql)
                            '=================================================================================================
                        Case "1.0.0.30"
                            ' The new column again follows the per-engine width, INT on Access and
                            ' BIGINT on SQL Server, and as an ALTER TABLE it runs on the existing
                            ' table.
                            Select Case DBType
                                Case enDBType.ACCESS
                                    strSql = "ALTER TABLE [Protokoll_Umstellung] ADD COLUMN [DurchlaufNr] INT "
                                Case enDBType.SQL
                                    strSql = "ALTER TABLE [Protokoll_Umstellung] ADD [DurchlaufNr] BIGINT "
                            End Select
                            TabelleErstellenOderAendern(strSql, "Protokoll_Umstellung")
                            'Um einen Schritt nach oben führen, die DB-Version speichern
                            strSql = "UPDATE systbl SET DBVERSION = '1.0.0.35'"
                            AbfrageAusfuehren(strSql)
                            '=================================================================================================
                        Case "1.0.0.35"
                            'Eintragen des Sicherungspfads in die Grundeinstellungen
                            strSql = "INSERT INTO grundeinstellungen (Kennung,Wert) VALUES('" & enGrundeinstellungen.Sicherungspfad.ToString & "','')"
                            ' Sicherungspfad is stored with an empty Wert, whereas the Ausgabepfad
                            ' step writes a default folder under the startup path.
                            AbfrageAusfuehren(strSql)
                            'Um einen Schritt nach oben führen, die DB-Version speichern
                            strSql = "UPDATE systbl SET DBVERSION = '1.0.0.40'"
                            AbfrageAusfuehren(strSql)
                            '=================================================================================================
                        Case Else
                            exit_do = True
                    End Select
                Else
                    'Irgendwas ist schief gelaufen!
                    exit_do = True
                End If
            Loop
            ' True means the loop finished, not that every step succeeded: the INSERT, ALTER and
            ' version UPDATE results are not checked.
            Return True
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Schließen der Datenbankverbindung.
    ''' </summary>
    Public Sub CloseDB()
        ' Closes only the connection that DBType names; the other one is left as it is, and with
        ' DBType 0 nothing is closed. Afterwards AbfrageAusfuehren needs a new connection through
        ' VerbindeZuDatenbank, because it never opens the connection itself.
        Try
            Select Case DBType
                Case enDBType.ACCESS
                    If DBConnACC.State = ConnectionState.Open Then
                        DBConnACC.Close()
                    End If
                Case enDBType.SQL
                    If DBConnSQL.State = ConnectionState.Open Then
                        DBConnSQL.Close()
                    End If
            End Select
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try
    End Sub
#End Region

End Class
