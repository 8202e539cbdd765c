' Stands in for Microsoft SQL Server: a small TDS 7.4 server on 127.0.0.1 that answers PRELOGIN
' (no encryption), LOGIN7, SQL batches, sp_executesql calls (commands with parameters), transaction-
' manager requests and attention, and runs each statement on MariaDB (session sql_mode MSSQL, no
' backslash escapes) through MySqlConnector, after the few rewrites the program's own T-SQL needs.
' The TDS login is handed on as the MariaDB login.
' Settings: port as first argument or SQLSERVER_PORT (default 1433); MARIADB_HOST (127.0.0.1), MARIADB_PORT (3306).
Public Module TdsServer
    Sub Main(args As String())
        ' Only the loopback address is bound, so only clients on this machine can connect, whereas
        ' SQL Server can take connections from the network.
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(If(args.Length > 0, args(0), Setting("SQLSERVER_PORT", "1433"))))
        listener.Start()
        Console.WriteLine("TDS server listening on " & listener.LocalEndpoint.ToString)
        Do
            Dim session As New TdsSession(listener.AcceptTcpClient())
            Dim t As New Thread(AddressOf session.Run)
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    Function Setting(name As String, def As String) As String
        Dim v = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(v), def, v)
    End Function

    ''' <summary>The T-SQL forms the program sends that MariaDB reads otherwise, in MariaDB's words.</summary>
    Function Rewrite(sql As String) As String
        Const ic = RegexOptions.IgnoreCase
        sql = Regex.Replace(sql, "^\s*IF\s+NOT\s+EXISTS\s*\(.*\)\s*CREATE\s+DATABASE\s+(\S+)\s*$", "CREATE DATABASE IF NOT EXISTS $1", ic Or RegexOptions.Singleline)
        sql = Regex.Replace(sql, "\bsys\.databases\b", "(SELECT schema_name AS name FROM information_schema.schemata) AS sys_databases", ic)
        sql = Regex.Replace(sql, "\bsys\.tables\b", "(SELECT table_name AS name FROM information_schema.tables WHERE table_schema = DATABASE() AND table_type = 'BASE TABLE') AS sys_tables", ic)
        sql = Regex.Replace(sql, "\bINFORMATION_SCHEMA\.(COLUMNS|TABLES)\b", "(SELECT * FROM information_schema.$1 WHERE table_schema = DATABASE()) AS is_$1", ic) ' the current database's, as in SQL Server
        sql = Regex.Replace(sql, "\bIDENTITY\s*\(\s*1\s*,\s*1\s*\)", "AUTO_INCREMENT", ic)
        sql = Regex.Replace(sql, "\bSCOPE_IDENTITY\s*\(\s*\)", "LAST_INSERT_ID()", ic)
        sql = Regex.Replace(sql, "'(\d{4})(\d\d)(\d\d) (\d\d:\d\d:\d\d)'", "'$1-$2-$3 $4'")
        Return Regex.Replace(sql, "'(True|False)'", Function(m) If(m.Groups(1).Value.ToLower = "true", "1", "0"), ic)
    End Function

    ''' <summary>Splits a batch at the semicolons outside quotes and brackets.</summary>
    Function SplitBatch(sql As String) As List(Of String)
        Dim parts As New List(Of String), start = 0, quote = ChrW(0)
        For i = 0 To sql.Length - 1
            Dim c = sql(i)
            If quote <> ChrW(0) Then
                If c = quote Then quote = ChrW(0)
            ElseIf c = "'"c OrElse c = """"c Then
                quote = c
            ElseIf c = "["c Then
                quote = "]"c
            ElseIf c = ";"c Then
                parts.Add(sql.Substring(start, i - start)) : start = i + 1
            End If
        Next
        parts.Add(sql.Substring(start))
        parts.RemoveAll(Function(s) s.Trim = "")
        Return parts
    End Function
End Module

''' <summary>One client connection and its MariaDB session.</summary>
Class TdsSession
    ''' <summary>
    ''' One fixed collation is reported for the session and for every NVARCHAR column, where SQL
    ''' Server sends each column's own collation.
    ''' </summary>
    Private Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Private Shared LastTran As Long
    Private ReadOnly Client As TcpClient, Net As NetworkStream
    Private ReadOnly Out As New MemoryStream
    Private ReadOnly W As BinaryWriter
    Private Db As MySqlConnection
    Private PacketSize As Integer = 4096
    Private Tran As Long

    ' Kinds of result columns: TDS type byte and length in the column metadata.
    Private Const IntN = &H26, BitN = &H68, DecN = &H6A, FltN = &H6D, DateN = &H6F, NVarChar = &HE7

    Sub New(c As TcpClient)
        Client = c : Net = c.GetStream() : W = New BinaryWriter(Out)
    End Sub

    Sub Run()
        Try
            Do
                Dim type As Byte, data = Receive(type)
                If data Is Nothing Then Exit Do
                Select Case type
                    ' The PRELOGIN answer is the same bytes whatever the client's PRELOGIN asks
                    ' for, where SQL Server builds its reply from the client's options and its own
                    ' settings.
                    Case &H12 : W.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 15, 0, 0, 0, 0, 0, 2})
                    Case &H10 : Login(data)
                    Case 1 : Batch(Encoding.Unicode.GetString(data, SkipHeaders(data), data.Length - SkipHeaders(data)))
                    Case 3
                        Try
                            Rpc(data)
                        Catch ex As Exception
                            Failed(ex)
                        End Try
                    Case &HE : Transaction(data)
                    ' Attention cancels nothing here, since each request is answered in full
                    ' before the next is read; only the DONE with the attention bit is sent.
                    Case 6 : Done(&H20, 0)
                    Case Else : ErrorToken(50000, "Request type " & type & " is not supported.", 16) : Done(2, 0)
                End Select
                Send()
            Loop
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
        Finally
            If Db IsNot Nothing Then Db.Dispose()
            Client.Close()
        End Try
    End Sub

#Region "Packets"
    Private Function Receive(ByRef type As Byte) As Byte()
        Dim msg As New MemoryStream, head(7) As Byte
        Do
            If Not ReadFull(head) Then Return Nothing
            type = head(0)
            Dim body(head(2) * 256 + head(3) - 9) As Byte
            If Not ReadFull(body) Then Return Nothing
            msg.Write(body, 0, body.Length)
        Loop Until (head(1) And 1) = 1
        Return msg.ToArray()
    End Function

    Private Function ReadFull(buf As Byte()) As Boolean
        Dim got = 0
        While got < buf.Length
            Dim n = Net.Read(buf, got, buf.Length - got)
            If n = 0 Then Return False
            got += n
        End While
        Return True
    End Function

    Private Sub Send()
        Dim data = Out.ToArray(), pos = 0, id = 1
        Do
            Dim n = Math.Min(PacketSize - 8, data.Length - pos)
            Dim last = pos + n >= data.Length
            Net.Write(New Byte() {4, If(last, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, id And 255, 0}, 0, 8)
            Net.Write(data, pos, n)
            pos += n : id += 1
        Loop Until pos >= data.Length
        Out.SetLength(0)
    End Sub

    ''' <summary>Length of the ALL_HEADERS block that starts batch and transaction requests.</summary>
    Private Shared Function SkipHeaders(data As Byte()) As Integer
        If data.Length < 4 Then Return 0
        Dim n = BitConverter.ToInt32(data, 0)
        Return If(n >= 4 AndAlso n <= data.Length, n, 0)
    End Function
#End Region

#Region "Requests"
    Private Sub Login(L As Byte())
        Dim text = Function(off As Integer) Encoding.Unicode.GetString(L, BitConverter.ToUInt16(L, off), BitConverter.ToUInt16(L, off + 2) * 2)
        Dim catalog = text(68)
        ' The password arrives with its nibbles swapped and XOR A5.
        For i = BitConverter.ToUInt16(L, 44) To BitConverter.ToUInt16(L, 44) + BitConverter.ToUInt16(L, 46) * 2 - 1
            Dim b = L(i) Xor &HA5
            L(i) = CByte(((b And 15) << 4) Or (b >> 4))
        Next
        Dim size = BitConverter.ToInt32(L, 8)
        PacketSize = If(size >= 512 AndAlso size <= 32767, size, 4096)
        Dim cs As New MySqlConnectionStringBuilder With {.Server = Setting("MARIADB_HOST", "127.0.0.1"), .Port = CUInt(Setting("MARIADB_PORT", "3306")),
            .UserID = text(40), .Password = text(44), .Database = catalog, .ConvertZeroDateTime = True, .AllowUserVariables = True}
        Try
            Db = New MySqlConnection(cs.ConnectionString)
            Db.Open()
            Exec("SET SESSION sql_mode = 'MSSQL,NO_BACKSLASH_ESCAPES'")
        Catch ex As MySqlException
            ErrorToken(If(ex.Number = 1049, 4060, 18456), ex.Message, 14) : Done(2, 0)
            Return
        End Try
        Env(1, If(catalog = "", "master", catalog), "master")
        EnvBin(7, Collation, {})
        Env(4, PacketSize.ToString, PacketSize.ToString)
        Dim p = Begin(&HAD)
        W.Write(CByte(1)) : W.Write(New Byte() {&H74, 0, 0, 4}) : BVar("Microsoft SQL Server") : W.Write(New Byte() {15, 0, 0, 0})
        Finish(p)
        Done(0, 0)
    End Sub

    ' The answer to a statement or request that failed: its error, then DONE with the error bit.
    Private Sub Failed(ex As Exception)
        ErrorToken(If(TypeOf ex Is MySqlException, DirectCast(ex, MySqlException).Number, 50000), ex.Message, 16) : Done(2, 0)
    End Sub

    Private Sub Batch(sql As String)
        Dim parts = SplitBatch(sql)
        If parts.Count = 0 Then Done(0, 0)
        For i = 0 To parts.Count - 1
            Try
                Execute(Rewrite(parts(i)), If(i < parts.Count - 1, 1, 0))
            Catch ex As Exception
                Failed(ex)
                Return
            End Try
        Next
    End Sub

    ''' <summary>sp_executesql as SqlClient and FreeTDS send a command with parameters: the statement, the
    ''' declarations, then the values (NVARCHAR/NCHAR, VARCHAR/CHAR in their collation's code page, TEXT/NTEXT,
    ''' INTN, BITN, FLTN, DATETIMN, DECIMALN/NUMERICN; FreeTDS leaves them unnamed), run with MariaDB parameters.</summary>
    Private Sub Rpc(d As Byte())
        Dim pos = SkipHeaders(d), k = 0, sql = "", decl = "", prms As New List(Of MySqlParameter)
        Dim u16 = Function() As Integer
                      pos += 2
                      Return BitConverter.ToUInt16(d, pos - 2)
                  End Function
        Dim n = u16()
        ' The procedure name or ID is skipped unread, so every RPC request is run as if it were
        ' sp_executesql, where SQL Server runs the procedure the request names.
        pos += If(n = &HFFFF, 2, n * 2) + 2
        While pos < d.Length
            Dim name = Encoding.Unicode.GetString(d, pos + 1, d(pos) * 2), type = d(pos + 2 + d(pos) * 2), v As Object = DBNull.Value
            pos += 3 + d(pos) * 2
            If type = &H6C Then type = DecN ' NUMERICN
            If type = &HEF OrElse type = &HAF Then type -= 8 ' NCHAR, CHAR: read as NVARCHAR, VARCHAR
            If type = NVarChar OrElse type = &HA7 OrElse type = &H23 OrElse type = &H63 Then
                Dim text = type = &H23 OrElse type = &H63, max = If(text, 0, u16()), ms As New MemoryStream
                If text Then pos += 4
                Dim enc = If(type = NVarChar OrElse type = &H63, Encoding.Unicode, Encoding.GetEncoding(New Globalization.CultureInfo(BitConverter.ToInt32(d, pos) And &HFFFFF).TextInfo.ANSICodePage))
                pos += 5
                If text Then
                    n = BitConverter.ToInt32(d, pos) : pos += 4
                    If n >= 0 Then v = enc.GetString(d, pos, n) : pos += n
                ElseIf max <> &HFFFF Then
                    n = u16()
                    If n <> &HFFFF Then v = enc.GetString(d, pos, n) : pos += n
                ElseIf BitConverter.ToInt64(d, pos) = -1 Then
                    pos += 8
                Else
                    pos += 8
                    Do
                        n = BitConverter.ToInt32(d, pos) : ms.Write(d, pos + 4, n) : pos += 4 + n
                    Loop While n > 0
                    v = enc.GetString(ms.ToArray())
                End If
            ElseIf Array.IndexOf({IntN, BitN, FltN, DateN, DecN}, CInt(type)) < 0 Then
                Throw New NotSupportedException("Parameter type " & type & " is not supported.")
            Else
                pos += If(type = DecN, 3, 1)
                n = d(pos) : pos += 1
                If n > 0 Then
                    Select Case type
                        Case IntN : v = If(n = 1, CLng(d(pos)), If(n = 2, BitConverter.ToInt16(d, pos), If(n = 4, BitConverter.ToInt32(d, pos), BitConverter.ToInt64(d, pos))))
                        Case BitN : v = d(pos) <> 0
                        Case FltN : v = If(n = 4, BitConverter.ToSingle(d, pos), BitConverter.ToDouble(d, pos))
                        Case DateN : v = New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, pos)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, pos + 4) / 0.3))
                        Case DecN : v = New Decimal(BitConverter.ToInt32(d, pos + 1), If(n > 5, BitConverter.ToInt32(d, pos + 5), 0), If(n > 9, BitConverter.ToInt32(d, pos + 9), 0), d(pos) = 0, d(pos - 2))
                    End Select
                End If
                pos += n
            End If
            k += 1
            If k = 1 Then
                sql = CStr(v)
            ElseIf k = 2 Then
                decl = v.ToString
            Else
                prms.Add(New MySqlParameter(If(name = "", Regex.Matches(decl, "@\w+")(k - 3).Value, name), v))
            End If
        End While
        ' Only the statement's results and DONE are sent, with no RETURNSTATUS token and no output
        ' parameter values, both of which SQL Server adds to its answer to an RPC.
        Execute(Rewrite(sql), 0, prms)
    End Sub

    Private Sub Transaction(data As Byte())
        Try
            ' Only begin, commit and rollback are served; any other transaction-manager request,
            ' such as a save point, gets error 50000.
            Select Case BitConverter.ToUInt16(data, SkipHeaders(data))
                Case 5
                    Exec("START TRANSACTION")
                    Tran = Interlocked.Increment(LastTran)
                    EnvBin(8, BitConverter.GetBytes(Tran), {})
                Case 7
                    Exec("COMMIT")
                    EnvBin(9, {}, BitConverter.GetBytes(Tran))
                Case 8
                    Exec("ROLLBACK")
                    EnvBin(10, {}, BitConverter.GetBytes(Tran))
                Case Else
                    Throw New NotSupportedException("Transaction request is not supported.")
            End Select
            Done(0, 0)
        Catch ex As Exception
            ErrorToken(50000, ex.Message, 16) : Done(2, 0)
        End Try
    End Sub

    Private Sub Exec(sql As String)
        Using cmd As New MySqlCommand(sql, Db)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Runs one statement and writes its rows or its row count; DDL reports no count.</summary>
    Private Sub Execute(sql As String, more As Integer, Optional prms As List(Of MySqlParameter) = Nothing)
        Using cmd As New MySqlCommand(sql, Db), r = WithParameters(cmd, prms).ExecuteReader()
            If r.FieldCount = 0 Then
                ' Only statements starting with INSERT, UPDATE or DELETE report a row count;
                ' others without a result set, such as MERGE or DDL, report none, where SQL Server
                ' counts every statement that changes rows.
                If Regex.IsMatch(sql, "^\s*(INSERT|UPDATE|DELETE)\b", RegexOptions.IgnoreCase) Then Done(more Or &H10, r.RecordsAffected) Else Done(more, 0)
                Return
            End If
            Dim schema = r.GetSchemaTable(), n = r.FieldCount, kinds(n - 1) As Integer, sizes(n - 1) As Integer, scales(n - 1) As Integer
            W.Write(CByte(&H81)) : W.Write(CUShort(n))
            For i = 0 To n - 1
                Dim col = schema.Rows(i), t = r.GetFieldType(i), len = CInt(col("ColumnSize"))
                W.Write(0) : W.Write(CUShort(1))
                If t Is GetType(Boolean) OrElse (t Is GetType(ULong) AndAlso r.GetDataTypeName(i) = "BIT" AndAlso len = 1) Then
                    kinds(i) = BitN : sizes(i) = 1
                ElseIf t Is GetType(Byte) OrElse t Is GetType(SByte) OrElse t Is GetType(Short) OrElse t Is GetType(UShort) OrElse t Is GetType(Integer) OrElse t Is GetType(UInteger) OrElse t Is GetType(Long) OrElse t Is GetType(ULong) Then
                    kinds(i) = IntN
                    sizes(i) = If(t Is GetType(Byte), 1, If(t Is GetType(SByte) OrElse t Is GetType(Short), 2, If(t Is GetType(UShort) OrElse t Is GetType(Integer), 4, 8)))
                ElseIf t Is GetType(Decimal) Then
                    kinds(i) = DecN
                    ' Precision is clamped to 1..28, the range of .NET Decimal, so a DECIMAL(38,
                    ' s) column is described with at most 28 digits, where SQL Server allows 38.
                    Dim prec = Math.Max(1, Math.Min(28, CInt(col("NumericPrecision"))))
                    scales(i) = Math.Min(prec, CInt(col("NumericScale")))
                    sizes(i) = If(prec < 10, 5, If(prec < 20, 9, 13))
                    W.Write(CByte(DecN)) : W.Write(CByte(sizes(i))) : W.Write(CByte(prec)) : W.Write(CByte(scales(i)))
                ElseIf t Is GetType(Double) OrElse t Is GetType(Single) Then
                    ' Single and Double columns are both sent as eight-byte FLOAT, so a column SQL
                    ' Server would describe as REAL arrives as FLOAT.
                    kinds(i) = FltN : sizes(i) = 8
                ElseIf t Is GetType(DateTime) Then
                    kinds(i) = DateN : sizes(i) = 8
                Else
                    ' Any other type is sent as NVARCHAR text: up to 4000 characters with its own
                    ' length, else as NVARCHAR(MAX).
                    kinds(i) = NVarChar : sizes(i) = If(len > 0 AndAlso len <= 4000, len * 2, &HFFFF)
                    W.Write(CByte(NVarChar)) : W.Write(CUShort(sizes(i))) : W.Write(Collation)
                End If
                If kinds(i) <> DecN AndAlso kinds(i) <> NVarChar Then W.Write(CByte(kinds(i))) : W.Write(CByte(sizes(i)))
                BVar(r.GetName(i))
            Next
            Dim rows = 0L, values(n - 1) As Object
            While r.Read()
                r.GetValues(values)
                W.Write(CByte(&HD1))
                For i = 0 To n - 1
                    WriteValue(values(i), kinds(i), sizes(i), scales(i))
                Next
                rows += 1
            End While
            Done(more Or &H10, rows)
        End Using
    End Sub

    Private Shared Function WithParameters(cmd As MySqlCommand, prms As List(Of MySqlParameter)) As MySqlCommand
        If prms IsNot Nothing Then cmd.Parameters.AddRange(prms.ToArray())
        Return cmd
    End Function

    Private Sub WriteValue(v As Object, kind As Integer, size As Integer, scale As Integer)
        ' Dates before 1753 are sent as NULL, because DATETIME cannot hold them.
        If TypeOf v Is DateTime AndAlso CDate(v).Year < 1753 Then v = DBNull.Value
        If IsDBNull(v) Then
            If kind <> NVarChar Then
                W.Write(CByte(0))
            ElseIf size = &HFFFF Then
                W.Write(ULong.MaxValue)
            Else
                W.Write(UShort.MaxValue)
            End If
            Return
        End If
        Select Case kind
            Case BitN
                W.Write(CByte(1)) : W.Write(CByte(If(Convert.ToBoolean(v), 1, 0)))
            Case IntN
                W.Write(CByte(size)) : W.Write(BitConverter.GetBytes(Convert.ToInt64(v)), 0, size)
            Case DecN
                Dim m = Decimal.Truncate(Decimal.Round(CDec(v), scale) * CDec(Math.Pow(10, scale)))
                Dim bits = Decimal.GetBits(Math.Abs(m))
                W.Write(CByte(size)) : W.Write(CByte(If(m < 0, 0, 1)))
                For k = 0 To (size - 1) \ 4 - 1
                    W.Write(bits(k))
                Next
            Case FltN
                W.Write(CByte(8)) : W.Write(Convert.ToDouble(v))
            Case DateN
                Dim d = CDate(v)
                W.Write(CByte(8)) : W.Write(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays))
                W.Write(CInt(Math.Min(25919999, Math.Round((d - d.Date).TotalMilliseconds * 0.3))))
            Case Else
                Dim b = Encoding.Unicode.GetBytes(Convert.ToString(v))
                If size = &HFFFF Then
                    W.Write(CLng(b.Length))
                    If b.Length > 0 Then W.Write(b.Length) : W.Write(b)
                    W.Write(0)
                Else
                    W.Write(CUShort(Math.Min(b.Length, size))) : W.Write(b, 0, Math.Min(b.Length, size))
                End If
        End Select
    End Sub
#End Region

#Region "Tokens"
    Private Function Begin(token As Byte) As Long
        W.Write(token) : W.Write(CUShort(0))
        Return Out.Position
    End Function

    Private Sub Finish(start As Long)
        Dim e = Out.Position
        Out.Position = start - 2 : W.Write(CUShort(e - start)) : Out.Position = e
    End Sub

    Private Sub BVar(s As String)
        W.Write(CByte(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub Env(kind As Byte, newValue As String, oldValue As String)
        Dim p = Begin(&HE3)
        W.Write(kind) : BVar(newValue) : BVar(oldValue)
        Finish(p)
    End Sub

    Private Sub EnvBin(kind As Byte, newValue As Byte(), oldValue As Byte())
        Dim p = Begin(&HE3)
        W.Write(kind) : W.Write(CByte(newValue.Length)) : W.Write(newValue) : W.Write(CByte(oldValue.Length)) : W.Write(oldValue)
        Finish(p)
    End Sub

    Private Sub ErrorToken(number As Integer, message As String, severity As Byte)
        Dim p = Begin(&HAA)
        W.Write(number) : W.Write(CByte(1)) : W.Write(severity)
        W.Write(CUShort(message.Length)) : W.Write(Encoding.Unicode.GetBytes(message))
        BVar("") : BVar("") : W.Write(1)
        Finish(p)
    End Sub

    Private Sub Done(status As Integer, count As Long)
        W.Write(CByte(&HFD)) : W.Write(CUShort(status)) : W.Write(CUShort(0)) : W.Write(count)
    End Sub
#End Region
End Class
