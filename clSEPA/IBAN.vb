''' <summary>
''' Holds an IBAN as three text parts: a country code, two check digits and the remaining account
''' part (BBAN). It joins them back into the plain form or the print form. The parts come either
''' from splitting a complete IBAN string, or from a country code, an institution id and an account
''' number padded with zeros to the lengths the two lookup functions give for that country. GetIBAN
''' and GetIBANForPrint first recompute the check digits with the ISO 13616 mod-97 method.
''' ValidateIBAN runs the same letter conversion and chunked remainder on a given or stored IBAN.
''' Exceptions are logged through WriteErrLog instead of being thrown.
''' </summary>
Public Class IBAN
    ''' <summary>
    ''' NONE is the first member and so the default value. The length lookups keep it when
    ''' Laendercode matches no member, and their Select then yields 0.
    ''' </summary>
    Public Enum enLaendercode
        NONE
        BE
        BG
        DK
        DE
        EE
        FI
        FR
        GR
        GB
        IE
        ''' <summary>
        ''' IS is a reserved word in Visual Basic, so this member carries a leading underscore,
        ''' which the length lookups drop when they compare it with Laendercode.
        ''' </summary>
        _IS
        IT
        LV
        LI
        LT
        LU
        MT
        MC
        NL
        NO
        AT
        PL
        PT
        RO
        SE
        CH
        SK
        SI
        ES
        CZ
        HU
        CY
    End Enum

    Private pLaendercode As String
    Public Property Laendercode() As String
        Get
            Return pLaendercode
        End Get
        Set(ByVal value As String)
            pLaendercode = value
        End Set
    End Property ' Laendercode

    ''' <summary>
    ''' Check digits are kept as two characters of text. BerechnePrüfziffer overwrites them, so a
    ''' value set here or parsed from an IBAN is replaced on every GetIBAN or GetIBANForPrint call.
    ''' </summary>
    Private pPruefziffer As String
    Public Property Pruefziffer() As String
        Get
            Return pPruefziffer
        End Get
        Set(ByVal value As String)
            pPruefziffer = value
        End Set
    End Property ' Pruefziffer

    Private pBBAN As String
    Public Property BBAN() As String
        Get
            Return pBBAN
        End Get
        Set(ByVal value As String)
            pBBAN = value
        End Set
    End Property ' BBAN

    Public Sub New(ByVal xIBAN As String)
        Try
            ' A leading "IBAN" prefix, as produced by GetIBANForPrint, is removed before the
            ' split.
            If xIBAN.StartsWith("IBAN") Then xIBAN = xIBAN.Replace("IBAN", "")
            ' The split is by position only: characters 1-2 are the country, 3-4 the check digits
            ' and 5 onward the BBAN. Spaces or other separators are not removed here and end up in
            ' the parts.
            Laendercode = Left(xIBAN, 2)
            Pruefziffer = Mid(xIBAN, 3, 2)
            BBAN = Mid(xIBAN, 5)
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try
    End Sub
    Public Sub New(ByVal xLaendercode As String, ByVal IID As String, ByVal BAN As String)
        Try
            Laendercode = xLaendercode
            ' "00" stays as a placeholder until BerechnePrüfziffer computes the real digits.
            Pruefziffer = "00"
            ' Laendercode must already be set here because both length lookups match against it.
            ' For DE (8 and 10), IID "1234" and BAN "567" give "00001234" followed by
            ' "0000000567". PadLeft never shortens, so longer input stays as it is, and a country
            ' with length 0 gets no padding.
            BBAN = IID.PadLeft(GetIIDLaengeLand, "0") & OnlyAlphaNum(BAN).PadLeft(GetBANLaengeLand, "0").ToUpper
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try
    End Sub

    Public Function GetIBAN() As String
        Dim tmpIBAN As String = ""
        Try
            ' The check digits are recomputed from BBAN and Laendercode before joining. If that
            ' calculation fails they remain "00".
            BerechnePrüfziffer()
            tmpIBAN = Laendercode & Pruefziffer & BBAN
            Return tmpIBAN
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return tmpIBAN
        End Try
    End Function

    Public Function GetIBANForPrint() As String
        Dim ResultIBAN As String = ""
        Try
            BerechnePrüfziffer()
            Dim tmpIBAN As String = "IBAN" & Laendercode & Pruefziffer & BBAN
            For i As Integer = 1 To tmpIBAN.Length
                ' The "IBAN" prefix counts toward the groups. A space is added before a character
                ' when the non-space characters collected so far are a positive multiple of four,
                ' so "IBANDE12..." becomes "IBAN DE12 ..." and the last group may be shorter.
                If ResultIBAN.Replace(" ", "").Length Mod 4 = 0 And ResultIBAN.Length > 0 Then
                    ResultIBAN &= " " & Mid(tmpIBAN, i, 1)
                Else
                    ResultIBAN &= Mid(tmpIBAN, i, 1)
                End If
            Next
            Return ResultIBAN
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return ResultIBAN
        End Try
    End Function

    ''' <summary>
    ''' Gives the institution-id length for Laendercode, or for xLaendercode when one is passed. It
    ''' returns 0 when no Case assigns a length and -1 when an exception was logged.
    ''' </summary>
    Private Function GetIIDLaengeLand(Optional ByVal xLaendercode As enLaendercode = enLaendercode.NONE) As Integer
        Dim tmplengIID As Integer = 0
        Dim selenLaendercode As enLaendercode
        Try
            For Each myCode As enLaendercode In System.Enum.GetValues(GetType(enLaendercode))
                ' The first matching member wins. Without a match selenLaendercode stays NONE.
                If myCode.ToString.TrimStart("_"c) = Laendercode Then
                    selenLaendercode = myCode
                    Exit For
                End If
            Next

            ' An explicit argument overrides the code found from Laendercode.
            If Not xLaendercode = enLaendercode.NONE Then
                selenLaendercode = xLaendercode
            End If

            Select Case selenLaendercode

                Case enLaendercode.BE
                    tmplengIID = 3
                Case enLaendercode.BG
                    tmplengIID = 4
                Case enLaendercode.DK
                    tmplengIID = 4
                Case enLaendercode.DE
                    tmplengIID = 8
                Case enLaendercode.EE
                    tmplengIID = 2
                Case enLaendercode.FI
                    tmplengIID = 6
                Case enLaendercode.FR
                    tmplengIID = 5
                Case enLaendercode.GR
                    tmplengIID = 7
                Case enLaendercode.GB
                    tmplengIID = 4
                Case enLaendercode.IE
                    tmplengIID = 4
                Case enLaendercode._IS
                    tmplengIID = 4
                Case enLaendercode.IT
                Case enLaendercode.LV
                    tmplengIID = 4
                Case enLaendercode.LI
                    tmplengIID = 5
                Case enLaendercode.LT
                    tmplengIID = 5
                Case enLaendercode.LU
                    tmplengIID = 3
                Case enLaendercode.MT
                    tmplengIID = 4
                Case enLaendercode.MC
                    tmplengIID = 5
                Case enLaendercode.NL
                    tmplengIID = 4
                Case enLaendercode.NO
                    tmplengIID = 4
                Case enLaendercode.AT
                    tmplengIID = 5
                Case enLaendercode.PL
                    tmplengIID = 7
                Case enLaendercode.PT
                    tmplengIID = 8
                Case enLaendercode.RO
                    tmplengIID = 4
                Case enLaendercode.SE
                    tmplengIID = 3
                Case enLaendercode.CH
                    tmplengIID = 5
                Case enLaendercode.SK
                    tmplengIID = 4
                Case enLaendercode.SI
                    tmplengIID = 5
                Case enLaendercode.ES
                    tmplengIID = 4
                Case enLaendercode.CZ
                    tmplengIID = 4
                Case enLaendercode.HU
                    tmplengIID = 7
                Case enLaendercode.CY
                    tmplengIID = 3
            End Select
            Return tmplengIID
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Follows the same lookup pattern as GetIIDLaengeLand, but for the account-number length. The
    ''' two lengths together give the BBAN length the second constructor builds, for example 8 + 10
    ''' = 18 digits for DE.
    ''' </summary>
    Private Function GetBANLaengeLand(Optional ByVal xLaendercode As enLaendercode = enLaendercode.NONE) As Integer
        Dim tmpLengBAN As Integer = 0
        Dim selenLaendercode As enLaendercode
        Try
            For Each myCode As enLaendercode In System.Enum.GetValues(GetType(enLaendercode))
                If myCode.ToString.TrimStart("_"c) = Laendercode Then
                    selenLaendercode = myCode
                    Exit For
                End If
            Next

            If Not xLaendercode = enLaendercode.NONE Then
                selenLaendercode = xLaendercode
            End If

            Select Case selenLaendercode
                Case enLaendercode.BE
                    tmpLengBAN = 9
                Case enLaendercode.BG
                    tmpLengBAN = 8
                Case enLaendercode.DK
                    tmpLengBAN = 10
                Case enLaendercode.DE
                    tmpLengBAN = 10
                Case enLaendercode.EE
                    tmpLengBAN = 14
                Case enLaendercode.FI
                    tmpLengBAN = 7
                Case enLaendercode.FR
                    tmpLengBAN = 11
                Case enLaendercode.GR
                    tmpLengBAN = 16
                Case enLaendercode.GB
                    tmpLengBAN = 8
                Case enLaendercode.IE
                    tmpLengBAN = 10
                Case enLaendercode._IS
                    tmpLengBAN = 8
                Case enLaendercode.IT
                Case enLaendercode.LV
                    tmpLengBAN = 13
                Case enLaendercode.LI
                    tmpLengBAN = 12
                Case enLaendercode.LT
                    tmpLengBAN = 11
                Case enLaendercode.LU
                    tmpLengBAN = 13
                Case enLaendercode.MT
                    tmpLengBAN = 18
                Case enLaendercode.MC
                    tmpLengBAN = 11
                Case enLaendercode.NL
                    tmpLengBAN = 10
                Case enLaendercode.NO
                    tmpLengBAN = 7
                Case enLaendercode.AT
                    tmpLengBAN = 11
                Case enLaendercode.PL
                    tmpLengBAN = 16
                Case enLaendercode.PT
                    tmpLengBAN = 11
                Case enLaendercode.RO
                    tmpLengBAN = 16
                Case enLaendercode.SE
                    tmpLengBAN = 17
                Case enLaendercode.CH
                    tmpLengBAN = 12
                Case enLaendercode.SK
                    tmpLengBAN = 16
                Case enLaendercode.SI
                    tmpLengBAN = 8
                Case enLaendercode.ES
                    tmpLengBAN = 10
                Case enLaendercode.CZ
                    tmpLengBAN = 16
                Case enLaendercode.HU
                    tmpLengBAN = 16
                Case enLaendercode.CY
                    tmpLengBAN = 16
            End Select
            Return tmpLengBAN
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Builds BBAN + country + "00", replaces letters with numbers, takes the remainder modulo 97
    ''' and stores 98 minus that remainder as the check digits.
    ''' </summary>
    Private Sub BerechnePrüfziffer()
        ' "00" has to be set first because these placeholder digits are part of the number the
        ' remainder is taken from.
        Pruefziffer = "00"
        Try
            Dim tmpBBAN As String = BBAN & Laendercode & Pruefziffer

            ' Each member name of the conversion enum found in the text is replaced by that
            ' member's numeric value. The string must end up purely numeric, otherwise CDec
            ' throws, the exception is logged and the digits stay "00".
            For Each xKey As sharedFunctions.enKonversionsTabelle In System.Enum.GetValues(GetType(sharedFunctions.enKonversionsTabelle))
                tmpBBAN = Replace(tmpBBAN, xKey.ToString, xKey)
            Next

            Dim tmpZahl As String = ""
            Dim tmpRest As String = ""

            ' Computes the remainder piece by piece: the previous remainder is put in front and
            ' the first nine digits are reduced modulo 97. For "1234567890", 123456789 mod 97 =
            ' 39, then "390" mod 97 = 2, the same as the whole number mod 97.
            Do While tmpBBAN.Length > 0
                tmpBBAN = tmpRest & tmpBBAN
                tmpZahl = Left(tmpBBAN, 9)
                tmpRest = CDec(tmpZahl) Mod 97
                tmpBBAN = Mid(tmpBBAN, 10)
            Loop

            ' tmpRest is text and is converted implicitly for the subtraction. A remainder of 2
            ' gives "96", and a remainder of 95 gives "3", which is padded to "03".
            tmpRest = 98 - tmpRest
            Pruefziffer = tmpRest.PadLeft(2, "0")
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the IBAN, given or assembled from the stored parts, leaves remainder 1
    ''' modulo 97. Stored check digits are used as they are, without recomputing. Any exception,
    ''' such as a character CDec cannot convert, yields False.
    ''' </summary>
    Public Function ValidateIBAN(Optional ByVal xIBAN As String = "") As Boolean
        Dim tmpResult As Boolean = False
        Try
            ' Passing Nothing explicitly makes .Length throw, so the result is False.
            If xIBAN.Length = 0 Then
                xIBAN = Laendercode & Pruefziffer & BBAN
            End If

            ' Moves the country code and check digits behind the BBAN, so "DE12ABC" becomes
            ' "ABCDE12" before the letters are converted.
            xIBAN = Mid(xIBAN, 5) & Left(xIBAN, 4)

            For Each xKey As sharedFunctions.enKonversionsTabelle In System.Enum.GetValues(GetType(sharedFunctions.enKonversionsTabelle))
                xIBAN = Replace(xIBAN, xKey.ToString, xKey)
            Next

            Dim xZahl As String = ""
            Dim xRest As String = ""

            ' This is the same chunked remainder as in BerechnePrüfziffer. Digits computed as 98
            ' minus r make the rearranged number leave exactly 1.
            Do While xIBAN.Length > 0
                xIBAN = xRest & xIBAN
                xZahl = Left(xIBAN, 9)
                xRest = CDec(xZahl) Mod 97
                xIBAN = Mid(xIBAN, 10)
            Loop

            If CDec(xRest) = 1 Then tmpResult = True
            Return tmpResult

        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return tmpResult
        End Try
    End Function
End Class ' IBAN
