''' <summary>
''' SEPA creditor identifier (Gläubiger-ID), e.g. DE98ZZZ09999999999: country code, two check
''' digits, a three-character business code and the national identifier.
''' </summary>
Public Class CreditorIdentifier
    ''' <summary>
    ''' ISO 7064 MOD 97-10 as for an IBAN, over country code, check digits and national
    ''' identifier; the business code (positions 5 to 7) is not part of the check.
    ''' </summary>
    Public Function ValidateCI(ByVal Id As String) As Boolean
        If Id Is Nothing OrElse Id.Length < 8 Then Return False
        Return New IBAN(Id).ValidateIBAN(Left(Id, 4).ToUpper & Mid(Id, 8).ToUpper)
    End Function
End Class
