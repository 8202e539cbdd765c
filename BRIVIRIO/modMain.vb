' Holds state shared by the application: the database connection MyConnection, which the settings
' functions need assigned before their first call, plus flags and a debug switch.
' getGrundeinstellung and setGrundeinstellung read and upsert rows of the grundeinstellungen
' table, keyed by the name of an enum member. The Ausgabepfad and Sicherungspfad properties read
' their values through getGrundeinstellung. PasswortSchuetzen and PasswortLesen convert passwords
' to and from their ini form. Failures are passed to WriteErrLog, which appends them to a text log
' below the startup folder.
Imports System.IO
Imports System.Net.Mail
Imports DevExpress.XtraEditors
Imports System.Data.SqlClient
Imports Universal4
Imports Gnostice.Documents
Imports Gnostice.Documents.Framework

Module modMain
    Public Const DATENBANKNAME As String = "FIBSEPA"
    Public CRMVerbindung As Boolean = False
    ''' <summary>
    ''' If this is still Nothing, every settings call throws, logs the error and returns "" or
    ''' False.
    ''' </summary>
    Public MyConnection As clDatabase
    Public CRMConn As System.Data.IDbConnection
    Public EMailAutoID As Boolean = False
    Public DBMailSQL As SqlConnection

    Public DEBUGMODE As Boolean = False

    ''' <summary>
    ''' Each read runs a new query with no caching, and yields "" when no row exists or the query
    ''' fails.
    ''' </summary>
    Public ReadOnly Property Ausgabepfad As String
        Get
            Return getGrundeinstellung(clDatabase.enGrundeinstellungen.Ausgabepfad)
        End Get
    End Property
    Public ReadOnly Property Sicherungspfad As String
        Get
            Return getGrundeinstellung(clDatabase.enGrundeinstellungen.Sicherungspfad)
        End Get
    End Property

    ''' <summary>
    ''' The password as the ini file keeps it: protected for the Windows user (DPAPI), as Base64.
    ''' </summary>
    Public Function PasswortSchuetzen(ByVal Passwort As String) As String
        ' With CurrentUser scope, only the same Windows user can unprotect the value. No extra
        ' entropy is passed, so PasswortLesen must also pass Nothing.
        Return Convert.ToBase64String(Security.Cryptography.ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(Passwort), Nothing, Security.Cryptography.DataProtectionScope.CurrentUser))
    End Function

    ''' <summary>
    ''' The password from its ini text; a text that PasswortSchuetzen did not write (saved before
    ''' passwords were protected) is the password itself.
    ''' </summary>
    Public Function PasswortLesen(ByVal Wert As String) As String
        Try
            ' Both a text that is not valid Base64 and a failed unprotect land in the catch. For
            ' example, "geheim!" is not Base64, so it comes back unchanged.
            Return System.Text.Encoding.UTF8.GetString(Security.Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(Wert), Nothing, Security.Cryptography.DataProtectionScope.CurrentUser))
        Catch ex As Exception
            Return Wert
        End Try
    End Function

    ''' <summary>
    ''' Appends one entry to the log: a timestamp line, the exception details, an optional extra
    ''' message and a separator. Any failure while doing so, including while building the text,
    ''' records only a short line in mainerror.txt instead.
    ''' </summary>
    Public Sub WriteErrLog(ByVal aException As Exception, Optional ByVal aLogText As String = "", Optional ByVal aSubDir As String = "\error", Optional ByVal aFileName As String = "errorlog.txt", Optional aShowError As Boolean = False)
        Try
            ' erstmal schauen, ob das default Verzeichnis existiert
            If Not Directory.Exists(Application.StartupPath) Then
                Directory.CreateDirectory(Application.StartupPath)
            End If

            ' Builds a line of 80 dashes that closes each entry, so entries can be told apart.
            Dim aLine As String = Space(80).Replace(" ", "-") & vbNewLine
            Dim aTime As String
            aTime = Now.Date.ToString & "  " & Now.TimeOfDay.ToString & ": " & vbNewLine
            Dim aErrLogName As String = String.Empty

            Dim aExceptionText As String
            ' If Source, TargetSite or StackTrace is Nothing, as for an exception object that was
            ' never thrown, ToString fails and the entry goes to mainerror.txt instead.
            aExceptionText = "Source: " & aException.Source.ToString _
                                & vbNewLine & "TargetSite: " & aException.TargetSite.ToString _
                                & vbNewLine & "StackTrace: " & aException.StackTrace.ToString _
                                & vbNewLine & "Error: " & aException.Message.ToString & vbNewLine

            ' Write the string to a file.
            If aSubDir.Length > 0 Then
                If Not My.Computer.FileSystem.DirectoryExists(Application.StartupPath & aSubDir) Then
                    My.Computer.FileSystem.CreateDirectory(Application.StartupPath & aSubDir)
                End If
                ' Puts exactly one backslash on each side of the subfolder. With the defaults this
                ' gives StartupPath\error\errorlog.txt, and "logs\" gives
                ' StartupPath\logs\errorlog.txt.
                If aSubDir.StartsWith("\") Then
                    If aSubDir.EndsWith("\") Then
                        aErrLogName = Application.StartupPath & aSubDir & aFileName
                    Else
                        aErrLogName = Application.StartupPath & aSubDir & "\" & aFileName
                    End If
                Else
                    If aSubDir.EndsWith("\") Then
                        aErrLogName = Application.StartupPath & "\" & aSubDir & aFileName


                    Else
                        aErrLogName = Application.StartupPath & "\" & aSubDir & "\" & aFileName

                    End If

                End If
            Else
                ' An empty subfolder puts the log directly in the startup folder.
                aErrLogName = Application.StartupPath & "\" & aFileName

            End If

            ' The entry is written as separate appends (with True) that add to any existing file
            ' rather than replace it.
            My.Computer.FileSystem.WriteAllText(aErrLogName, aTime, True)
            My.Computer.FileSystem.WriteAllText(aErrLogName, aExceptionText, True)
            If aLogText.Length > 0 Then
                My.Computer.FileSystem.WriteAllText(aErrLogName, "Erweiterete Meldung: " & aLogText & vbNewLine, True)
            End If
            My.Computer.FileSystem.WriteAllText(aErrLogName, aLine, True)
        Catch ee As Exception
            ' This line is not guarded, so if it fails too, the exception leaves WriteErrLog.
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\mainerror.txt", Now.ToString & ": " & ee.Message & vbNewLine, True)
        End Try
    End Sub

    Public Function getGrundeinstellung(ByVal Kennung As clDatabase.enGrundeinstellungen) As String
        Try
            Dim strSql As String = String.Empty
            Dim tabGrundeinstellungen As DataTable = New DataTable
            Dim xWert As String = String.Empty

            ' Kennung.ToString gives the enum member's name, so a row is keyed by, for example,
            ' "Ausgabepfad". Only the first matching row is read.
            strSql = "SELECT * FROM grundeinstellungen WHERE Kennung = '" & Kennung.ToString & "'"
            MyConnection.SelektionAusfuehren(strSql, tabGrundeinstellungen, False)

            If Not tabGrundeinstellungen Is Nothing AndAlso tabGrundeinstellungen.Rows.Count > 0 Then
                xWert = Database.NINS(tabGrundeinstellungen.Rows(0).Item("Wert"), "", "")
            End If


            Return xWert

        Catch ex As Exception
            WriteErrLog(ex)
            Return ""
        End Try

    End Function

    Public Function setGrundeinstellung(ByVal Kennung As clDatabase.enGrundeinstellungen, ByVal Wert As String) As Boolean
        Try
            Dim strSql As String = String.Empty
            Dim tabGrundeinstellungen As DataTable = New DataTable
            Dim erfolgreich As Boolean = False

            strSql = "SELECT * FROM grundeinstellungen WHERE Kennung = '" & Kennung.ToString & "'"
            MyConnection.SelektionAusfuehren(strSql, tabGrundeinstellungen, False)

            If Not tabGrundeinstellungen Is Nothing AndAlso tabGrundeinstellungen.Rows.Count > 0 Then
                ' Doubling single quotes keeps the SQL literal intact, so C:\Team's is stored from
                ' 'C:\Team''s'. An existing row is updated, otherwise a new one is inserted.
                strSql = "UPDATE grundeinstellungen SET Wert = '" & Replace(Wert, "'", "''") & "' WHERE Kennung = '" & Kennung.ToString & "'"
                MyConnection.AbfrageAusfuehren(strSql)
                erfolgreich = True
            Else
                strSql = "INSERT INTO grundeinstellungen (Kennung,Wert) VALUES ('" & Kennung.ToString & "','" & Replace(Wert, "'", "''") & "')"
                MyConnection.AbfrageAusfuehren(strSql)
                erfolgreich = True
            End If


            ' True only means both statements ran without an exception; the result of
            ' AbfrageAusfuehren is not checked.
            Return erfolgreich

        Catch ex As Exception
            ' Any exception, including an unset MyConnection, is written to the default error log
            ' and reported as False.
            WriteErrLog(ex)
            Return False
        End Try

    End Function
End Module
