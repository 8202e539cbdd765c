' Provides module-wide helpers for building SEPA data: cleaning text, checking field values
' against regular expressions, generating time-stamped identifiers and logging errors. The text
' functions ersetzeZeichen, OnlyAlphaNum and replaceWithRegEx return a cleaned copy of their
' input. isValueOK only checks a value and reports the failing pattern through its ByRef error
' argument. Every function catches its own exceptions, passes them to WriteErrLog and returns
' whatever result it had built so far, so callers normally see no exception but may get a partial
' value. WriteErrLog writes below the shared ErrPath, which has to name a writable folder before
' anything is logged.
Imports System.Text.RegularExpressions


Public Module sharedFunctions
    Public Const SEPA_Version As Double = 2.5


    ''' <summary>
    ''' Root folder for WriteErrLog and its mainerror.txt fallback; being module state, one
    ''' assignment applies to all later logging from every caller.
    ''' </summary>
    Public ErrPath As String = ""

    ''' <summary>
    ''' Selects the three-letter prefix used by getNewID; AVIS is only another name for AVI, so it
    ''' yields the same "AVI" prefix and needs no Case of its own.
    ''' </summary>
    Public Enum enIdKind
        MID
        PID
        ETE
        AVI
        AVIS = AVI
    End Enum
    Public Enum enKind
        ''' <summary>
        ''' Numbering starts at 1 and each following member counts up by one, so Cdtr is 6.
        ''' </summary>
        DbtrAgt = 1
        DbtrAcct
        CdtrAcct
        CdtrAgt
        Dbtr
        Cdtr
    End Enum
    Friend Enum enKonversionsTabelle
        ''' <summary>
        ''' Maps each letter to 10 plus its position in the alphabet, so A is 10 and Z is 35.
        ''' </summary>
        A = 10
        B = 11
        C = 12
        D = 13
        E = 14
        F = 15
        G = 16
        H = 17
        I = 18
        J = 19
        K = 20
        L = 21
        M = 22
        N = 23
        O = 24
        P = 25
        Q = 26
        R = 27
        S = 28
        T = 29
        U = 30
        V = 31
        W = 32
        X = 33
        Y = 34
        Z = 35
    End Enum
    Public Enum enTypeRegEx
        ''' <summary>
        ''' Pattern selector shared by isValueOK and replaceWithRegEx. isValueOK has a pattern for
        ''' every member, but replaceWithRegEx only has one for the four Max...Text members and
        ''' Max15NumericText.
        ''' </summary>
        AnyBICIdentifier = 1
        BICIdentifier
        CountryCode
        ActiveOrHistoricCurrencyCode
        ActiveOrHistoricCurrencyCodeSEPA
        DeciamlTime
        IBAN2007Identifier
        Max1025Text
        Max140Text
        Max15NumericText
        Max35Text
        Max70Text
        RestrictedIdentificationSEPA1
        RestrictedIdentificationSEPA2
        RestrictedPersonIdentifierSEPA
        ChargeBearerTypeSEPACode
        DocumentType3CodeSEPA
        SequenceType1Code
        ActiveOrHistoricCurrencyAndAmountSEPA
        ISODate
        ISODateTime
    End Enum

    ''' <summary>
    ''' Returns Texts with AlphaNummeric Values A-Z, a-z, 0-9
    ''' </summary>
    Friend Function OnlyAlphaNum(ByVal xString As String) As String
        ' Walks the string with 1-based Mid and keeps a character only when its Asc code is an
        ' uppercase letter (65–90), a lowercase letter (97–122) or a digit (48–57). Spaces,
        ' punctuation and umlauts are dropped, e.g. "Ab-1 ä" becomes "Ab1", and Nothing gives an
        ' empty string.
        Dim outString As String = String.Empty
        Try
            If Not IsNothing(xString) Then
                For i As Integer = 1 To xString.Length
                    Select Case True
                        Case Asc(Mid(xString, i, 1)) >= 65 And Asc(Mid(xString, i, 1)) <= 90
                            outString += Mid(xString, i, 1)
                        Case Asc(Mid(xString, i, 1)) >= 97 And Asc(Mid(xString, i, 1)) <= 122
                            outString += Mid(xString, i, 1)
                        Case Asc(Mid(xString, i, 1)) >= 48 And Asc(Mid(xString, i, 1)) <= 57
                            outString += Mid(xString, i, 1)
                    End Select
                Next i
            End If
            Return outString
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex)
            Return outString
        End Try
    End Function
    Public Function replaceWithRegEx(ByVal xValue As String, ByVal xType As enTypeRegEx) As String
        ' Starts as the input, so a type without a pattern returns the value unchanged. For
        ' Nothing with a handled type, ToCharArray fails after the reset below, so the result is
        ' an empty string.
        Dim outString As String = xValue
        Try
            ' The empty pattern means "no rule"; the length of its text is tested below to decide
            ' whether to filter at all.
            Dim xRegEx As Regex = New Regex("")

            Select Case xType
                Case enTypeRegEx.Max1025Text
                    xRegEx = New Regex("^([A-Za-z0-9]|[\+\?/\-:\(\)\.,' ]){0,1025}$")
                Case enTypeRegEx.Max140Text
                    xRegEx = New Regex("^([A-Za-z0-9]|[\+\?/\-:\(\)\.,' ]){0,140}$")
                Case enTypeRegEx.Max15NumericText
                    xRegEx = New Regex("^[0-9]{1,15}$")
                Case enTypeRegEx.Max35Text
                    xRegEx = New Regex("^([A-Za-z0-9]|[\+\?/\-:\(\)\.,' ]){0,35}$")
                Case enTypeRegEx.Max70Text
                    xRegEx = New Regex("^([A-Za-z0-9]|[\+\?/\-:\(\)\.,' ]){0,70}$")
            End Select
            If xRegEx.ToString.Length > 0 Then
                outString = String.Empty
                Dim ArrChars = xValue.ToCharArray
                ' Each character is tested on its own against the anchored pattern, so it survives
                ' exactly when it belongs to the allowed set. For example, with Max35Text "Straße
                ' 5!" becomes "Strae 5", and with Max15NumericText "12a3" becomes "123".
                For i As Integer = 0 To ArrChars.Length - 1
                    Dim AChar As Char = ArrChars(i)

                    If xRegEx.IsMatch(AChar) Then
                        outString += AChar
                    End If

                Next
            End If

            Return outString
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex)
            Return outString
        End Try
    End Function
    ''' <summary>
    ''' Builds an ID from the kind's prefix, the four-digit year, the zero-padded month and day and
    ''' the current Ticks count, all read from the local clock. Two calls within the same tick give
    ''' the same ID.
    ''' </summary>
    Public Function getNewID(ByVal IdKind As enIdKind) As String
        Dim outID As String = String.Empty
        Try

            Select Case IdKind
                Case enIdKind.MID
                    outID = "MID" & Now.Year.ToString & Now.Month.ToString.PadLeft(2, "0") & Now.Day.ToString.PadLeft(2, "0") & Now.Ticks.ToString
                Case enIdKind.PID
                    outID = "PID" & Now.Year.ToString & Now.Month.ToString.PadLeft(2, "0") & Now.Day.ToString.PadLeft(2, "0") & Now.Ticks.ToString
                Case enIdKind.ETE
                    outID = "ETE" & Now.Year.ToString & Now.Month.ToString.PadLeft(2, "0") & Now.Day.ToString.PadLeft(2, "0") & Now.Ticks.ToString
                Case enIdKind.AVI
                    outID = "AVI" & Now.Year.ToString & Now.Month.ToString.PadLeft(2, "0") & Now.Day.ToString.PadLeft(2, "0") & Now.Ticks.ToString
            End Select

            Return outID
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex)
            Return outID
        End Try
    End Function
    ''' <summary>
    ''' Uses the same layout as the single-argument overload except for MID, which becomes "MIDF",
    ''' the firm number and "A" before the date. For example, FirmID 7 gives "MIDF7A" followed by
    ''' the date digits and ticks. The other kinds ignore FirmID.
    ''' </summary>
    Public Function getNewID(ByVal IdKind As enIdKind, ByVal FirmID As Integer) As String
        Dim outID As String = String.Empty
        Try

            Select Case IdKind
                Case enIdKind.MID
                    outID = "MIDF" & FirmID & "A" & Now.Year.ToString & Now.Month.ToString.PadLeft(2, "0") & Now.Day.ToString.PadLeft(2, "0") & Now.Ticks.ToString
                Case enIdKind.PID
                    outID = "PID" & Now.Year.ToString & Now.Month.ToString.PadLeft(2, "0") & Now.Day.ToString.PadLeft(2, "0") & Now.Ticks.ToString
                Case enIdKind.ETE
                    outID = "ETE" & Now.Year.ToString & Now.Month.ToString.PadLeft(2, "0") & Now.Day.ToString.PadLeft(2, "0") & Now.Ticks.ToString
                Case enIdKind.AVI
                    outID = "AVI" & Now.Year.ToString & Now.Month.ToString.PadLeft(2, "0") & Now.Day.ToString.PadLeft(2, "0") & Now.Ticks.ToString
            End Select

            Return outID
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex)
            Return outID
        End Try
    End Function
    ''' <summary>
    ''' Returns True unless the selected pattern rejects xValue; a Nothing value fails, while a kind
    ''' without a pattern passes. On failure xError receives a German message naming XTag and the
    ''' pattern. On success xError keeps whatever the caller passed in, so a message from an earlier
    ''' call can remain.
    ''' </summary>
    Public Function isValueOK(ByVal XTag As String, ByVal xValue As String, ByVal xType As enTypeRegEx, ByRef xError As String) As Boolean
        Dim outBool As Boolean = True
        Dim outString As String = String.Empty
        Try

            Dim xRegEx As Regex = New Regex("")

            Select Case xType
                Case enTypeRegEx.AnyBICIdentifier
                    ' Accepts 8 or 11 uppercase characters: six letters, two restricted characters
                    ' and an optional block of three letters or digits. BICIdentifier below uses
                    ' the identical rule.
                    xRegEx = New Regex("^[A-Z]{6,6}[A-Z2-9][A-NP-Z0-9]([A-Z0-9]{3,3}){0,1}$")
                Case enTypeRegEx.BICIdentifier
                    xRegEx = New Regex("^[A-Z]{6,6}[A-Z2-9][A-NP-Z0-9]([A-Z0-9]{3,3}){0,1}$")
                Case enTypeRegEx.CountryCode
                    xRegEx = New Regex("^[A-Z]{2,2}$")
                Case enTypeRegEx.ActiveOrHistoricCurrencyCode
                    xRegEx = New Regex("^[A-Z]{3,3}$")
                Case enTypeRegEx.ActiveOrHistoricCurrencyCodeSEPA
                    xRegEx = New Regex("^EUR$")
                Case enTypeRegEx.DeciamlTime
                    xRegEx = New Regex("^[0-9]{9,9}$")
                Case enTypeRegEx.IBAN2007Identifier
                    ' Two uppercase letters, two digits, then 1–30 letters or digits; spaces are
                    ' not in the set, so a grouped form fails.
                    xRegEx = New Regex("^[A-Z]{2,2}[0-9]{2,2}[a-zA-Z0-9]{1,30}$")
                Case enTypeRegEx.Max1025Text
                    xRegEx = New Regex("^([A-Za-z0-9]|[\+\?/\-:\(\)\.,' ]){0,1025}$")
                Case enTypeRegEx.Max140Text
                    xRegEx = New Regex("^([A-Za-z0-9]|[\+\?/\-:\(\)\.,' ]){0,140}$")
                Case enTypeRegEx.Max15NumericText
                    xRegEx = New Regex("^[0-9]{1,15}$")
                Case enTypeRegEx.Max35Text
                    xRegEx = New Regex("^([A-Za-z0-9]|[\+\?/\-:\(\)\.,' ]){0,35}$")
                Case enTypeRegEx.Max70Text
                    xRegEx = New Regex("^([A-Za-z0-9]|[\+\?/\-:\(\)\.,' ]){0,70}$")
                Case enTypeRegEx.RestrictedIdentificationSEPA1
                    xRegEx = New Regex("^([A-Za-z0-9]|[\+\?/\-:\(\)\.,' ]){1,35}$")
                Case enTypeRegEx.RestrictedIdentificationSEPA2
                    ' Same as RestrictedIdentificationSEPA1 except that space is not allowed.
                    xRegEx = New Regex("^([A-Za-z0-9]|[\+\?/\-:\(\)\.,']){1,35}$")
                Case enTypeRegEx.RestrictedPersonIdentifierSEPA
                    ' Two letters, two digits, three allowed characters and 1–28 more, which gives
                    ' total lengths from 8 to 35.
                    xRegEx = New Regex("^[a-zA-Z]{2,2}[0-9]{2,2}([A-Za-z0-9]|[\+\?/\-:\(\)\.,']){3,3}([A-Za-z0-9]|[\+\?/\-:\(\)\.,']){1,28}$")
                Case enTypeRegEx.ChargeBearerTypeSEPACode
                    xRegEx = New Regex("^SLEV$") 'Service Level Code
                Case enTypeRegEx.DocumentType3CodeSEPA
                    xRegEx = New Regex("^SCOR$") 'Structured Creditor Reference to Remittance Information
                Case enTypeRegEx.SequenceType1Code
                    xRegEx = New Regex("^(FRST|RCUR|FNAL|OOFF)$")
                Case enTypeRegEx.ActiveOrHistoricCurrencyAndAmountSEPA
                    ' Needs a point and exactly two decimals with at most 11 integer digits:
                    ' "12.50" passes, while "12.5" and "12,50" fail.
                    xRegEx = New Regex("^[0-9]{1,11}\.[0-9]{2,2}$")
                Case enTypeRegEx.ISODate
                    ' Only the shape is checked (four, two and two digits joined by hyphens), so
                    ' out-of-range month or day numbers still pass.
                    xRegEx = New Regex("^[0-9]{4,4}\-[0-9]{2,2}\-[0-9]{2,2}$")
                Case enTypeRegEx.ISODateTime
                    ' Requires seconds and a trailing Z, so fractional seconds or offsets such as
                    ' +01:00 fail.
                    xRegEx = New Regex("^[0-9]{4,4}\-[0-9]{2,2}\-[0-9]{2,2}T[0-9]{2,2}\:[0-9]{2,2}\:[0-9]{2,2}Z$")
            End Select
            If xRegEx.ToString.Length > 0 Then
                ' The message is built before matching, so the same text serves both the Nothing
                ' case and a mismatch.
                outString = XTag & " entspricht nicht dem regulären Ausdruck: '" & xRegEx.ToString & "' "
                If IsNothing(xValue) Then
                    xError = outString
                    outBool = False
                ElseIf Not xRegEx.IsMatch(xValue) Then
                    xError = outString
                    outBool = False
                End If
            End If

            Return outBool
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex)
            Return outBool
        End Try
    End Function

    ''' <summary>
    ''' WriteErrLog schreibt Exceptions in das Protokoll
    ''' </summary>
    ''' <param name="aException">*: Exception</param>
    ''' <param name="aLogText">: Zusätzliche Meldung, wird ins Protokoll eingefügt</param>
    ''' <param name="aSubDir">: Unterverzeichnis ausgehend von Error_Path</param>
    ''' <param name="aFileName">: protokolldatei </param>
    Public Sub WriteErrLog(ByVal aException As Exception, Optional ByVal aLogText As String = "", Optional ByVal aSubDir As String = "\error", Optional ByVal aFileName As String = "errorlog.txt", Optional ByVal aShowError As Boolean = False)
        ' Appends one entry to a log file below ErrPath: a timestamp line, then the exception's
        ' source, target site, stack trace and message, then an optional extra line and finally a
        ' separator.
        Dim aLine As String
        Dim Sep As String
        Dim strError As String
        Dim strFile As String
        Try
            If Not System.IO.Directory.Exists(ErrPath) Then System.IO.Directory.CreateDirectory(ErrPath)

            ' Turning 80 spaces into hyphens gives the separator line written last.
            Sep = Space(80).Replace(" ", "-") & vbCrLf
            aLine = Now.Date.ToString & "  " & Now.TimeOfDay.ToString & ": " & vbCrLf

            strError = ""
            ' TargetSite and StackTrace are Nothing for an exception that was never thrown.
            ' Calling ToString on them then fails, which sends control to the fallback below.
            strError = "Source: " & aException.Source.ToString & vbCrLf & "TargetSite: " & aException.TargetSite.ToString & vbCrLf & "SteckTrace: " & aException.StackTrace.ToString & vbCrLf & "Error: " & aException.Message.ToString & vbCrLf

            strFile = ""
            'Unterverzeichnis einbeziehen
            If aSubDir.Length > 0 Then
                'Unterverzeichnis erstellen falls es nicht existiert
                If Not My.Computer.FileSystem.DirectoryExists(ErrPath & "\" & aSubDir.TrimStart("\"c)) Then My.Computer.FileSystem.CreateDirectory(ErrPath & "\" & aSubDir.TrimStart("\"c))
                'korrekte Darstellung herstellen
                If aSubDir.StartsWith("\") Then
                    ' Leading and trailing backslashes are handled so that exactly one separator
                    ' sits on each side. "\error" and "error\" both give ErrPath & "\error\" &
                    ' aFileName.
                    If aSubDir.EndsWith("\") Then
                        strFile = ErrPath & aSubDir & aFileName
                    Else
                        strFile = ErrPath & aSubDir & "\" & aFileName
                    End If
                Else
                    If aSubDir.EndsWith("\") Then
                        strFile = ErrPath & "\" & aSubDir & aFileName
                    Else
                        strFile = ErrPath & "\" & aSubDir & "\" & aFileName
                    End If
                End If
            Else
                ' An empty aSubDir writes straight into ErrPath.
                strFile = ErrPath & "\" & aFileName
            End If
            ' Datei in anwählbaren Ordner schreiben
            My.Computer.FileSystem.WriteAllText(strFile, aLine, True)
            ' Each part is appended separately with append mode on, so earlier entries stay and a
            ' failure midway leaves a partial entry.
            My.Computer.FileSystem.WriteAllText(strFile, strError, True)
            ' Wenn zusätzliches "LogText" übergeben wird, dann in diesem Ordner zusätzlich hineinschreiben
            If aLogText.Length > 0 Then My.Computer.FileSystem.WriteAllText(strFile, "Erweiterete Meldung: " & aLogText & vbCrLf, True)
            My.Computer.FileSystem.WriteAllText(strFile, Sep, True)
        Catch ex As Exception
            ' Any failure while logging is reduced to one timestamped line in mainerror.txt
            ' directly under ErrPath. If this write fails too, the exception is not caught here
            ' and reaches the caller.
            My.Computer.FileSystem.WriteAllText(ErrPath & "\mainerror.txt", Now.ToString & ": " & ex.Message & vbCrLf, True)
        End Try
    End Sub
    ''' <summary>
    ''' fängt alle Sonderzeichen im Text ab und korrigiert zu geltender Schreibweise (z.B. es wird ein EinFach-S aus ß gemacht, also "straße" = "strasse"
    ''' , das kommt z.B. in Adressen oder im Verwendingszweck vor)
    ''' </summary>
    Public Function ersetzeZeichen(ByVal xValue As String) As String
        ' Replaces ß and the lower- and uppercase umlauts with two-letter forms, e.g. "Größe
        ' Ärger" becomes "Groesse AErger". Other non-ASCII letters such as é are left alone, and
        ' Nothing becomes an empty string.
        Try
            If Not IsNothing(xValue) Then
                xValue = xValue.Replace("ß", "ss")
                xValue = xValue.Replace("ü", "ue")
                xValue = xValue.Replace("ä", "ae")
                xValue = xValue.Replace("ö", "oe")
                xValue = xValue.Replace("Ü", "UE")
                xValue = xValue.Replace("Ä", "AE")
                xValue = xValue.Replace("Ö", "OE")
            Else
                xValue = ""
            End If
        Catch ex As Exception
            WriteErrLog(ex)
        End Try
        Return xValue
    End Function

End Module
