''' <summary>
''' One field of a DBFields list: name, value and the type that decides how the value is written
''' into the SQL text.
''' </summary>
Public Class DBFieldArray
    Public FieldName As String
    Public FieldValue As Object
    Public FieldType As DatenTyp

    Public Enum DatenTyp
        Text = 1
        [String] = Text
        ZahlINT = 2
        Numeric = ZahlINT
        ZahlDBL = 3
        Datum = 4
        TextMemo = 5
    End Enum
End Class
