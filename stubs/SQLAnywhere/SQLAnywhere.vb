' Stand-in for the SQL Anywhere .NET provider (iAnywhere.Data.SQLAnywhere): the types that
' Universal4's Database class names. No SQL Anywhere server can be had here, so Open refuses.
Imports System.Data.Common

Public Enum SADbType
    [Integer] = 19
    VarChar = 36
End Enum

Public Class SAConnection
    Inherits DbConnection
    Private pConnectionString As String = String.Empty

    Public Sub New()
    End Sub

    Public Sub New(ByVal connectionString As String)
        pConnectionString = connectionString
    End Sub

    Public Overrides Property ConnectionString As String
        Get
            Return pConnectionString
        End Get
        Set(value As String)
            pConnectionString = value
        End Set
    End Property
    Public Overrides ReadOnly Property Database As String = String.Empty
    Public Overrides ReadOnly Property DataSource As String = String.Empty
    Public Overrides ReadOnly Property ServerVersion As String = String.Empty
    Public Overrides ReadOnly Property State As ConnectionState = ConnectionState.Closed

    ''' <summary>
    ''' Open always throws, whatever the connection string, where the provider's SAConnection opens
    ''' a session with a SQL Anywhere server; ChangeDatabase and BeginDbTransaction call it, so they
    ''' throw as well.
    ''' </summary>
    Public Overrides Sub Open()
        Throw New InvalidOperationException("SQL Anywhere is not available on this system: " & pConnectionString)
    End Sub

    Public Overrides Sub Close()
    End Sub

    Public Overrides Sub ChangeDatabase(databaseName As String)
        Open()
    End Sub

    Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
        Open()
        Return Nothing
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return New SACommand With {.Connection = Me}
    End Function
End Class

Public Class SACommand
    Inherits DbCommand
    Private ReadOnly pParameters As New SAParameterCollection

    Public Overrides Property CommandText As String
    Public Overrides Property CommandTimeout As Integer
    Public Overrides Property CommandType As CommandType
    Public Overrides Property DesignTimeVisible As Boolean
    Public Overrides Property UpdatedRowSource As UpdateRowSource
    Protected Overrides Property DbConnection As DbConnection
    Protected Overrides Property DbTransaction As DbTransaction
    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return pParameters
        End Get
    End Property

    Public Overrides Sub Cancel()
    End Sub

    Public Overrides Sub Prepare()
    End Sub

    ''' <summary>
    ''' All three Execute methods call Open on the command's connection, so they always throw, and a
    ''' command with no connection gives a NullReferenceException; the provider's commands instead
    ''' run on a connection the caller has already opened.
    ''' </summary>
    Public Overrides Function ExecuteNonQuery() As Integer
        DbConnection.Open()
        Return 0
    End Function

    Public Overrides Function ExecuteScalar() As Object
        DbConnection.Open()
        Return Nothing
    End Function

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return New SAParameter
    End Function

    Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
        DbConnection.Open()
        Return Nothing
    End Function
End Class

Public Class SAParameterCollection
    Inherits DbParameterCollection
    Private ReadOnly pList As New List(Of DbParameter)

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return pList.Count
        End Get
    End Property
    Public Overrides ReadOnly Property SyncRoot As Object = New Object

    Public Overrides Function Add(value As Object) As Integer
        pList.Add(DirectCast(value, DbParameter))
        Return pList.Count - 1
    End Function

    Public Overrides Sub AddRange(values As Array)
        For Each value In values
            Add(value)
        Next
    End Sub

    Public Overrides Sub Clear()
        pList.Clear()
    End Sub

    Public Overrides Function Contains(value As Object) As Boolean
        Return pList.Contains(DirectCast(value, DbParameter))
    End Function

    Public Overrides Function Contains(value As String) As Boolean
        Return IndexOf(value) >= 0
    End Function

    Public Overrides Sub CopyTo(array As Array, index As Integer)
        DirectCast(pList, ICollection).CopyTo(array, index)
    End Sub

    Public Overrides Function GetEnumerator() As IEnumerator
        Return pList.GetEnumerator()
    End Function

    Public Overrides Function IndexOf(value As Object) As Integer
        Return pList.IndexOf(DirectCast(value, DbParameter))
    End Function

    Public Overrides Function IndexOf(parameterName As String) As Integer
        Return pList.FindIndex(Function(p) p.ParameterName = parameterName)
    End Function

    Public Overrides Sub Insert(index As Integer, value As Object)
        pList.Insert(index, DirectCast(value, DbParameter))
    End Sub

    Public Overrides Sub Remove(value As Object)
        pList.Remove(DirectCast(value, DbParameter))
    End Sub

    Public Overrides Sub RemoveAt(index As Integer)
        pList.RemoveAt(index)
    End Sub

    Public Overrides Sub RemoveAt(parameterName As String)
        RemoveAt(IndexOf(parameterName))
    End Sub

    Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
        pList(index) = value
    End Sub

    Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
        pList(IndexOf(parameterName)) = value
    End Sub

    Protected Overrides Function GetParameter(index As Integer) As DbParameter
        Return pList(index)
    End Function

    Protected Overrides Function GetParameter(parameterName As String) As DbParameter
        Return pList(IndexOf(parameterName))
    End Function
End Class

Public Class SAParameter
    Inherits DbParameter

    Public Property SADbType As SADbType
    Public Overrides Property DbType As DbType
    Public Overrides Property Direction As ParameterDirection
    Public Overrides Property IsNullable As Boolean
    Public Overrides Property ParameterName As String
    Public Overrides Property Size As Integer
    Public Overrides Property SourceColumn As String
    Public Overrides Property SourceColumnNullMapping As Boolean
    Public Overrides Property Value As Object

    Public Overrides Sub ResetDbType()
        DbType = DbType.String
    End Sub
End Class

Public Class SADataAdapter
    Inherits DbDataAdapter
End Class
