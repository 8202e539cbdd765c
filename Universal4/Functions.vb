Imports System.IO.IsolatedStorage
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text


''' <summary>
''' Shared helpers. Nearly every method catches its own exceptions, writes them to ERROR.LOG through
''' FileIO.WriteErrorLog and returns a fallback value such as Nothing, False, -1, Black or 1.1.1900
''' instead of throwing.
''' </summary>
Public Class Functions

    ''' <summary>
    ''' Enter and Leave are the hover pair, GotFocus and LostFocus the focus pair; Hover applies the
    ''' hover pair only to a control that is not active.
    ''' </summary>
    Public Enum HoverEffect
        Enter
        Leave
        GotFocus
        LostFocus
    End Enum
#Region "Structures"
    ''' <summary>
    ''' The 'MyControlData' data structure is used to collect data from various controls
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure MyControlData
        Public Form As String
        Public Type As String
        Public Name As String
        Public Text As String
        ''' <summary>
        ''' Form and Parent hold names, not references; Parent stays Nothing for a starting control
        ''' that has no parent.
        ''' </summary>
        Public Parent As String
        Public Visible As Boolean
        Public Enabled As Boolean
    End Structure
    ''' <summary>
    ''' The 'MyDirectoryies' data type is used to collect relevant system directories
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure MyDirectoryies
        Public Windows As String
        Public Current As String
    End Structure
    ''' <summary>
    ''' The 'MyAppliction' data type combines program-relevant data
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure MyAppliction
        Public CommandLineParameters As ArrayList
        Public Version As String
        Public UsedBytes As Long
    End Structure
    ''' <summary>
    ''' The 'MyMachine' data type combines machine-relevant data
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure MyMachine
        Public Name As String
        ''' <summary>
        ''' Milliseconds, taken from Environment.TickCount.
        ''' </summary>
        Public LifeTime As Long
        Public DomainName As String
        Public EnvironmentVariables As ArrayList
    End Structure
    ''' <summary>
    ''' The 'MyOperationSystem' data type combines operating-system-relevant data
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure MyOperationSystem
        Public Platform As String
        Public Version As String
        Public GroupName As String
        Public Name As String
    End Structure
    ''' <summary>
    ''' The 'MySystem' data type combines program-relevant data
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure MySystem
        Public Directory As MyDirectoryies
        Public Appliction As MyAppliction
        Public Machine As MyMachine
        Public OperationSystem As MyOperationSystem
        Public UserName As String
        Public UserInteractiveLogin As Boolean
    End Structure
#End Region

#Region "Startmodul"
    ''' <summary>
    ''' Center window within the MDI form or the primary screen
    ''' </summary>
    ''' <param name="Window">Form</param>
    ''' <remarks></remarks>
    Public Shared Sub centerForm(ByRef Window As Form)
        With Window
            Try
                ' A form without MdiParent throws here, and the catch centres it on the primary
                ' screen instead, so the exception is the normal path for non-MDI forms. The
                ' division yields a Double that is rounded to even on assignment: client width
                ' 1024 and form width 801 give 111.5, so Left becomes 112. A form larger than the
                ' area gets a negative offset and overhangs both sides equally.
                .Left = ((.MdiParent.ClientSize.Width - .Width) / 2)
                .Top = ((.MdiParent.ClientSize.Height - .Height) / 2)
            Catch
                ' Bounds is the full screen, including the area covered by the taskbar.
                .Left = ((Screen.PrimaryScreen.Bounds.Width - .Width) / 2)
                .Top = ((Screen.PrimaryScreen.Bounds.Height - .Height) / 2)
            End Try
        End With
    End Sub
    ''' <summary>
    ''' Limit window size to its minimum size
    ''' </summary>
    ''' <param name="Fenster">Form</param>
    ''' <returns>True if success, otherwise 'False</returns>
    ''' <remarks></remarks>
    Public Shared Function minimizeForm(ByRef Fenster As Form) As Boolean
        Try
            ' A minimized window is not resized and reports False.
            If Fenster.WindowState = FormWindowState.Minimized Then Return False
            ' The size is only ever increased here; a window larger than MinimumSize keeps its
            ' size.
            If Fenster.Width < Fenster.MinimumSize.Width Then Fenster.Width = Fenster.MinimumSize.Width
            If Fenster.Height < Fenster.MinimumSize.Height Then Fenster.Height = Fenster.MinimumSize.Height
            Return True
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Collect data from various controls
    ''' </summary>
    ''' <param name="MyControlList">ArrayList list with data types 'MyControlData'</param>
    ''' <param name="MyControl">Initial control</param>
    ''' <param name="WithMe">Determines, whether the initial control is being included in the list</param>
    ''' <returns>True if successful, otherwise 'False</returns>
    ''' <remarks>The ArrayList must be 'dimed' as follows:</remarks>
    ''' <example>Dim MyArrayList as arrayList = new ArrayList()</example>
    Public Shared Function collectControls(ByRef MyControlList As ArrayList, ByVal MyControl As Control, Optional ByVal WithMe As Boolean = True) As Boolean
        Dim MyControlData As New Functions.MyControlData
        Try
            collectControls = True
            If WithMe Then
                With MyControl
                    MyControlData.Type = .GetType.ToString
                    MyControlData.Name = .Name
                    MyControlData.Text = .Text
                    MyControlData.Enabled = .Enabled
                    MyControlData.Visible = .Visible
                    ' FindForm returns Nothing for a control not placed on a form; reading Name
                    ' then throws, the catch logs it and returns False, and the entries added so
                    ' far stay in the list.
                    MyControlData.Form = .FindForm.Name
                    If Not IsNothing(.Parent) Then MyControlData.Parent = .Parent.Name
                End With
                ' MyControlData is a structure, so each Add boxes a copy; reusing the one variable
                ' for every entry leaves earlier entries unchanged.
                MyControlList.Add(MyControlData)
            End If
            For Each ctrl As Control In MyControl.Controls
                With ctrl
                    MyControlData.Type = .GetType.ToString
                    MyControlData.Name = .Name
                    MyControlData.Text = .Text
                    MyControlData.Enabled = .Enabled
                    MyControlData.Visible = .Visible
                    MyControlData.Form = .FindForm.Name
                    If Not IsNothing(.Parent) Then MyControlData.Parent = .Parent.Name
                End With
                MyControlList.Add(MyControlData)

                ' The child was already added just above, so the recursion passes WithMe False;
                ' True here would list every nested control twice. A False from the recursive call
                ' is not passed on, and the loop carries on with the next sibling. Entries come
                ' out depth first, each parent before its children.
                Call collectControls(MyControlList, ctrl, False)
            Next
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Converts a byte array to text
    ''' </summary>
    ''' <param name="ByteArray">The byte array</param>
    ''' <returns>The byte array as text / string</returns>
    ''' <remarks>'ByteToString' is the reverse function to 'StringToByte'</remarks>
    Public Shared Function ByteToString(ByVal ByteArray() As Byte) As String
        Try
            ByteToString = String.Empty
            ' Values are written in decimal, separated by a bare CR: {72, 0, 255} becomes "72" CR
            ' "0" CR "255". An empty array gives String.Empty; Nothing throws and returns Nothing.
            For index As Long = 0 To ByteArray.Length - 1
                If index = 0 Then
                    ByteToString &= ByteArray(index)
                Else
                    ByteToString &= Chr(13) & ByteArray(index)
                End If
            Next
            Return ByteToString
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Converts a string containing a byte array into a byte array
    ''' </summary>
    ''' <param name="Text">String containing the byte array</param>
    ''' <returns>The byte array</returns>
    ''' <remarks>'StringToByte' is the reverse function to 'ByteToString'</remarks>
    Public Shared Function StringToByte(ByVal Text As String) As Byte()
        Try
            ' Line feeds are removed first, so text separated by CRLF parses the same as the bare
            ' CR that ByteToString writes. Empty or whitespace parts are skipped, so an empty
            ' string gives an empty array. A part that is not a number from 0 to 255 makes the
            ' conversion throw, and the whole result is Nothing. Example: "72" CR LF "0" CR LF
            ' "255" gives {72, 0, 255}.
            Dim Parts As String() = Text.Replace(ControlChars.Lf, String.Empty).Split(ControlChars.Cr)
            Dim Array As List(Of Byte) = New List(Of Byte)

            For index As Long = 0 To Parts.Length - 1
                If Parts(index).Trim.Length > 0 Then
                    Array.Add(CType(Parts(index), Byte))
                End If
            Next
            Return Array.ToArray
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Convert a boolean value to a byte value
    ''' </summary>
    ''' <param name="Bool">Boolean Value</param>
    ''' <param name="ByteTrue">Byte value for the case Boolean is 'True'</param>
    ''' <param name="ByteFalse">Byte value for the case Boolean is 'False'</param>
    ''' <returns>The byte value</returns>
    ''' <remarks>Any number other than zero is treated as 'True'. For dBase True must be 1, otherwise the file cannot be read</remarks>
    Public Shared Function BoolToByte(ByVal Bool As Boolean, Optional ByVal ByteTrue As Byte = 1, Optional ByVal ByteFalse As Byte = 0) As Byte
        Try
            If Bool Then Return ByteTrue
            Return ByteFalse
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return ByteFalse
        End Try
    End Function
    ''' <summary>
    ''' Converts a byte number into a boolean value
    ''' </summary>
    ''' <param name="Number">The byte number for the test</param>
    ''' <param name="ByteFalse">Is the number of the value that corresponds to the boolean value 'False' (Normally '0')</param>
    ''' <returns>Returns 'True' if the value of parameter is not the same as the value of the parameter 'ByteFalse'</returns>
    ''' <remarks></remarks>
    Public Shared Function ByteToBool(ByVal Number As Byte, Optional ByVal ByteFalse As Byte = 0) As Boolean
        Try
            ' Every value other than ByteFalse counts as True: with the default 0, both 1 and 255
            ' give True.
            If Number <> ByteFalse Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Two values are switched
    ''' </summary>
    ''' <param name="Value1">First object</param>
    ''' <param name="Value2">Second object</param>
    ''' <returns>True if success, otherwise 'False</returns>
    ''' <remarks></remarks>
    Public Shared Function Swap(ByRef Value1 As Object, ByRef Value2 As Object) As Boolean
        Try
            Dim temp As Object
            temp = Value1
            Value1 = Value2
            Value2 = temp
            Return True
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the percentage of 'W' from 'G' in whole numbers
    ''' </summary>
    ''' <param name="G">REFERENCE of 100 %</param>
    ''' <param name="W">Determining proportion</param>
    ''' <returns>The percentage of 'W</returns>
    ''' <remarks></remarks>
    Public Shared Function Percent(ByVal G As Integer, ByVal W As Integer) As Integer
        Try
            ' G / 100 is a floating division, so nothing is truncated before the final rounding. G
            ' = 200 and W = 51 give 51 / 2.0 = 25.5, rounded to even as 26. A negative G or W
            ' still yields a positive percentage. G = 0 makes the quotient infinite or undefined,
            ' its conversion to Integer throws, and the catch returns 100.
            Return Math.Abs(W / (G / 100))
        Catch ex As Exception
            Return 100
        End Try
    End Function
    ''' <summary>
    ''' SHA1 hashes text
    ''' </summary>
    ''' <param name="TextToHash">String to be hashed</param>
    ''' <returns>The Base64-encoded hash</returns>
    ''' <remarks></remarks>
    Public Shared Function hashText(ByVal TextToHash As String) As String
        Dim sha As System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim data As Byte()
        Dim hash As Byte()
        Try
            sha = New SHA1CryptoServiceProvider
            data = System.Text.Encoding.UTF8.GetBytes(TextToHash)
            hash = sha.ComputeHash(data)
            ' Clear releases the provider once the hash has been computed. SHA1 gives 20 bytes,
            ' which are 28 Base64 characters. An exception, for example from Nothing input, leaves
            ' the result Nothing.
            sha.Clear()
            hashText = Convert.ToBase64String(hash)
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
        End Try
    End Function
    ''' <summary>
    ''' Returns only alphabetic and numeric characters from 'Text'
    ''' </summary>
    ''' <param name="Text">Original string</param>
    ''' <returns>Only alphabetic and numeric characters</returns>
    ''' <remarks></remarks>
    Public Shared Function alphaNum(ByVal Text As String) As String
        ' In Visual Basic an empty string compares equal to Nothing, so empty input also returns
        ' Nothing.
        If Text = Nothing Then Return Nothing
        Dim index As Integer
        Try
            ' Upper-casing first lets lower-case letters pass the A to Z test: "ab-12" gives
            ' "AB12". Input without any letter or digit returns Nothing, because nothing is ever
            ' appended to the result.
            Text = Text.ToUpper
            For index = 0 To Len(Text) - 1
                Dim Value As String = Text.Substring(index, 1)
                If (Value >= "A") AndAlso (Value <= "Z") Then
                    alphaNum &= Text.Substring(index, 1)
                ElseIf (Value >= "0") AndAlso (Value <= "9") Then
                    alphaNum &= Text.Substring(index, 1)
                End If
            Next
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Repeating one string 'n' times
    ''' </summary>
    ''' <param name="Text">The string to be repeated</param>
    ''' <param name="Count">How often is 'Text' joined?</param>
    ''' <returns>The 'n' times repeated string</returns>
    ''' <remarks></remarks>
    Public Shared Function repeatString(ByVal Text As String, ByVal Count As Integer) As String
        Dim index As Integer
        Try
            ' A Count of zero or below skips the loop and returns Nothing, not an empty string.
            ' ("ab", 3) gives "ababab".
            For index = 1 To Count
                repeatString &= Text
            Next
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the number of occurrences of the string 'CountChar' in 'Text'
    ''' </summary>
    ''' <param name="Text">In this string, the occurrence of the string 'CountChar' is to be counted</param>
    ''' <param name="CountChar">The string to be searched in 'Text'</param>
    ''' <param name="ToUpper">Determines, whether or not to be searched without checking the case sensitivity</param>
    ''' <returns>The number of occurrences</returns>
    ''' <remarks></remarks>
    Public Shared Function countOf(ByVal Text As String, ByVal CountChar As String, Optional ByVal ToUpper As Boolean = False) As Integer
        Dim index As Integer
        Try
            If ToUpper Then
                Text = Text.ToUpper
                CountChar = CountChar.ToUpper
            End If
            ' Matches may overlap, so "aa" is found twice in "aaa". A result of -1 means an
            ' exception, for example a Nothing argument, and differs from 0 for no match.
            If Text.IndexOf(CountChar) < 0 Then Return 0
            For index = 0 To Text.Length - CountChar.Length
                If Text.Substring(index, CountChar.Length) = CountChar Then
                    countOf += 1
                End If
            Next
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Returns the largest of two values
    ''' </summary>
    ''' <param name="Value1">First value</param>
    ''' <param name="Value2">Second value</param>
    ''' <returns>The largest value</returns>
    ''' <remarks></remarks>
    Public Shared Function max(ByVal Value1 As Integer, ByVal Value2 As Integer) As Integer
        Try
            If Value1 > Value2 Then Return Value1
            Return Value2
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
        End Try
    End Function
    ''' <summary>
    ''' Returns the smallest of two values
    ''' </summary>
    ''' <param name="Value1">First value</param>
    ''' <param name="Value2">Second value</param>
    ''' <returns>The smallest value</returns>
    ''' <remarks></remarks>
    Public Shared Function min(ByVal Value1 As Integer, ByVal Value2 As Integer) As Integer
        Try
            If Value1 < Value2 Then Return Value1
            Return Value2
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
        End Try
    End Function
    ''' <summary>
    ''' Returns the position of an occurrence of 'Zeichen' in 'Text', counted from the end
    ''' </summary>
    ''' <param name="Text">The string to be searched</param>
    ''' <param name="Zeichen">The string to be found</param>
    ''' <param name="Anzahl">Determines which occurrence, counted from the end, is returned</param>
    ''' <returns>The index of the occurrence of 'Zeichen', or -1</returns>
    ''' <remarks>The search starts at the end of 'Text'. The position of the occurrence with the number 'Anzahl' is returned; if there are fewer occurrences, -1 is returned.</remarks>
    Public Shared Function lastPosition(ByVal Text As String, ByVal Zeichen As String, Optional ByVal Anzahl As Integer = 1) As Integer
        Dim zaehler As Integer
        Dim found As Integer
        Try
            zaehler = 0
            found = 0
            ' count function

            ' The scan starts at the last position where Zeichen still fits and moves left,
            ' counting overlapping matches. Text "a.b.c", Zeichen ".", Anzahl 2 returns 1. A
            ' Zeichen longer than Text makes the start negative and returns -1 at once. An Anzahl
            ' of 1 or less returns the last occurrence.
            For zaehler = Text.Length - Zeichen.Length To 0 Step -1
                If Text.Substring(zaehler, Zeichen.Length) = Zeichen Then
                    found += 1
                    If found >= Anzahl Then Return zaehler
                End If
            Next

            Return -1
        Catch ex As Exception
            ' Unlike most helpers in this class, this catch returns -1 without writing ERROR.LOG.
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Convert text into a Base64 string 
    ''' </summary>
    ''' <param name="Text">Text to be converted</param>
    ''' <param name="CRLF2LF">Determines whether or not line breaks CRLF are converted to LF</param>
    ''' <returns>The Base64 string</returns>
    ''' <remarks></remarks>
    Public Shared Function TextToBase64(ByVal Text As String, Optional ByVal CRLF2LF As Boolean = False) As String
        Try
            If CRLF2LF Then
                ' Replacing CRLF before encoding leaves only LF in the encoded text; Base64ToText
                ' with LF2CRLF puts the CR back. "Hi" encodes to "SGk=".
                Text = Replace(Text, Chr(13) + Chr(10), Chr(10))
            End If

            Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Text))
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Convert a Base64 string into text.
    ''' </summary>
    ''' <param name="Text">Base64-encoded text</param>
    ''' <param name="LF2CRLF">Determines whether or not line breaks LF are converted to CRLF</param>
    ''' <returns>The text</returns>
    ''' <remarks></remarks>
    Public Shared Function Base64ToText(ByVal Text As String, Optional ByVal LF2CRLF As Boolean = False) As String
        Try
            If LF2CRLF Then
                ' Every LF gets a CR in front, so text that already held CRLF comes back with CR
                ' CR LF. Input that is not valid Base64 throws a FormatException and returns
                ' Nothing.
                Return Replace(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Text)), Chr(10), Chr(13) + Chr(10))
            Else
                Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Text))
            End If
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Creates a file name from any text
    ''' </summary>
    ''' <param name="Text">the text from which a file name is to be created</param>
    ''' <param name="UnknownCharToSpace">Determines whether or not special characters are replaced by a space, e.g. 'Peter+Paul.querydef' becomes 'Peter Paul querydef'</param>
    ''' <param name="AllowPoints">Determine whether or not multiple periods should be allowed</param>
    ''' <param name="AllowBrackets">Determine whether or not brackets should be allowed (eg 'text (Level 1).doc')</param>
    ''' <returns>The file name</returns>
    ''' <remarks>The string 'Text' is scanned character by character. Allowed are 0..9, a..z, A..Z, '_', '-', space and the German umlauts. All other characters are dropped or, if 'UnknownCharToSpace' is True, replaced by a space.</remarks>
    Public Shared Function GenerateFileName(ByVal Text As String, Optional ByVal UnknownCharToSpace As Boolean = False, Optional ByVal AllowPoints As Boolean = False, Optional ByVal AllowBrackets As Boolean = False) As String
        Dim index As Integer
        Dim OUT As String
        Try
            OUT = String.Empty
            ' The order of the tests matters: letters, digits and the fixed set always pass,
            ' period and brackets follow their own flags, and only the remaining characters fall
            ' to UnknownCharToSpace. With UnknownCharToSpace True and AllowPoints False,
            ' "Peter+Paul.querydef" gives "Peter Paul querydef".
            For index = 0 To Text.Length - 1
                Dim Value As String = Text.Substring(index, 1)
                If (Value >= "A") AndAlso (Value <= "Z") Then
                    OUT &= Text.Substring(index, 1)
                ElseIf (Value >= "a") AndAlso (Value <= "z") Then
                    OUT &= Text.Substring(index, 1)
                ElseIf (Value >= "0") AndAlso (Value <= "9") Then
                    OUT &= Text.Substring(index, 1)
                ElseIf Value = "_" OrElse Value = "-" OrElse Value = " " OrElse Value = "ö" OrElse Value = "ü" OrElse Value = "ä" OrElse Value = "Ö" OrElse Value = "Ü" OrElse Value = "Ä" OrElse Value = "ß" Then
                    OUT &= Text.Substring(index, 1)
                ElseIf Value = "." Then
                    If AllowPoints Then
                        OUT &= Text.Substring(index, 1)
                    ElseIf UnknownCharToSpace Then
                        OUT &= " "
                    End If
                ElseIf Value = "(" OrElse Value = ")" Then
                    If AllowBrackets Then
                        OUT &= Text.Substring(index, 1)
                    ElseIf UnknownCharToSpace Then
                        OUT &= " "
                    End If
                ElseIf UnknownCharToSpace Then
                    OUT &= " "
                End If
            Next
            ' Text made only of other characters gives an empty string when UnknownCharToSpace is
            ' False.
            Return OUT
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Converts a 'System.Drawing.Color' into an RGB text format.
    ''' </summary>
    ''' <param name="Farbe">The Color to be converted</param>
    ''' <returns>The text</returns>
    ''' <remarks></remarks>
    Public Shared Function toRGB(ByVal Farbe As System.Drawing.Color) As String
        Try
            ' Alpha is dropped: Color.FromArgb(255, 128, 0) gives "255,128,0", which toColor reads
            ' back.
            Return Farbe.R.ToString & "," & Farbe.G.ToString & "," & Farbe.B.ToString
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return "0,0,0"
        End Try
    End Function
    ''' <summary>
    ''' Converts an RGB text into a System.Drawing.Color
    ''' </summary>
    ''' <param name="RGB">The text</param>
    ''' <param name="Delimeter">determines what shall be the delimeter for the RGB-Text</param>
    ''' <returns>The color</returns>
    ''' <remarks></remarks>
    Public Shared Function toColor(ByVal RGB As String, Optional ByVal Delimeter As String = ",") As System.Drawing.Color
        Try
            Dim Farben() As String = Split(RGB, Delimeter)
            ' Exactly three parts are required; two or four give Black. Val reads the leading
            ' number of each part and yields 0 for text that is not a number, so "255,x,0" becomes
            ' 255, 0, 0. A component above 255 or below 0 makes FromArgb throw, which also returns
            ' Black. Alpha is always 255.
            If UBound(Farben) = 2 Then
                Return System.Drawing.Color.FromArgb(Val(Farben(0)), Val(Farben(1)), Val(Farben(2)))
            Else
                Return System.Drawing.Color.Black
            End If
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return System.Drawing.Color.Black
        End Try
    End Function
    ''' <summary>
    ''' Returns the weekday of an OLE Automation date
    ''' </summary>
    ''' <param name="Datum">Date in OLE Automation format</param>
    ''' <param name="Kurz">Determine whether or not a two-character abbreviation is sufficient, i. e. instead of 'Freitag' 'Fr'</param>
    ''' <returns>The weeks day</returns>
    ''' <remarks></remarks>
    Public Shared Function getWeekday(ByVal Datum As Double, Optional ByVal Kurz As Boolean = False) As String
        Try
            If Kurz Then
                ' Date drops the fraction that an OLE date holds as time of day. With Sunday as
                ' first day, Weekday returns 1 for Sunday to 7 for Saturday. OLE date 0 is 30
                ' December 1899 and gives "Sa". A value outside the supported OLE range throws and
                ' returns Nothing.
                Select Case Weekday(DateTime.FromOADate(Datum).Date, FirstDayOfWeek.Sunday)
                    Case 1
                        Return "So"
                    Case 2
                        Return "Mo"
                    Case 3
                        Return "Di"
                    Case 4
                        Return "Mi"
                    Case 5
                        Return "Do"
                    Case 6
                        Return "Fr"
                    Case 7
                        Return "Sa"
                    Case Else
                        Return Nothing
                End Select
            Else
                Select Case Weekday(DateTime.FromOADate(Datum).Date, FirstDayOfWeek.Sunday)
                    Case 1
                        Return "Sonntag"
                    Case 2
                        Return "Montag"
                    Case 3
                        Return "Dienstag"
                    Case 4
                        Return "Mittwoch"
                    Case 5
                        Return "Donnerstag"
                    Case 6
                        Return "Freitag"
                    Case 7
                        Return "Samstag"
                    Case Else
                        Return Nothing
                End Select
            End If
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the weekday of a date
    ''' </summary>
    ''' <param name="Datum">Date Object</param>
    ''' <param name="Kurz">Determine whether or not a two-character abbreviation is sufficient, i. e. instead of 'Freitag' 'Fr'</param>
    ''' <returns>The weeks day</returns>
    ''' <remarks></remarks>
    Public Shared Function getWeekday(ByVal Datum As Date, Optional ByVal Kurz As Boolean = False) As String
        Try
            If Kurz Then
                ' Same mapping as the overload for OLE dates; the time of day plays no part.
                Select Case Weekday(Datum, FirstDayOfWeek.Sunday)
                    Case 1
                        Return "So"
                    Case 2
                        Return "Mo"
                    Case 3
                        Return "Di"
                    Case 4
                        Return "Mi"
                    Case 5
                        Return "Do"
                    Case 6
                        Return "Fr"
                    Case 7
                        Return "Sa"
                    Case Else
                        Return Nothing
                End Select
            Else
                Select Case Weekday(Datum, FirstDayOfWeek.Sunday)
                    Case 1
                        Return "Sonntag"
                    Case 2
                        Return "Montag"
                    Case 3
                        Return "Dienstag"
                    Case 4
                        Return "Mittwoch"
                    Case 5
                        Return "Donnerstag"
                    Case 6
                        Return "Freitag"
                    Case 7
                        Return "Samstag"
                    Case Else
                        Return Nothing
                End Select
            End If
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Find the first date of a calendar week
    ''' </summary>
    ''' <param name="Kalenderwoche">Week number (from 1 to 53)</param>
    ''' <param name="Jahr">Year</param>
    ''' <returns>The date or 1.1.1900</returns>
    ''' <remarks></remarks>
    Public Shared Function DateOfWeek(ByVal Kalenderwoche As Integer, Optional ByVal Jahr As Integer = -1) As Date
        Dim z, week As Integer
        Dim d As Date
        Try
            If Jahr = -1 Then
                Jahr = Today.Year
            End If
            ' Day and month are both 01, so the parse gives 1 January whichever order the current
            ' culture uses for them.
            d = Date.Parse("01.01." & Jahr.ToString)
            ' The steps start at the year's first Thursday, which always lies in its week 1, and
            ' a week belongs to the year of its Thursday.
            d = DateAdd("d", (11 - Weekday(d, FirstDayOfWeek.Monday)) Mod 7, d)
            ' Stepping seven days from there lands in each following week once; 61 steps cover
            ' 427 days, and a week number never met falls through to 1.1.1900. Example:
            ' DateOfWeek(2, 2024) matches on the second step, Thursday 11 January 2024.
            For z = 0 To 60
                ' Monday as first day and the first four-day week is the same week rule KW and
                ' DBKW use, so their results agree.
                week = DatePart("ww", d, vbMonday, vbFirstFourDays)
                If week = Kalenderwoche Then
                    ' Weekday with Monday first runs from 1 for Monday to 7 for Sunday, so
                    ' subtracting one less steps back to that week's Monday. For week 1 that
                    ' Monday can lie in December of the previous year.
                    Return DateAdd("d", 0 - (Weekday(d, FirstDayOfWeek.Monday) - 1), d)
                End If
                d = d.AddDays(7)
            Next
            Return Date.Parse("01.01.1900")
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Date.Parse("01.01.1900")
        End Try
    End Function
    ''' <summary>
    ''' Converts a Date object into a calendar week
    ''' </summary>
    ''' <param name="Datum">Date-Objekt</param>
    ''' <param name="JahrZuerst">Determine whether or not the year is written first, followed by the two-digit week (i. e. '2006/05')</param>
    ''' <returns>The week</returns>
    ''' <remarks></remarks>
    Public Shared Function KW(ByVal Datum As Date, Optional ByVal JahrZuerst As Boolean = False) As String
        Try
            ' Year and week are those of the week's Thursday, so a week at the turn of the year
            ' names the year it belongs to: 1 January 2021 gives "2020/53".
            Datum = DateAdd("d", 4 - Weekday(Datum, FirstDayOfWeek.Monday), Datum)
            If JahrZuerst Then
                ' Only this branch pads the week to two digits: "2006/05" here, "5/2006" in the
                ' other branch.
                Return Datum.Year.ToString & "/" & Right("0" & DatePart("ww", Datum, vbMonday, vbFirstFourDays).ToString, 2)
            Else
                Return DatePart("ww", Datum, vbMonday, vbFirstFourDays).ToString & "/" & Datum.Year.ToString
            End If
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Converts a six-digit number into a calendar week
    ''' </summary>
    ''' <param name="Woche">First four digits the year, last two digits the week</param>
    ''' <param name="JahrZuerst">Determine whether or not the year is written first, followed by the two-digit week (i. e. '2006/05')</param>
    ''' <returns>The week</returns>
    ''' <remarks></remarks>
    Public Shared Function KW(ByVal Woche As String, Optional ByVal JahrZuerst As Boolean = False) As String
        Try
            ' Only exactly six characters are accepted, and the content is not checked for digits.
            ' "200605" gives "2006/05" or "05/2006"; the second form keeps the leading zero,
            ' unlike KW for a Date.
            If Not Woche Is Nothing AndAlso Woche.Length = 6 Then
                If JahrZuerst Then
                    Return Woche.Substring(0, 4) & "/" & Right("0" & Woche.Substring(4), 2)
                Else
                    Return Woche.Substring(4) & "/" & Woche.Substring(0, 4)
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Converts a Date object into a six-digit string
    ''' </summary>
    ''' <param name="Datum">Date-Objekt</param>
    ''' <returns>The six-digit string</returns>
    ''' <remarks></remarks>
    Public Shared Function DBKW(ByVal Datum As Date) As String
        Try
            ' This is the year followed by the two-digit week, the six-character format KW(String)
            ' expects: 15 January 2024 lies in week 3 and gives "202403". Both are taken from the
            ' week's Thursday, so 30 December 2024 gives "202501" and 1 January 2021 "202053".
            Datum = DateAdd("d", 4 - Weekday(Datum, FirstDayOfWeek.Monday), Datum)
            Return Datum.Year.ToString & Right("0" & DatePart("ww", Datum, vbMonday, vbFirstFourDays).ToString, 2)
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Creates a data type 'MySystem' containing almost all relevant systems information
    ''' </summary>
    ''' <returns>The data type 'MySystem'</returns>
    ''' <remarks></remarks>
    Public Shared Function getSystemInformation() As MySystem
        Dim index As Integer
        Dim myArgs As String()
        Dim MyEnvironmentVariable As System.Collections.DictionaryEntry

        Try
            Dim MyList As New ArrayList
            ' The function name is the return variable, and each field is set on it in place. On
            ' an exception the result is Nothing, which for this structure means every field
            ' empty, False or zero.
            getSystemInformation.UserInteractiveLogin = System.Environment.UserInteractive
            getSystemInformation.UserName = System.Environment.UserName

            getSystemInformation.Directory.Windows = System.Environment.SystemDirectory
            getSystemInformation.Directory.Current = System.Environment.CurrentDirectory

            ' Environment.Version is the version of the common language runtime, not of this
            ' program.
            getSystemInformation.Appliction.Version = System.Environment.Version.ToString
            ' WorkingSet is the physical memory mapped to this process, in bytes.
            getSystemInformation.Appliction.UsedBytes = System.Environment.WorkingSet

            myArgs = System.Environment.GetCommandLineArgs()
            MyList.Clear()
            For index = 0 To myArgs.Length - 1
                MyList.Add(myArgs(index))
            Next
            getSystemInformation.Appliction.CommandLineParameters = MyList

            getSystemInformation.Machine.Name = System.Environment.MachineName
            ' TickCount counts milliseconds since the system started; as an Int32 it turns
            ' negative after about 24.9 days of uptime.
            getSystemInformation.Machine.LifeTime = System.Environment.TickCount
            getSystemInformation.Machine.DomainName = System.Environment.UserDomainName

            MyList = New ArrayList
            For Each MyEnvironmentVariable In System.Environment.GetEnvironmentVariables
                MyList.Add(MyEnvironmentVariable.Key.ToString & "=" & MyEnvironmentVariable.Value.ToString)
            Next
            getSystemInformation.Machine.EnvironmentVariables = MyList

            getSystemInformation.OperationSystem.Platform = System.Environment.OSVersion.Platform.ToString

            ' Revision comes before Build in this string, the reverse of Version.ToString.
            getSystemInformation.OperationSystem.Version = System.Environment.OSVersion.Version.Major.ToString & "." & System.Environment.OSVersion.Version.Minor.ToString & "." & System.Environment.OSVersion.Version.Revision.ToString & "." & System.Environment.OSVersion.Version.Build.ToString

            ' A major version other than 3 to 5 sets GroupName to an empty string and leaves Name
            ' as Nothing; the Case Else of a known major copies GroupName into Name.
            Select Case System.Environment.OSVersion.Version.Major
                Case 3
                    getSystemInformation.OperationSystem.GroupName = "Windows NT 3.x"
                    Select Case System.Environment.OSVersion.Version.Minor
                        Case 51
                            getSystemInformation.OperationSystem.Name = "Windows NT 3.51"
                        Case Else
                            getSystemInformation.OperationSystem.Name = getSystemInformation.OperationSystem.GroupName
                    End Select
                Case 4
                    getSystemInformation.OperationSystem.GroupName = "Windows 9x, ME, NT 4"
                    Select Case System.Environment.OSVersion.Version.Minor
                        Case 0
                            getSystemInformation.OperationSystem.Name = "Windows 95"
                        Case 10
                            getSystemInformation.OperationSystem.Name = "Windows 98"
                        Case 90
                            getSystemInformation.OperationSystem.Name = "Windows ME"
                        Case Else
                            getSystemInformation.OperationSystem.Name = getSystemInformation.OperationSystem.GroupName
                    End Select
                Case 5
                    getSystemInformation.OperationSystem.GroupName = "Windows 2000, XP, .NET-Server"
                    Select Case System.Environment.OSVersion.Version.Minor
                        Case 0
                            getSystemInformation.OperationSystem.Name = "Windows 2000"
                        Case 1
                            getSystemInformation.OperationSystem.Name = "Windows XP"
                        Case 2
                            getSystemInformation.OperationSystem.Name = "Windows 2003"
                        Case Else
                            getSystemInformation.OperationSystem.Name = getSystemInformation.OperationSystem.GroupName
                    End Select
                Case Else
                    getSystemInformation.OperationSystem.GroupName = ""
            End Select

            MyList = Nothing
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Summarises name and version of the program
    ''' </summary>
    ''' <returns>The name and version of the program</returns>
    ''' <remarks></remarks>
    Public Shared Function getProductTitle() As String
        Try
            ' An exception returns an empty string without writing ERROR.LOG.
            Return System.Windows.Forms.Application.ProductName & " V" & System.Windows.Forms.Application.ProductVersion
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Returns all included numbers from a given string
    ''' </summary>
    ''' <param name="Text">The original string</param>
    ''' <param name="IncludeSigns">Determines whether or not the sign before numbers should be considered</param>
    ''' <returns>A string containing only numbers</returns>
    ''' <remarks></remarks>
    ''' <example>
    ''' Dim MyString as string = "abcdefg+0123456-7890"
    ''' Dim MyNumber as string = GetNumberic(MyString,True)
    ''' 'The string 'MyNumber' now contains "+0123456-7890"
    ''' </example>
    Public Shared Function GetNumberic(ByVal Text As String, Optional ByVal IncludeSigns As Boolean = False) As String
        Dim sb As StringBuilder
        Dim index As Integer
        Try
            ' Nothing gives an empty string here, while an exception gives Nothing.
            If Text Is Nothing Then Return String.Empty

            sb = New StringBuilder()

            For index = 0 To Text.Length - 1
                If IsNumeric(Text.Substring(index, 1)) Then
                    sb.Append(Text.Substring(index, 1))
                Else
                    ' Signs are kept wherever they stand, not only before a digit: "a-b" with
                    ' IncludeSigns gives "-".
                    If IncludeSigns Then
                        If Text.Substring(index, 1) = "-" OrElse Text.Substring(index, 1) = "+" Then
                            sb.Append(Text.Substring(index, 1))
                        End If
                    End If
                End If
            Next

            Return sb.ToString

        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Highlighting effect in VB 6.0 style for controls on child forms
    ''' </summary>
    ''' <param name="MyForm">The form that holds the control</param>
    ''' <param name="MyControl">The control to be highlighted</param>
    ''' <param name="MyEffect">The effect</param>
    ''' <param name="EnterColor">Color for effect 'Enter' (light orange in VB 6.0)</param>
    ''' <param name="FocusColor">Color for effect 'GotFocus' (deep orange in VB 6.0)</param>
    ''' <param name="LeaveColor">Color for effects 'Leave' and 'LostFocus' (normally white)</param>
    ''' <returns>True if the effect was applied, otherwise False. 'Enter' and 'Leave' do not change the active control.</returns>
    ''' <remarks></remarks>
    Public Shared Function Hover(ByRef MyForm As Form, ByRef MyControl As Control, ByVal MyEffect As HoverEffect, ByVal EnterColor As Color, ByVal FocusColor As Color, ByVal LeaveColor As Color) As Boolean
        Try
            ' Hover stays False when an exception is logged, so True means the colour was set.
            Hover = False
            Select Case MyEffect
                Case HoverEffect.Enter
                    ' The active control keeps its focus colour while the mouse enters or leaves
                    ' it; without this test, hovering over the focused field would replace
                    ' FocusColor. GotFocus and LostFocus always set the colour.
                    If MyForm.ActiveControl IsNot MyControl Then
                        MyControl.BackColor = EnterColor
                    End If
                Case HoverEffect.Leave
                    If MyForm.ActiveControl IsNot MyControl Then
                        MyControl.BackColor = LeaveColor
                    End If
                Case HoverEffect.GotFocus
                    MyControl.BackColor = FocusColor
                Case HoverEffect.LostFocus
                    MyControl.BackColor = LeaveColor
            End Select
            ' Refresh repaints at once instead of waiting for the next paint message.
            MyControl.Refresh()

            Return True
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
        End Try
    End Function
    ''' <summary>
    ''' Highlighting effect in VB 6.0 style for controls on child forms, with the default colors
    ''' </summary>
    ''' <param name="MyForm">The form that holds the control</param>
    ''' <param name="MyControl">The control to be highlighted</param>
    ''' <param name="MyEffect">The effect</param>
    ''' <returns>True if the effect was applied, otherwise False. 'Enter' and 'Leave' do not change the active control.</returns>
    ''' <remarks></remarks>
    Public Shared Function Hover(ByRef MyForm As Form, ByRef MyControl As Control, ByVal MyEffect As HoverEffect) As Boolean
        Try
            Dim EnterColor, FocusColor, LeaveColor As Color
            Hover = False
            ' Defaults for this overload: light orange for Enter, deep orange for GotFocus and
            ' white otherwise; the selection logic is the same as in the overload that takes
            ' colours.
            EnterColor = Color.FromArgb(255, 192, 128)
            FocusColor = Color.FromArgb(255, 128, 0)
            LeaveColor = Color.White

            Select Case MyEffect
                Case HoverEffect.Enter
                    If MyForm.ActiveControl IsNot MyControl Then
                        MyControl.BackColor = EnterColor
                    End If
                Case HoverEffect.Leave
                    If MyForm.ActiveControl IsNot MyControl Then
                        MyControl.BackColor = LeaveColor
                    End If
                Case HoverEffect.GotFocus
                    MyControl.BackColor = FocusColor
                Case HoverEffect.LostFocus
                    MyControl.BackColor = LeaveColor
            End Select
            MyControl.Refresh()

            Return True
        Catch ex As Exception
            FileIO.WriteErrorLog(ex, Nothing, True, "ERROR.LOG", False)
        End Try
    End Function
#End Region
End Class
