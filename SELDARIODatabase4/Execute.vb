''' <summary>
''' Reads through Universal4's shared connection Database.DB.
''' </summary>
Public Class ExecuteSelect
    ''' <summary>
    ''' Next free numeric ID of the table: the highest IDField value plus 1.
    ''' </summary>
    Public Shared Function GetNewID(ByVal TableName As String, ByVal IDField As String) As Integer
        Return Universal4.Database.NewID(TableName, IDField)
    End Function

    Public Shared Function FillTable(ByRef Table As DataTable, ByVal SQL As String, ByVal AutoCloseConnection As Boolean) As Boolean
        Return Universal4.Database.DBSRead(Table, SQL, Nothing, False, AutoCloseConnection)
    End Function
End Class

''' <summary>
''' Runs statements on a given SQL Server connection.
''' </summary>
Public Class Execute
    ''' <summary>
    ''' Runs the SQL and returns the first column of the first row, e.g. the new ID of
    ''' "INSERT ...; SELECT SCOPE_IDENTITY()".
    ''' </summary>
    Public Shared Function ExecuteScalar(ByVal Connection As SqlConnection, ByVal SQL As String, ByVal CloseConnection As Boolean) As Object
        If Connection.State <> ConnectionState.Open Then Connection.Open()
        Try
            Return New SqlCommand(SQL, Connection).ExecuteScalar()
        Finally
            If CloseConnection Then Connection.Close()
        End Try
    End Function
End Class
