Public Class LibraryTests
    <Fact>
    Public Sub CreditorIdentifierIsChecked()
        Dim ci As New clSEPA.CreditorIdentifier
        Assert.True(ci.ValidateCI("DE98ZZZ09999999999"))
        Assert.False(ci.ValidateCI("DE97ZZZ09999999999"))
    End Sub
End Class
