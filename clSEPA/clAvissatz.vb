''' <summary>
''' Plain data holder for one invoice entry: number, date and customer number as text, plus three
''' Decimal amounts.
''' </summary>
Public Class clAvissatz
    Public Property Rechnungsnummer As String
    Public Property Rechnungsdatum As String
    Public Property Kundennummer As String
    Public Property Netto_Betrag As Decimal
    Public Property Brutto_Betrag As Decimal
    Public Property Skonto_Betrag As Decimal
End Class
