' Stand-in for System.Data.OleDb, which Mono does not have (its OleDb objects throw, and their
' finalizer then ends the process). Linked as source, so these classes win over the framework's.
' The connection string's Provider decides who does the work:
'   Microsoft.Jet.OLEDB.4.0: the Data Source file is a SQLite database (Mono.Data.Sqlite). Jet's
'     #date# literals become ISO text and "INT IDENTITY(1,1)" becomes SQLite's auto-numbered INTEGER key.
'   SQLOLEDB: System.Data.SqlClient with the same server, catalog, user and password.
'   any other provider: Open refuses.
' OleDb's positional "?" parameters are handed on as @p1, @p2, ... in their order.
Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Only these members of OleDb's enum exist here, and they keep OleDb's numeric values.
    ''' </summary>
    Public Enum OleDbType
        SmallInt = 2
        [Integer] = 3
        [Double] = 5
        [Boolean] = 11
        IUnknown = 13
        TinyInt = 16
        BigInt = 20
        [Char] = 129
        WChar = 130
        DBTimeStamp = 135
        VarChar = 200
        LongVarChar = 201
    End Enum

    Public Class OleDbConnection
        Inherits Common.DbConnection

        Private pConnectionString As String = ""
        Friend Inner As Common.DbConnection
        Friend IsJet As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            pConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return pConnectionString
            End Get
            Set(ByVal value As String)
                pConnectionString = value
                ' Setting it while open drops the live inner connection without closing it,
                ' whereas OleDb throws InvalidOperationException.
                Inner = Nothing
            End Set
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(Inner Is Nothing, ConnectionState.Closed, Inner.State)
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return If(Inner Is Nothing, "", Inner.Database)
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return If(Inner Is Nothing, "", Inner.DataSource)
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' With no inner connection this throws NullReferenceException, whereas OleDb
                ' throws InvalidOperationException on a closed connection.
                Return Inner.ServerVersion
            End Get
        End Property

        Public Overrides Sub Open()
            If Inner Is Nothing Then Inner = MakeInner()
            Inner.Open()
        End Sub

        Public Overrides Sub Close()
            If Inner IsNot Nothing Then Inner.Close()
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Inner.ChangeDatabase(databaseName)
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As Common.DbTransaction
            If State <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is not open.")
            Return New OleDbTransaction(Me, If(isolationLevel = IsolationLevel.Unspecified, Inner.BeginTransaction(), Inner.BeginTransaction(isolationLevel)))
        End Function

        Protected Overrides Function CreateDbCommand() As Common.DbCommand
            Return New OleDbCommand With {.Connection = Me}
        End Function

        ''' <summary>The schema collections Universal4 reads: "Columns" of a table ({catalog, schema, table}) and
        ''' "Tables" of a type ({catalog, schema, table, "TABLE"|"VIEW"}), Jet's from the SQLite file, SQLOLEDB's
        ''' from the server's INFORMATION_SCHEMA. DATA_TYPE is the OleDbType the real provider reports; DATE_CREATED stays
        ''' empty (neither SQLite nor INFORMATION_SCHEMA keeps it).</summary>
        Public Overrides Function GetSchema(ByVal collectionName As String, ByVal restrictionValues() As String) As DataTable
            ' Any collection name other than Columns is read as Tables, and the restriction array
            ' must reach the index used (2 or 3). OleDb rejects unknown names and treats shorter
            ' or null restrictions as no filter.
            Dim columns As Boolean = collectionName = "Columns", t As New DataTable(collectionName)
            Using cmd As Common.DbCommand = Inner.CreateCommand()
                Dim p As Common.DbParameter = cmd.CreateParameter()
                p.ParameterName = "@r"
                p.Value = If(columns, restrictionValues(2), If(IsJet, restrictionValues(3).ToLower(), If(restrictionValues(3) = "TABLE", "BASE TABLE", restrictionValues(3))))
                cmd.Parameters.Add(p)
                If columns Then
                    cmd.CommandText = If(IsJet, "SELECT name, type, NULLIF(CAST(substr(type, instr(type, '(') + 1) AS INTEGER), 0), CASE ""notnull"" WHEN 0 THEN 'YES' ELSE 'NO' END FROM pragma_table_info(@r)",
                                         "SELECT COLUMN_NAME, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, IS_NULLABLE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @r ORDER BY ORDINAL_POSITION")
                    t.Columns.Add("COLUMN_NAME")
                    t.Columns.Add("COLUMN_FLAGS", GetType(Integer))
                    t.Columns.Add("IS_NULLABLE", GetType(Boolean))
                    t.Columns.Add("DATA_TYPE", GetType(Integer))
                    t.Columns.Add("CHARACTER_MAXIMUM_LENGTH", GetType(Long))
                Else
                    cmd.CommandText = If(IsJet, "SELECT name FROM sqlite_master WHERE type = @r", "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = @r")
                    t.Columns.Add("TABLE_NAME")
                    t.Columns.Add("TABLE_TYPE")
                    t.Columns.Add("DATE_CREATED", GetType(Date))
                End If
                Using r As Common.DbDataReader = cmd.ExecuteReader()
                    While r.Read()
                        If columns Then
                            Dim nullable As Boolean = CStr(r(3)) = "YES"
                            t.Rows.Add(r(0), If(nullable, &H20, 0), nullable, CInt(ColumnType(CStr(r(1)), IsJet)), r(2))
                        Else
                            t.Rows.Add(r(0), restrictionValues(3))
                        End If
                    End While
                End Using
            End Using
            Return t
        End Function

        ' The OleDbType of a column's type name (as declared in the SQLite file, or SQL Server's DATA_TYPE): Jet reports
        ' text and memo columns as WChar, SQLOLEDB char/varchar/text as Char and nchar/nvarchar/ntext as WChar.
        Private Shared Function ColumnType(ByVal name As String, ByVal jet As Boolean) As OleDbType
            Select Case Text.RegularExpressions.Regex.Match(name.ToUpper(), "BIGINT|SMALLINT|INT|LONG\b|CHAR|TEXT|MEMO|DATE|TIME|BIT|FLOAT|DOUBLE|REAL|SINGLE|DEC|NUM").Value
                Case "BIGINT" : Return OleDbType.BigInt
                Case "SMALLINT" : Return OleDbType.SmallInt
                Case "INT", "LONG" : Return OleDbType.Integer
                Case "CHAR", "TEXT", "MEMO" : Return If(jet OrElse name.StartsWith("N", StringComparison.OrdinalIgnoreCase), OleDbType.WChar, OleDbType.Char)
                Case "DATE", "TIME" : Return OleDbType.DBTimeStamp
                Case "BIT" : Return OleDbType.Boolean
                Case "" : Return OleDbType.IUnknown
                ' Decimal, numeric and single-precision types all land here as Double, whereas the
                ' real providers report their own types.
                Case Else : Return OleDbType.Double
            End Select
        End Function

        Private Function MakeInner() As Common.DbConnection
            Dim b As New Common.DbConnectionStringBuilder With {.ConnectionString = pConnectionString}
            Dim provider As String = Value(b, "Provider")
            If provider.StartsWith("Microsoft.Jet.OLEDB", StringComparison.OrdinalIgnoreCase) Then
                Dim file As String = Value(b, "Data Source").Replace("\"c, IO.Path.DirectorySeparatorChar)
                ' OleDb's Jet provider reports a missing file as OleDbException, not as
                ' FileNotFoundException.
                If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("Could not find file '" & file & "'.", file)
                IsJet = True
                Return New Global.Mono.Data.Sqlite.SqliteConnection("Data Source=" & file)
            ElseIf provider.StartsWith("SQLOLEDB", StringComparison.OrdinalIgnoreCase) Then
                Dim s As New SqlClient.SqlConnectionStringBuilder With {.DataSource = Value(b, "Data Source", "Server"), .InitialCatalog = Value(b, "Initial Catalog", "Database")}
                If Value(b, "Integrated Security") <> "" Then
                    s.IntegratedSecurity = True
                Else
                    s.UserID = Value(b, "User ID", "UID")
                    s.Password = Value(b, "Password", "PWD")
                End If
                IsJet = False
                Return New SqlClient.SqlConnection(s.ConnectionString)
            End If
            Throw New NotSupportedException("OleDb provider '" & provider & "' is not available here (only Microsoft.Jet.OLEDB.4.0 and SQLOLEDB are).")
        End Function

        Private Shared Function Value(ByVal b As Common.DbConnectionStringBuilder, ByVal ParamArray keys() As String) As String
            Dim v As Object = Nothing
            For Each k As String In keys
                If b.TryGetValue(k, v) Then Return CStr(v).Trim()
            Next
            Return ""
        End Function
    End Class

    Public Class OleDbTransaction
        Inherits Common.DbTransaction

        Private ReadOnly pConnection As OleDbConnection
        Friend ReadOnly Inner As Common.DbTransaction

        Friend Sub New(ByVal connection As OleDbConnection, ByVal inner As Common.DbTransaction)
            pConnection = connection
            Me.Inner = inner
        End Sub

        Protected Overrides ReadOnly Property DbConnection As Common.DbConnection
            Get
                Return pConnection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return Inner.IsolationLevel
            End Get
        End Property

        Public Overrides Sub Commit()
            Inner.Commit()
        End Sub

        Public Overrides Sub Rollback()
            Inner.Rollback()
        End Sub

        ' A transaction that was neither committed nor rolled back ends here, as with OleDb.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class OleDbCommand
        Inherits Common.DbCommand

        Private ReadOnly pParameters As New OleDbParameterCollection

        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource
        Protected Overrides Property DbConnection As Common.DbConnection
        Protected Overrides Property DbTransaction As Common.DbTransaction

        Protected Overrides ReadOnly Property DbParameterCollection As Common.DbParameterCollection
            Get
                Return pParameters
            End Get
        End Property

        ''' <summary>
        ''' Cancel and Prepare do nothing here; OleDb's versions try to stop a running command and
        ''' to prepare it on the data source.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As Common.DbParameter
            Return New OleDbParameter
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using cmd As Common.DbCommand = MakeInner()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using cmd As Common.DbCommand = MakeInner()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As Common.DbDataReader
            Return MakeInner().ExecuteReader(behavior)
        End Function

        ' The same statement for the provider behind the connection.
        Private Function MakeInner() As Common.DbCommand
            Dim con As OleDbConnection = DirectCast(Connection, OleDbConnection)
            If con Is Nothing OrElse con.State <> ConnectionState.Open Then Throw New InvalidOperationException("The command needs an open connection.")
            Dim sql As String = CommandText
            If con.IsJet Then sql = Text.RegularExpressions.Regex.Replace(sql, "\w*INT\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", "INTEGER", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim n As Integer = 0
            sql = Text.RegularExpressions.Regex.Replace(sql, "'[^']*'|\[[^\]]*\]|#[\d/ :]+#|\?",
                Function(m)
                    If m.Value = "?" Then
                        n += 1
                        Return "@p" & n
                    ElseIf m.Value.StartsWith("#") Then
                        ' A date literal outside these four layouts throws FormatException here,
                        ' whereas Jet accepts more forms, such as AM/PM times.
                        Return "'" & Date.ParseExact(m.Value, {"#yyyy/M/d#", "#yyyy/M/d H:mm:ss#", "#M/d/yyyy#", "#M/d/yyyy H:mm:ss#"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None).ToString("yyyy-MM-dd HH:mm:ss") & "'"
                    End If
                    Return m.Value
                End Function)
            Dim cmd As Common.DbCommand = con.Inner.CreateCommand()
            cmd.CommandText = sql
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandType = CommandType
            If Transaction IsNot Nothing Then cmd.Transaction = DirectCast(Transaction, OleDbTransaction).Inner
            For i As Integer = 0 To pParameters.Count - 1
                Dim p As OleDbParameter = DirectCast(pParameters(i), OleDbParameter)
                Dim q As Common.DbParameter = cmd.CreateParameter()
                q.ParameterName = "@p" & (i + 1)
                If p.pDbType.HasValue Then q.DbType = p.pDbType.Value
                If p.Size > 0 Then q.Size = p.Size
                q.Value = If(p.Value, DBNull.Value)
                cmd.Parameters.Add(q)
            Next
            Return cmd
        End Function
    End Class

    ''' <summary>
    ''' Only the base class's members exist here; OleDb's constructors that take a select command or
    ''' its text, and its typed command properties, are absent.
    ''' </summary>
    Public Class OleDbDataAdapter
        Inherits Common.DbDataAdapter
    End Class

    Public Class OleDbParameter
        Inherits Common.DbParameter

        Friend pDbType As Data.DbType?

        Public Overrides Property DbType As Data.DbType
            Get
                ' Until it is set, this reads Object whatever Value holds, whereas OleDb infers
                ' the type from Value.
                Return If(pDbType, Data.DbType.Object)
            End Get
            Set(ByVal value As Data.DbType)
                pDbType = value
            End Set
        End Property

        ''' <summary>
        ''' Write-only here, and setting DbType does not change it; in OleDb it is readable and the
        ''' two properties stay in step.
        ''' </summary>
        Public WriteOnly Property OleDbType As OleDbType
            Set(ByVal value As OleDbType)
                Select Case value
                    Case OleDb.OleDbType.SmallInt : DbType = Data.DbType.Int16
                    Case OleDb.OleDbType.Integer : DbType = Data.DbType.Int32
                    Case OleDb.OleDbType.BigInt : DbType = Data.DbType.Int64
                    Case OleDb.OleDbType.TinyInt : DbType = Data.DbType.SByte
                    Case OleDb.OleDbType.Double : DbType = Data.DbType.Double
                    Case OleDb.OleDbType.Boolean : DbType = Data.DbType.Boolean
                    Case OleDb.OleDbType.DBTimeStamp : DbType = Data.DbType.DateTime
                    Case OleDb.OleDbType.VarChar, OleDb.OleDbType.LongVarChar, OleDb.OleDbType.Char : DbType = Data.DbType.AnsiString
                    Case OleDb.OleDbType.WChar : DbType = Data.DbType.String
                    Case Else : DbType = Data.DbType.Object
                End Select
            End Set
        End Property

        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object
        ' The collection that holds it: as with OleDb, a parameter belongs to one command at a time.
        Friend Parent As OleDbParameterCollection

        Public Overrides Sub ResetDbType()
            pDbType = Nothing
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits Common.DbParameterCollection

        Private ReadOnly L As New Collections.Generic.List(Of Common.DbParameter)

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return L.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return L
            End Get
        End Property

        Public Overrides Function Add(ByVal value As Object) As Integer
            If DirectCast(value, OleDbParameter).Parent IsNot Nothing Then Throw New ArgumentException("The OleDbParameter is already contained by another OleDbParameterCollection.")
            DirectCast(value, OleDbParameter).Parent = Me
            L.Add(DirectCast(value, Common.DbParameter))
            Return L.Count - 1
        End Function

        Public Overrides Sub AddRange(ByVal values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            L.ForEach(Sub(p) DirectCast(p, OleDbParameter).Parent = Nothing)
            L.Clear()
        End Sub

        Public Overrides Function Contains(ByVal value As Object) As Boolean
            Return L.Contains(TryCast(value, Common.DbParameter))
        End Function

        Public Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            CType(L, Collections.ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As Collections.IEnumerator
            Return L.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(ByVal index As Integer) As Common.DbParameter
            Return L(index)
        End Function

        Protected Overrides Function GetParameter(ByVal parameterName As String) As Common.DbParameter
            ' A missing name gives ArgumentOutOfRangeException from the list, whereas OleDb throws
            ' IndexOutOfRangeException.
            Return L(IndexOf(parameterName))
        End Function

        Public Overrides Function IndexOf(ByVal value As Object) As Integer
            Return L.IndexOf(TryCast(value, Common.DbParameter))
        End Function

        Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
            Return L.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' Insert, Remove, RemoveAt and SetParameter leave Parent untouched, so a removed parameter
        ''' still cannot be added to another collection; OleDb updates ownership on each.
        ''' </summary>
        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            L.Insert(index, DirectCast(value, Common.DbParameter))
        End Sub

        Public Overrides Sub Remove(ByVal value As Object)
            L.Remove(DirectCast(value, Common.DbParameter))
        End Sub

        Public Overrides Sub RemoveAt(ByVal index As Integer)
            L.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(ByVal parameterName As String)
            L.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As Common.DbParameter)
            L(index) = value
        End Sub

        Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As Common.DbParameter)
            L(IndexOf(parameterName)) = value
        End Sub
    End Class

End Namespace
