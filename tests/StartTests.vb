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

    <Fact>
    Public Sub DatabaseDialogSavesThePasswordProtectedAndOnlyThenGoesOn()
        ' Under the test host the ini file is named after the library that writes it.
        Dim ini = Path.Combine(Application.StartupPath, "Universal4.ini")
        FileIO.INISWrite("SQL", "DatabaseUser", SqlUser)
        Dim f As New frmDatabase
        f.txtDatenbankpasswort.Text = "geheim2026"
        ' An ini file that cannot be written keeps the dialog open.
        Using New FileStream(ini, FileMode.Open, FileAccess.Read, FileShare.None)
            Assert.Equal("Speichern fehlgeschlagen", WithDialogsClosed(Sub() CallPrivate(f, "btnWeiter_Click", f, EventArgs.Empty)).Last)
        End Using
        Assert.NotEqual(DialogResult.OK, f.DialogResult)
        Assert.Empty(WithDialogsClosed(Sub() CallPrivate(f, "btnWeiter_Click", f, EventArgs.Empty)))
        Assert.Equal(DialogResult.OK, f.DialogResult)
        Assert.DoesNotContain("geheim2026", File.ReadAllText(ini))
        Assert.Equal("geheim2026", New frmDatabase().txtDatenbankpasswort.Text)
    End Sub
End Class
