' The start's CRM link (modStart.VerbindeCRM) from the ini section [CRM] that frmEinstellungen writes.
Public Class StartTests
    <Fact>
    Public Sub CrmLinkFollowsTheSettings()
        FileIO.INISWrite("CRM", "Versenden", False)
        VerbindeCRM()
        Assert.False(CRMVerbindung)
        Assert.Null(CRMConn)

        FileIO.INISWrite("CRM", "Versenden", True)
        FileIO.INISWrite("CRM", "ODBC-Name", "CRM")
        FileIO.INISWrite("CRM", "DatabaseUser", SqlUser)
        FileIO.INISWrite("CRM", "DatabasePassword", SqlPassword)
        VerbindeCRM()
        Assert.True(CRMVerbindung)
        Assert.Same(CRMConn, Database.DB)
        CRMConn.Open()
        Assert.Equal("CRM", CRMConn.Database)
        CRMConn.Close()
        FileIO.INISWrite("CRM", "Versenden", False)
    End Sub
End Class
