' Holds class-level state for frmUmstellung: three database connection fields and one integer,
' none assigned in these lines.
Imports System.Data.Odbc
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Imports SELDARIO_Database4
Imports clSEPA

Partial Public Class frmUmstellung
    ''' <summary>
    ''' Each field is typed as the IDbConnection interface, so any ADO.NET provider's connection can
    ''' be stored.
    ''' </summary>
    Private dbFIBU As System.Data.IDbConnection
    Private dbWWS As System.Data.IDbConnection
    Private dbBIC As System.Data.IDbConnection
    Private FIBUFIRMA As Integer

End Class
