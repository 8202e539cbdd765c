''' <summary>
''' Holds one payment advice: an advice number, the recipient's customer number, name and address,
''' the sender's name and address, a clSachbearbeiter object and a list of clAvissatz entries. Each
''' property reads or replaces its backing field with no checks or copying, so callers share the
''' returned address, clSachbearbeiter and list objects, and changes made through them show in the
''' advice. The name and number text fields start empty, but Avisnummer stays Nothing until it is
''' set. The addresses, the clSachbearbeiter and the list start as new objects, so a fresh instance
''' can be filled without creating them first.
''' </summary>
Public Class clZahlungsavis
    Private pAvisnummer As String
    Private pEmpfänger_KdNr As String = String.Empty
    Private pEmpfänger_Name As String = String.Empty
    Private pEmpfänger_Adresse As New clPstlAdr

    Private pSender_Name As String = String.Empty
    Private pSender_Adresse As New clPstlAdr

    Private pSachbearbeiter As New clSachbearbeiter
    Private pAvissätze As New List(Of clAvissatz)
    Public Property Avisnummer As String
        Get
            Return pAvisnummer
        End Get
        Set(value As String)
            pAvisnummer = value
        End Set
    End Property
    Public Property Empfänger_KdNr As String
        Get
            Return pEmpfänger_KdNr
        End Get
        Set(value As String)
            pEmpfänger_KdNr = value
        End Set
    End Property
    Public Property Empfänger_Name As String
        Get
            Return pEmpfänger_Name
        End Get
        Set(value As String)
            pEmpfänger_Name = value
        End Set
    End Property
    Public Property Empfänger_Adresse As clPstlAdr
        Get
            Return pEmpfänger_Adresse
        End Get
        Set(value As clPstlAdr)
            pEmpfänger_Adresse = value
        End Set
    End Property
    Public Property Sender_Name As String
        Get
            Return pSender_Name
        End Get
        Set(value As String)
            pSender_Name = value
        End Set
    End Property
    Public Property Sender_Adresse As clPstlAdr
        Get
            Return pSender_Adresse
        End Get
        Set(value As clPstlAdr)
            pSender_Adresse = value
        End Set
    End Property
    Public Property Sachbearbeiter As clSachbearbeiter
        Get
            Return pSachbearbeiter
        End Get
        Set(value As clSachbearbeiter)
            pSachbearbeiter = value
        End Set
    End Property
    Public Property Avissätze As List(Of clAvissatz)
        Get
            Return pAvissätze
        End Get
        Set(value As List(Of clAvissatz))
            pAvissätze = value
        End Set
    End Property
End Class
