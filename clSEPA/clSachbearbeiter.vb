''' <summary>
''' Contact data for the clerk named on an advice. The text fields start empty rather than Nothing,
''' and Firma stays at -1 until it is set.
''' </summary>
Public Class clSachbearbeiter
    ''' <summary>
    ''' The getter returns this field as stored, so a caller sees -1 until Firma is assigned and has
    ''' to test for -1 itself.
    ''' </summary>
    Private pFirma As Integer = -1
    Private pAnrede As String = String.Empty
    Private pNachname As String = String.Empty
    Private pTelefonnummer As String = String.Empty
    Private pFaxnummer As String = String.Empty
    Private pEMail As String = String.Empty
    ''' <summary>
    ''' The setter accepts any Integer without a range check, including negative values and -1
    ''' itself.
    ''' </summary>
    Public Property Firma As Integer
        Get
            Return pFirma
        End Get
        Set(value As Integer)
            pFirma = value
        End Set
    End Property
    ''' <summary>
    ''' Each string setter stores the value exactly as given, so assigning Nothing replaces the
    ''' empty default and the getter then returns Nothing.
    ''' </summary>
    Public Property Anrede As String
        Get
            Return pAnrede
        End Get
        Set(value As String)
            pAnrede = value
        End Set
    End Property
    Public Property Nachname As String
        Get
            Return pNachname
        End Get
        Set(value As String)
            pNachname = value
        End Set
    End Property
    Public Property Telefonnummer As String
        Get
            Return pTelefonnummer
        End Get
        Set(value As String)
            pTelefonnummer = value
        End Set
    End Property
    Public Property Faxnummer As String
        Get
            Return pFaxnummer
        End Get
        Set(value As String)
            pFaxnummer = value
        End Set
    End Property
    ''' <summary>
    ''' The address is kept as plain text, and no format is checked here.
    ''' </summary>
    Public Property EMail As String
        Get
            Return pEMail
        End Get
        Set(value As String)
            pEMail = value
        End Set
    End Property
End Class
