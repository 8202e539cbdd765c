Imports System.IO
Imports System.Windows.Forms
Imports Universal4.Functions
Imports Universal4.Database

Public Class FileIO

  ''' <summary>
  ''' _Default maps to the system's ANSI code page, so the same text can give different bytes under
  ''' different regional settings. _ANSI1252 pins code page 1252.
  ''' </summary>
  Public Enum TextEncodings
    _Default
    _ASCII
    _UTF7
    _UTF8
    _Unicode
    _BigEndianUnicode
    _ANSI1252
    [Default] = _Default
  End Enum

#Region " WriteErrorLog "

  ' Exception -> formatierter Errorlog-Text -> Error.Log
  Public Shared Function WriteErrorLog(ByRef Exception As Exception, _
                                       Optional ByVal Text As String = Nothing, _
                                       Optional ByVal ShowErrorMessage As Boolean = True, _
                                       Optional ByVal ErrorFile As String = "ERROR.LOG", _
                                       Optional ByVal BeginNewLog As Boolean = False) As Boolean
    Dim Spaces As String
    Dim objStreamWriter As StreamWriter = Nothing : Dim myExceptionFile As String = ""

    Try
      ' Continuation lines are indented by the timestamp width plus two for ": ". With a
      ' 19-character timestamp, every wrapped line starts with 21 spaces and lines up under the
      ' text.
      ' Zu jeder Zeile Anzahl Zeichen der Zeitangabe einfügen, um im Text bündig zu sein
      Spaces = Space(Now.ToString.Length + 2)
      With Exception

        myExceptionFile = Application.StartupPath & "\" & ErrorFile
        ' The log sits next to the executable. BeginNewLog True truncates it; otherwise entries
        ' are appended, and the file is created if missing.
        objStreamWriter = New StreamWriter(myExceptionFile, Not BeginNewLog)

        ' Zeit!
        objStreamWriter.WriteLine(Now.ToString & ": " & Replace(NINS(.ToString), vbCrLf, vbCrLf & Spaces))
        ' TargetSite is Nothing for an exception that was created but never thrown, so that line
        ' is written only when present, and the dialog then has no title.
        If Not .TargetSite Is Nothing Then
          objStreamWriter.WriteLine(Spaces & Replace(NINS(.TargetSite.ToString), vbCrLf, vbCrLf & Spaces))
        End If
        If Not Text Is Nothing Then
          objStreamWriter.WriteLine(Spaces & "UserText:       " & Replace(NINS(Text), vbCrLf, vbCrLf & Spaces))
        End If
        If ShowErrorMessage Then
          ' The entry is flushed only when Finally closes the writer, which happens after the
          ' dialog is dismissed.
          MessageBox.Show(.Message, If(.TargetSite Is Nothing, "", .TargetSite.Name), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
      End With
      Return True
    Catch ex As Exception
      If ShowErrorMessage Then
        MessageBox.Show("Fehler beim Schreiben von " & myExceptionFile, "WriteErrorLog", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End If
      Return False
    Finally
      If objStreamWriter IsNot Nothing Then objStreamWriter.Close()
    End Try
  End Function

  ' String ErrorText -> formatierter Errorlog-Text -> Error.Log
  Public Shared Function WriteErrorLog( _
                              ByVal ErrorText As String, _
                              ByVal ErrorSource As String, _
                              Optional ByVal ErrorTextNotShown As String = Nothing, _
                              Optional ByVal ShowErrorMessage As Boolean = True, _
                              Optional ByVal ErrorFile As String = "ERROR.LOG", _
                              Optional ByVal BeginNewLog As Boolean = False) As Boolean
    Dim sExceptionFile As String = String.Empty
    Dim objStreamWriter As StreamWriter = Nothing

    Try
      sExceptionFile = Application.StartupPath & "\" & ErrorFile

      ' True=Neue Datei, falls sie nicht existiert!
      objStreamWriter = New StreamWriter(sExceptionFile, Not BeginNewLog)

      ' Zeit:
      objStreamWriter.WriteLine(Now.ToString & ": " & ErrorText & " (" & ErrorSource & ")")

      ' noch eine Zeile! Da keine Klasse gewisse TargetSite, etc. Informationen anzeigen kann, hier mal eigene Zeile
      ' (falls nicht leer)
      If Not ErrorTextNotShown Is Nothing Then
        ' ErrorTextNotShown goes only into the log, indented to sit under the first line's text.
        ' The dialog shows ErrorText with ErrorSource as its title.
        objStreamWriter.WriteLine(Space(2 + Len(Now.ToString)) & ErrorTextNotShown)
      End If

      If ShowErrorMessage Then
        MessageBox.Show(ErrorText, ErrorSource, MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If
      Return True
    Catch ex As Exception
      If ShowErrorMessage Then
        MessageBox.Show("Fehler beim Schreiben von " & sExceptionFile, "WriteErrorLog", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End If
      Return False
    Finally
      If objStreamWriter IsNot Nothing Then objStreamWriter.Close()
    End Try
  End Function


#End Region

#Region " File.IO Tools "

  Public Shared Function FileWrite( _
    ByVal File As String, _
    ByVal Text As String, _
    Optional ByVal Overwrite As Boolean = True, _
    Optional ByVal Encoding As TextEncodings = TextEncodings._Default) _
  As Boolean
    ' ------------------------------------------------------------------------------------------------------------
    ' Funktion     : Erzeugen einer Textdatei
    ' Parameter    : ^FILE als String
    ' Rückgabewert : als Boolean
    ' ------------------------------------------------------------------------------------------------------------
    Dim objStreamWriter As StreamWriter

    Try
      ' UTF: Ermöglicht angeblich die 16-Bit Kodierung der Unicodezeichen im Text
      Select Case Encoding
        ' Overwrite is inverted into StreamWriter's append flag: True truncates and False appends.
        ' A missing file is created either way, but not its folder.
        Case TextEncodings._ANSI1252 : objStreamWriter = New StreamWriter(File, Not Overwrite, System.Text.Encoding.GetEncoding(1252))
        Case TextEncodings._ASCII : objStreamWriter = New StreamWriter(File, Not Overwrite, System.Text.Encoding.ASCII)
        Case TextEncodings._BigEndianUnicode : objStreamWriter = New StreamWriter(File, Not Overwrite, System.Text.Encoding.BigEndianUnicode)
        Case TextEncodings._Unicode : objStreamWriter = New StreamWriter(File, Not Overwrite, System.Text.Encoding.Unicode)
        Case TextEncodings._UTF7 : objStreamWriter = New StreamWriter(File, Not Overwrite, System.Text.Encoding.UTF7)
        Case TextEncodings._UTF8 : objStreamWriter = New StreamWriter(File, Not Overwrite, System.Text.Encoding.UTF8)
        Case Else : objStreamWriter = New StreamWriter(File, Not Overwrite, System.Text.Encoding.Default)
      End Select

      ' WriteLine adds a line break, so repeated appends give one entry per line.
      objStreamWriter.WriteLine(Text)
      objStreamWriter.Close()
      Return True
    Catch ex As Exception
      ' The third argument is ErrorTextNotShown, so the path goes into the log on its own line.
      ' The message box shows only the exception text.
      WriteErrorLog(ex.Message, "FileWrite", File)
      Return False
    End Try
  End Function

  Public Shared Function FileRead( _
    ByVal File As String, _
    Optional ByVal Lines As Integer = 0, _
    Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
    Optional ByVal AutoDetectEncoding As Boolean = True) _
  As String
    ' ------------------------------------------------------------------------------------------------------------
    ' Funktion     : Liest eine Textdatei
    ' Parameter    : ^FILE als String
    ' Rückgabewert : als String. Der Inhalt der angegebenen Datei
    ' ------------------------------------------------------------------------------------------------------------
    Dim myFileContent As String
    Dim myNextLine As Integer = -1
    Dim myLine As String = ""
    Dim objStreamReader As StreamReader = Nothing

    Try
      ' A missing file yields "" while a read failure yields Nothing, so callers can tell the two
      ' apart.
      If System.IO.File.Exists(File) Then

        ' WICHTIG: Standardmäßig stimmt der Zeichensatz nicht, darum auf Default-Ebene auf .Default umgeschaltet!
        ' UTF: Ermöglicht angeblich die 16-Bit Kodierung der Unicodezeichen im Text

        Select Case Encoding
          ' With AutoDetectEncoding True, a byte order mark in the file overrides the encoding
          ' chosen here. The choice only applies to files without one.
          Case TextEncodings._ANSI1252 : objStreamReader = New StreamReader(File, System.Text.Encoding.GetEncoding(1252), AutoDetectEncoding)
          Case TextEncodings._ASCII : objStreamReader = New StreamReader(File, System.Text.Encoding.ASCII, AutoDetectEncoding)
          Case TextEncodings._BigEndianUnicode : objStreamReader = New StreamReader(File, System.Text.Encoding.BigEndianUnicode, AutoDetectEncoding)
          Case TextEncodings._Unicode : objStreamReader = New StreamReader(File, System.Text.Encoding.Unicode, AutoDetectEncoding)
          Case TextEncodings._UTF7 : objStreamReader = New StreamReader(File, System.Text.Encoding.UTF7, AutoDetectEncoding)
          Case TextEncodings._UTF8 : objStreamReader = New StreamReader(File, System.Text.Encoding.UTF8, AutoDetectEncoding)
          Case Else : objStreamReader = New StreamReader(File, System.Text.Encoding.Default, AutoDetectEncoding)
        End Select

        ' If Lines = 0 => read entire File
        If Lines = 0 Then
          Return objStreamReader.ReadToEnd
        Else
          For myNextLine = 1 To Lines
            myLine = objStreamReader.ReadLine
            If IsNothing(myLine) Then
              Exit For
            Else
              myFileContent = myFileContent & myLine & vbNewLine
            End If
          Next
          ' If the file has no lines, or Lines is negative so the loop never runs, myFileContent
          ' is never assigned and Nothing is returned.
          Return myFileContent
        End If
      Else
        Return ""
      End If
    Catch ex As Exception
      WriteErrorLog(ex.Message, "FileRead", File)
      Return Nothing
    Finally
      If objStreamReader IsNot Nothing Then objStreamReader.Close()
    End Try
  End Function

#End Region


#Region " INI-Tools "


  Public Shared Function INIWrite( _
    ByVal File As String, _
    ByVal Section As String, _
    ByVal Key As String, _
    ByVal Value As Object, _
    Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
    Optional ByVal AutoDetectEncoding As Boolean = True, _
    Optional ByVal Encrypt As Boolean = False) _
  As Boolean
    ' ------------------------------------------------------------------------------------------------------------
    ' Funktion     : Legt Sektor, Schlüssel und Wert der INI-Datei unter der gegebenen Section an
    ' Parameter    : ^FILE, ^SECTION, ^KEY, ^VALUE, [ENCODING, AUTODETECTENCODING]
    ' Rückgabewert : Als Boolean
    ' ------------------------------------------------------------------------------------------------------------
    ' Hinweis      : Möchte man beispielsweise einen Puffer verwenden, um die Datei vorübergehend hier anzulegen,
    '                so in Private einen Puffer mit 100kB anlegen
    ' ------------------------------------------------------------------------------------------------------------

    Dim myWholeFile As New ArrayList
    Dim intLoop As Integer
    Dim myInput As String
    Dim objStreamReader As StreamReader
    Dim objStreamWriter As StreamWriter
    Dim mySectionFound As Boolean = False
    Dim myCurrentSection As String = ""
    Dim mySectionIndex As Integer = -1

    Try
      ' Allgemeine Checks
      If File.Trim.Length = 0 Then Exit Function
      If Section.Trim.Length = 0 Then Exit Function
      If Key.Trim.Length = 0 Then Exit Function

      ' Encoding happens before any line is built, so a replaced or newly added line holds the
      ' Base64 text. Read it back with INIRead and Decrypt set.
      If Encrypt Then Value = TextToBase64(NINS(Value))

      ' Inhalt der Datei kopieren/modifizieren

      ' Falls diese Datei noch nicht vorhanden ist, einfach Section und Key in die Datei schreiben,
      ' ansonsten Datei öffnen und modifiziert zurückschreiben
      If System.IO.File.Exists(File) Then

        ' Dann Inhalte modifizieren oder erstellen

        ' WICHTIG: Standardmäßig stimmt der Zeichensatz nicht, darum auf Default-Ebene auf .Default umgeschaltet!
        ' UTF: Ermöglicht angeblich die 16-Bit Kodierung der Unicodezeichen im Text

        Select Case Encoding
          Case TextEncodings._ANSI1252 : objStreamReader = New StreamReader(File, System.Text.Encoding.GetEncoding(1252), AutoDetectEncoding)
          Case TextEncodings._ASCII : objStreamReader = New StreamReader(File, System.Text.Encoding.ASCII, AutoDetectEncoding)
          Case TextEncodings._BigEndianUnicode : objStreamReader = New StreamReader(File, System.Text.Encoding.BigEndianUnicode, AutoDetectEncoding)
          Case TextEncodings._Unicode : objStreamReader = New StreamReader(File, System.Text.Encoding.Unicode, AutoDetectEncoding)
          Case TextEncodings._UTF7 : objStreamReader = New StreamReader(File, System.Text.Encoding.UTF7, AutoDetectEncoding)
          Case TextEncodings._UTF8 : objStreamReader = New StreamReader(File, System.Text.Encoding.UTF8, AutoDetectEncoding)
          Case Else : objStreamReader = New StreamReader(File, System.Text.Encoding.Default, AutoDetectEncoding)
        End Select

        ' Versuchen, alle Zeilen der Datei in eine Collection zu holen
        ' Falls die Section und der Key gefunden werden, den Wert ersetzen, ansonsten den Key mit Wert anfügen
        Do
          myInput = objStreamReader.ReadLine
          If IsNothing(myInput) Then Exit Do
          ' This test runs before header detection so that a header line is judged by the section
          ' it closes. Only lines after the target header are matched as keys.
          If myCurrentSection = Section Then
            ' Gegebenen Key suchen. Falls dieser in Zeile vorkommt, dann neuen Wert setzen
            If myInput.Trim.ToUpper.StartsWith(Key.ToUpper & " =") Or myInput.Trim.ToUpper.StartsWith(Key.ToUpper & "=") Then
              ' The replacement uses the caller's spelling of Key in the form "Key = value", so
              ' the file's own casing and spacing for that key are lost.
              mySectionFound = True
              ' Keep the key of this line and replace with new value!
              myWholeFile.Add(Key & " = " & CStr(Value))
            Else
              ' Nope, wait for next line...
              myWholeFile.Add(myInput)
            End If
          Else
            ' Just scan through the file!
            myWholeFile.Add(myInput)
          End If
          If myInput.Trim.StartsWith("[") And myInput.Trim.EndsWith("]") Then
            ' section!
            If myInput.Trim.ToUpper = ("[" & Section.ToUpper & "]") Then
              ' The key will have to be in the section before another section follows!
              myCurrentSection = Section
              ' The header line has already been added, so Count is the index just past it. With
              ' the header as the third stored line, Count is 3 and a missing key is inserted at
              ' index 3, directly under the header. A later header with the same name moves this
              ' index to that later copy.
              mySectionIndex = myWholeFile.Count() ' Next line where key MUST reside if it exists!
            Else
              ' Other section - not of interest!
              myCurrentSection = ""
            End If
          End If
        Loop

        ' If we reach this point, the section should already have been found. The value is found when mySectionfound is True.
        If mySectionIndex = -1 Then
          ' Still no section provided - must have not been readable (wrong format?) or not existent - create it at the end of
          ' the file!
          myWholeFile.Add("[" & Section & "]")
          ' When the section header never appeared, header and key are appended at the end of the
          ' file.
          myWholeFile.Add(Key & " = " & CStr(Value))
        Else
          ' Key not found yet? Then insert it right after the section header!
          If Not mySectionFound Then
            myWholeFile.Insert(mySectionIndex, Key & " = " & CStr(Value))
          End If
        End If

        ' Das Stream-Objekt schließen
        objStreamReader.Close()

      Else
        ' Die Sektion gibt es noch nicht - neue Sektion einfügen mit neuem Value!
        ' Die Datei sowie Directories gibt es ebenfalls noch nicht - Datei erstellen und Daten anfügen
        myWholeFile.Add("[" & Section & "]")
        ' With no file yet, it is created holding only the header and the key. StreamWriter does
        ' not create missing folders, so the folder must already exist.
        myWholeFile.Add(Key & " = " & CStr(Value))
      End If

      ' Datei neu erstellen bzw. überschreiben + Sektion übernehmen
      Select Case Encoding
        ' The file is rewritten from scratch in the Encoding given here, whatever encoding the
        ' reader detected from a byte order mark. All other lines are written back unchanged.
        Case TextEncodings._ANSI1252 : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.GetEncoding(1252))
        Case TextEncodings._ASCII : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.ASCII)
        Case TextEncodings._BigEndianUnicode : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.BigEndianUnicode)
        Case TextEncodings._Unicode : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.Unicode)
        Case TextEncodings._UTF7 : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.UTF7)
        Case TextEncodings._UTF8 : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.UTF8)
        Case Else : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.Default)
      End Select

      ' Alle Sektionen wieder in die Datei schreiben
      For intLoop = 0 To myWholeFile.Count - 1
        objStreamWriter.WriteLine(myWholeFile.Item(intLoop))
      Next
      objStreamWriter.Close()
      Return True

    Catch ex As Exception
      WriteErrorLog(ex.Message, "INIWrite", File & "," & Section & "," & Key & "," & CStr(Value))
      Return False
    End Try

  End Function


  Public Shared Function INIRead( _
    ByVal File As String, _
    ByVal Section As String, _
    ByVal Key As String, _
    Optional ByVal DefaultValue As Object = "", _
    Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
    Optional ByVal AutoDetectEncoding As Boolean = True, _
    Optional ByVal Decrypt As Boolean = False) _
  As Object
    ' ------------------------------------------------------------------------------------------------------------
    ' Funktion     : Liefert den Wert eines Schlüssels aus einer Sektion einer INI Datei.
    ' Parameter    : ^FILE, ^SECTION, ^KEY, [^DEFAULTVALUE], [AUTODETECTENCODING]
    ' Rückgabewert : im Typ des DEFAULTVALUE
    ' ------------------------------------------------------------------------------------------------------------

    Dim myValue As String = Nothing
    Dim objStreamReader As StreamReader = Nothing
    Dim myCurrentSection As String
    Dim myLine As String = Nothing

    Try
      ' Set first so the blank-argument exits and a missing section or key all return
      ' DefaultValue.
      INIRead = DefaultValue

      ' Was, bitteschön möchte man lesen - intelligent genug, um das selber zu verstehen?
      If File.Trim.Length = 0 Then Exit Function
      If Section.Trim.Length = 0 Then Exit Function
      If Key.Trim.Length = 0 Then Exit Function

      ' Prüfen ob Datei existiert
      If System.IO.File.Exists(File) Then
        objStreamReader = Nothing
        myCurrentSection = Nothing
        myLine = Nothing
        ' Section becomes the bracketed upper-case header, so headers compare case-insensitively
        ' and ignore surrounding blanks. The error log then shows this form too.
        Section = "[" & Section.Trim.ToUpper & "]"

        ' Das Stream-Objekt aufbauen

        ' WICHTIG: Standardmäßig stimmt der Zeichensatz nicht, darum auf Default umgeschaltet!
        ' UTF: Ermöglicht angeblich die 16-Bit Kodierung der Unicodezeichen im Text
        Select Case Encoding
          Case TextEncodings._ANSI1252 : objStreamReader = New StreamReader(File, System.Text.Encoding.GetEncoding(1252), AutoDetectEncoding)
          Case TextEncodings._ASCII : objStreamReader = New StreamReader(File, System.Text.Encoding.ASCII, AutoDetectEncoding)
          Case TextEncodings._BigEndianUnicode : objStreamReader = New StreamReader(File, System.Text.Encoding.BigEndianUnicode, AutoDetectEncoding)
          Case TextEncodings._Unicode : objStreamReader = New StreamReader(File, System.Text.Encoding.Unicode, AutoDetectEncoding)
          Case TextEncodings._UTF7 : objStreamReader = New StreamReader(File, System.Text.Encoding.UTF7, AutoDetectEncoding)
          Case TextEncodings._UTF8 : objStreamReader = New StreamReader(File, System.Text.Encoding.UTF8, AutoDetectEncoding)
          Case Else : objStreamReader = New StreamReader(File, System.Text.Encoding.Default, AutoDetectEncoding)
        End Select

        ' Datei laden und nach Sektion und Key durchsuchen
        Do
          myLine = objStreamReader.ReadLine
          ' Es ist EOF bzw. Fehler aufgetreten
          If IsNothing(myLine) Then Exit Do

          ' Gehe zur richtigen Sektion
          If myLine.Trim.StartsWith("[") And myLine.Trim.EndsWith("]") Then
            ' The current section changes only on header lines. Lines before the first header
            ' belong to no section and never match.
            myCurrentSection = myLine.Trim.ToUpper
          End If

          'Prüfen ob in dieser Zeile das Key-Value-Pair steht
          If myCurrentSection = Section Then
            ' The first match ends the search. The value is everything after the first "=",
            ' trimmed, so a value may itself contain "=".
            If (myLine.Trim.ToUpper.StartsWith(Key.ToUpper & " =")) Or (myLine.Trim.ToUpper.StartsWith(Key.ToUpper & "=")) Then
              ' Gefunden, daher: Conversion Default Value to set correct return value
              myValue = myLine.Substring(myLine.IndexOf("=") + 1).Trim

              ' Decoding happens before conversion, so a typed value is converted from its decoded
              ' text.
              If Decrypt Then myValue = Base64ToText(myValue)

              ' The return type follows DefaultValue. A stored "42" comes back as Integer 42 when
              ' DefaultValue is 0 and as String "42" when it is "". Text that cannot be converted
              ' throws, so the handler logs it and the caller gets Nothing, not the default;
              ' Finally closes the file.
              Select Case DefaultValue.GetType.ToString
                Case "System.String" : INIRead = myValue
                Case "System.Double" : INIRead = CType(myValue, Double)
                Case "System.Int32" : INIRead = CType(myValue, Integer)
                Case "System.Boolean" : INIRead = CType(myValue, Boolean)
                Case Else : INIRead = myValue
              End Select
              Exit Do
            End If
          End If
        Loop
        objStreamReader.Close()
      Else
        Return DefaultValue
      End If
    Catch ex As Exception
      WriteErrorLog(ex.Message, "INIRead", File & "," & Section & "," & Key)
      ' Failures return Nothing rather than DefaultValue, so callers with a numeric or Boolean
      ' default can receive Nothing.
      Return Nothing
    Finally
      If objStreamReader IsNot Nothing Then objStreamReader.Close()
    End Try

  End Function

  Public Shared Function INIRemoveKey( _
    ByVal File As String, _
    ByVal Section As String, _
    Optional ByVal Key As String = "", _
    Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
    Optional ByVal AutoDetectEncoding As Boolean = True) _
  As Boolean
    ' ------------------------------------------------------------------------------------------------------------
    ' Funktion     : Löscht den gegebenen Schlüssel in der angegebenen Sektion aus der INI-Datei
    ' Parameter    : ^file, ^section, ^key
    ' Rückgabewert : Als Boolean
    ' ------------------------------------------------------------------------------------------------------------

    Dim myWholeFile As New ArrayList
    Dim intLoop As Integer
    Dim myInput As String
    Dim objStreamReader As StreamReader
    Dim objStreamWriter As StreamWriter
    Dim myCurrentSection As String = ""

    ' A missing file returns False with no log entry. Otherwise the whole file is read, filtered
    ' and written back in the given Encoding.
    Try

      'Inhalt der Datei kopieren/modifizieren
      'Prüfen ob diese Datei noch nicht vorhanden ist, wenn Datei schon da, dann Datei öffnen und modifiziert zurückschreiben
      If System.IO.File.Exists(File) Then
        'Dann Inhalte modifizieren oder erstellen
        'WICHTIG: Standardmäßig stimmt der Zeichensatz nicht, darum auf .Default umgeschaltet!
        Select Case Encoding
          Case TextEncodings._ANSI1252 : objStreamReader = New StreamReader(File, System.Text.Encoding.GetEncoding(1252), AutoDetectEncoding)
          Case TextEncodings._ASCII : objStreamReader = New StreamReader(File, System.Text.Encoding.ASCII, AutoDetectEncoding)
          Case TextEncodings._BigEndianUnicode : objStreamReader = New StreamReader(File, System.Text.Encoding.BigEndianUnicode, AutoDetectEncoding)
          Case TextEncodings._Unicode : objStreamReader = New StreamReader(File, System.Text.Encoding.Unicode, AutoDetectEncoding)
          Case TextEncodings._UTF7 : objStreamReader = New StreamReader(File, System.Text.Encoding.UTF7, AutoDetectEncoding)
          Case TextEncodings._UTF8 : objStreamReader = New StreamReader(File, System.Text.Encoding.UTF8, AutoDetectEncoding)
          Case Else : objStreamReader = New StreamReader(File, System.Text.Encoding.Default, AutoDetectEncoding)
        End Select
        'Alle Zeilen der Datei in eine Collection übernehmen, dabei die Zeilen des Keys in der gegebenen Sektion auslassen
        Do
          myInput = objStreamReader.ReadLine

          If IsNothing(myInput) Then Exit Do
          ' Header detection runs before the section test. With an empty Key, the target header
          ' itself and every line up to the next header are dropped, so the whole section is
          ' removed. The next header is kept because it switches the section first.
          If myInput.Trim.ToUpper.StartsWith("[") And _
            myInput.Trim.ToUpper.EndsWith("]") Then myCurrentSection = myInput.Trim.ToUpper
          If myCurrentSection = "[" & Section.ToUpper & "]" Then
            If Key <> "" Then
              ' A line is dropped when its trimmed text begins with Key and "=", with or without
              ' a blank between as INIRead reads it, case-insensitive. Keys that merely start with
              ' the same text stay.
              If Not (myInput.Trim.ToUpper.StartsWith(Key.ToUpper & " =") Or myInput.Trim.ToUpper.StartsWith(Key.ToUpper & "=")) Then myWholeFile.Add(myInput)
            End If
          Else
            myWholeFile.Add(myInput)
          End If
        Loop
        ' Das Stream-Objekt schliessen
        objStreamReader.Close()
      Else
        ' Nix Datei - nix tun...
        Return False
      End If

      ' Datei neu erstellen bzw. überschreiben + Sektion übernehmen
      Select Case Encoding
        Case TextEncodings._ANSI1252 : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.GetEncoding(1252))
        Case TextEncodings._ASCII : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.ASCII)
        Case TextEncodings._BigEndianUnicode : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.BigEndianUnicode)
        Case TextEncodings._Unicode : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.Unicode)
        Case TextEncodings._UTF7 : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.UTF7)
        Case TextEncodings._UTF8 : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.UTF8)
        Case Else : objStreamWriter = New StreamWriter(File, False, System.Text.Encoding.Default)
      End Select
      'alle Sektionen wieder neu in die Datei schreiben
      For intLoop = 0 To myWholeFile.Count - 1
        objStreamWriter.WriteLine(myWholeFile.Item(intLoop))
      Next
      objStreamWriter.Close()
      Return True
    Catch ex As Exception
      WriteErrorLog(ex.Message, "INIRemoveKey", File & "," & Section & "," & Key)
      Return False
    End Try

  End Function

  Public Shared Function INISWrite( _
    ByVal Section As String, _
    ByVal Key As String, _
    ByVal Value As Object, _
    Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
    Optional ByVal AutoDetectEncoding As Boolean = True, _
    Optional ByVal Encrypt As Boolean = False) _
  As Boolean

    ' The shared file is <StartupPath>\<ProductName>.ini. INISRead, INISRemoveKey, INISGetSections
    ' and INISGetValues build the same path, so they all see this file.
    Return INIWrite(Application.StartupPath & "\" & Application.ProductName & ".ini", Section, Key, Value, Encoding, AutoDetectEncoding, Encrypt)

  End Function

  Public Shared Function INISRead( _
    ByVal Section As String, _
    ByVal Key As String, _
    Optional ByVal DefaultValue As Object = "", _
    Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
    Optional ByVal AutoDetectEncoding As Boolean = True, _
    Optional ByVal Decrypt As Boolean = False) _
  As Object

    Return INIRead(Application.StartupPath & "\" & Application.ProductName & ".ini", Section, Key, DefaultValue, Encoding, AutoDetectEncoding, Decrypt)

  End Function

  Public Shared Function INISRemoveKey( _
    ByVal Section As String, _
    Optional ByVal Key As String = "", _
    Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
    Optional ByVal AutoDetectEncoding As Boolean = True) _
  As Boolean

    Return INIRemoveKey(Application.StartupPath & "\" & Application.ProductName & ".ini", Section, Key, Encoding, AutoDetectEncoding)

  End Function

  Public Shared Function INISGetSections( _
    Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
    Optional ByVal AutoDetectEncoding As Boolean = True) _
  As ArrayList

    Return INIGetSections(Application.StartupPath & "\" & Application.ProductName & ".ini", Encoding, AutoDetectEncoding)

  End Function

  Public Shared Function INIGetSections( _
    ByVal File As String, _
    Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
    Optional ByVal AutoDetectEncoding As Boolean = True) _
  As ArrayList

    Try
      Dim Sections As New ArrayList
      Dim Line As String = String.Empty
      ' The text is split on carriage returns and line feeds, so CRLF, LF and CR files split per
      ' line. A missing file reads as "", giving an empty list. A read failure gives Nothing,
      ' Split then throws, and the handler returns Nothing.
      Dim FileLines As String() = FileRead(File, 0, Encoding, AutoDetectEncoding).Split(New Char() {vbCr, vbLf})

      For i As Integer = 0 To FileLines.Length - 1
        Line = FileLines(i).Trim

        ' Add Subsection if Line matches "[Subsection]"
        If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
          ' Brackets are stripped but case and inner spacing are kept. "[]" yields an empty name,
          ' and repeated headers appear more than once.
          Sections.Add(Line.Substring(1, Line.Length - 2))
        End If
      Next
      Return Sections
    Catch ex As Exception
      WriteErrorLog(ex.Message, "INIGetSections", File)
      Return Nothing
    End Try
  End Function

  Public Shared Function INISGetValues _
(ByVal Key As String, _
Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
Optional ByVal AutoDetectEncoding As Boolean = True) _
    As ArrayList

    Return INIGetValues(Application.StartupPath & "\" & Application.ProductName & ".ini", Key, Encoding, AutoDetectEncoding)

  End Function

  Public Shared Function INIGetValues _
(ByVal File As String, ByVal Key As String, _
Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
Optional ByVal AutoDetectEncoding As Boolean = True) _
    As ArrayList

    Try
      Dim Values As New ArrayList
      Dim Line As String = String.Empty
      Dim FileLines As String() = FileRead(File, 0, Encoding, AutoDetectEncoding).Split(New Char() {vbCr, vbLf})

      For i As Integer = 0 To FileLines.Length - 1
        Line = FileLines(i).Trim

        ' Add Value if Value/Key matches
        If Line.ToUpper.Trim.StartsWith(Key.ToUpper.Trim) AndAlso Line.Contains("=") Then
          Values.Add(Line.Substring(Line.IndexOf("=") + 1).Trim)
        End If
      Next
      Return Values
    Catch ex As Exception
      WriteErrorLog(ex.Message, "INIGetValues", File)
      Return Nothing
    End Try
  End Function


#End Region

#Region " Log-Tools "

  Public Shared Function LogWrite( _
    ByVal Source As String, _
    ByVal Action As String, _
    Optional ByVal Message As String = Nothing, _
    Optional ByVal StartNewLog As Boolean = False) _
  As Boolean
    Dim myMessage As String

    Dim myPID As String
    Dim myProcess As String

    Try
      myProcess = Process.GetCurrentProcess.ProcessName
      myPID = Process.GetCurrentProcess.Id.ToString

      With getSystemInformation()
        ' Produces "[time] machine@domain: user@currentdir: process@pid: Source [Action]", with "
        ' (Message)" appended when a message is given.
        myMessage = "[" & Now.ToString & "] " & .Machine.Name & "@" & .Machine.DomainName & ": " & .UserName & "@" & .Directory.Current & ": " & myProcess & "@" & myPID & ": " & Source & " [" & Action & "]"
      End With

      If Message IsNot Nothing Then myMessage &= " (" & Message & ")"

      ' StartNewLog is passed as Overwrite, so False appends to <ProductName>.log next to the
      ' executable and True replaces it with this single line.
      Return FileWrite(Application.StartupPath & "\" & Application.ProductName & ".log", myMessage, StartNewLog)
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing converts to False for a Boolean return, so a failure here reads like a failed
      ' write.
      Return Nothing
    End Try


  End Function

#End Region


#Region " Config-Tools "

  Public Shared Function ConfigSWrite( _
         ByVal Section As String, _
         ByVal Key As String, _
         ByVal Value As Object, _
         Optional ByVal PrivateConfig As Boolean = True, _
         Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
         Optional ByVal AutoDetectEncoding As Boolean = True, _
         Optional ByVal Encrypt As Boolean = False) _
  As Boolean
    ' The folder name comes from Application.ProductName, so ConfigSRead finds what this writes
    ' only with the same PrivateConfig setting.
    Return ConfigWrite(Application.ProductName, Section, Key, Value, PrivateConfig, Encoding, AutoDetectEncoding, Encrypt)
  End Function


  Public Shared Function ConfigWrite( _
    ByVal ApplicationName As String, _
    ByVal Section As String, _
    ByVal Key As String, _
    ByVal Value As Object, _
    Optional ByVal PrivateConfig As Boolean = True, _
    Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
    Optional ByVal AutoDetectEncoding As Boolean = True, _
    Optional ByVal Encrypt As Boolean = False) _
  As Boolean

    Try
      Dim myConfigFolder As String

      If PrivateConfig Then
        ' PrivateConfig selects the per-user roaming application data folder. False selects the
        ' machine-wide common application data folder, shared by all users.
        myConfigFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & ApplicationName
      Else
        myConfigFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & ApplicationName
      End If

      If Not Directory.Exists(myConfigFolder) Then
        ' The folder is created first because the writer in INIWrite creates the file but not its
        ' folder.
        System.IO.Directory.CreateDirectory(myConfigFolder)
      End If

      ' The value is encoded here and INIWrite is called without Encrypt, so it is encoded exactly
      ' once. ConfigRead has INIRead decode it.
      If Encrypt Then Value = TextToBase64(NINS(Value))

      ' Config.Dat holds the same INI-style lines as any file written by INIWrite.
      Return INIWrite(myConfigFolder & "\" & "Config.Dat", Section, Key, Value, Encoding, AutoDetectEncoding)

    Catch ex As Exception
      WriteErrorLog(ex.Message, "ConfigWrite", ApplicationName & "," & Section & "," & Key & "," & CStr(Value))
      Return False
    End Try

  End Function

  Public Shared Function ConfigSRead( _
           ByVal Section As String, _
           ByVal Key As String, _
           Optional ByVal DefaultValue As Object = "", _
           Optional ByVal PrivateConfig As Boolean = True, _
           Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
           Optional ByVal AutoDetectEncoding As Boolean = True, _
           Optional ByVal Decrypt As Boolean = False) _
  As Object
    Return ConfigRead(Application.ProductName, Section, Key, DefaultValue, PrivateConfig, Encoding, AutoDetectEncoding, Decrypt)
  End Function

  Public Shared Function ConfigRead( _
    ByVal ApplicationName As String, _
    ByVal Section As String, _
    ByVal Key As String, _
    Optional ByVal DefaultValue As Object = "", _
    Optional ByVal PrivateConfig As Boolean = True, _
    Optional ByVal Encoding As TextEncodings = TextEncodings._Default, _
    Optional ByVal AutoDetectEncoding As Boolean = True, _
     Optional ByVal Decrypt As Boolean = False) _
  As Object
    Try
      Dim myConfigFile As String

      If PrivateConfig Then
        ' Reading never creates the folder. A missing Config.Dat returns DefaultValue with no log
        ' entry.
        myConfigFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & ApplicationName & "\Config.Dat"
      Else
        myConfigFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & ApplicationName & "\Config.Dat"
      End If

      If File.Exists(myConfigFile) Then
        If Decrypt Then
          ' INIRead decodes the stored text before converting it to DefaultValue's type, and a
          ' missing key gives DefaultValue as it is.
          Return INIRead(myConfigFile, Section, Key, DefaultValue, Encoding, AutoDetectEncoding, Decrypt)
        Else
          Return INIRead(myConfigFile, Section, Key, DefaultValue, Encoding, AutoDetectEncoding)
        End If
      Else
        Return DefaultValue
      End If

    Catch ex As Exception
      WriteErrorLog(ex.Message, "ConfigRead", ApplicationName & "," & Section & "," & Key)
      Return Nothing
    End Try
  End Function

#End Region

End Class
