Option Explicit On
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.OracleClient
Imports iAnywhere.Data.SQLAnywhere

Public Class Database

#Region "Enumerations"

    ''' <summary>
    ''' Values identify the provider dialect. The aliases below reuse the six base values, so
    ''' SQLServer, SQL_OLEDB, ADO and SqlClient have the same number as SQL, and a Select Case on
    ''' SQL matches them all. None (also Default and Standard) means "not determined". It is what
    ''' the connect and clone methods return on failure, and DBCorrectCommandString leaves the text
    ''' unchanged for it.
    ''' </summary>
    Public Enum EnumConnectionType
        None = 0
        SQL = 1
        Access = 2
        Sybase_Windows = 3
        Oracle = 4
        DB2 = 5
        MySQL = 6
        SQLServer = SQL
        SQL_OLEDB = SQL
        ADO = SQL
        SqlClient = SQL
        Access_OLEDB = Access
        OLEDB = Access
        OleDBAccess = Access
        [Default] = None
        Standard = None
    End Enum

    ''' <summary>
    ''' Codes compared against the DATA_TYPE column of schema rows in GetOleDbType; the names give
    ''' the column kind each code is taken as. Only these eight codes map to a concrete OleDbType,
    ''' and any other code becomes IUnknown.
    ''' </summary>
    Public Enum EnumFieldType
        _SmallInt = 2
        _Integer = 3
        _Double = 5
        _Date = 7
        _UnsignedTinyInt = 17
        _Char = 129
        _WChar = 130
        _DBTimeStamp = 135
    End Enum

    ''' <summary>
    ''' Selects which part of a date NINT keeps: the full value, the date at midnight, or the time
    ''' of day.
    ''' </summary>
    Public Enum EnumTimeType
        DateTime = 0
        DateOnly = 1
        TimeOnly = 2
    End Enum

#End Region

#Region "Variables"

    ''' <summary>
    ''' Shared default connection used by every DBS-prefixed wrapper. DBSConnect sets it to Nothing
    ''' first and then to the connection DBConnect built, so after a failed connect it can hold a
    ''' connection object that could not be opened.
    ''' </summary>
    Public Shared DB As IDbConnection
    Public DBCommandParameter As IDbDataParameter
    ''' <summary>
    ''' Each successful DBConnect overload appends one DBConnectionParameterData here through
    ''' DBConnectionParameterAdd. Nothing deduplicates, so connecting twice to the same server gives
    ''' two entries until DBConnectionParameterClear empties the list.
    ''' </summary>
    Public Shared DBConnectionParameter As New ArrayList
    ''' <summary>
    ''' Mirror of the last DBSConnect call's inputs and result, written whether or not the
    ''' connection succeeded (Type is then None).
    ''' </summary>
    Public Shared DBSConnectionParameter As DBConnectionParameterData
    ''' <summary>
    ''' Dialect of DB as set by DBSConnect; DBSExecute, DBSRead, DBSDate and DBSDateTime pass it on
    ''' for command correction and date literal formatting.
    ''' </summary>
    Public Shared DBSConnectionType As EnumConnectionType = Database.EnumConnectionType.None
    ''' <summary>
    ''' When True, WriteDebug writes trace lines; when False every WriteDebug call does nothing.
    ''' </summary>
    Public Shared Debug As Boolean = False
    ''' <summary>
    ''' Most error-log calls in this class pass Not DBQuiet as the third argument of WriteErrorLog.
    ''' </summary>
    Public Shared DBQuiet As Boolean = False
    ''' <summary>
    ''' When True, a failed DBRead sets the caller's ByRef reader or table to Nothing; when False
    ''' the variable keeps whatever it held at the point of failure.
    ''' </summary>
    Public Shared DBNothingOnError As Boolean = False

    ''' <summary>
    ''' Shape of each record in DBConnectionParameter and of DBSConnectionParameter; Type holds the
    ''' dialect the connect method returned.
    ''' </summary>
    Public Structure DBConnectionParameterData
        Public Connection As IDbConnection
        Public Server As String
        Public ServerName As String
        Public Database As String
        Public User As String
        Public Password As String
        Public Type As EnumConnectionType
    End Structure

    ''' <summary>
    ''' Text fragments that DBParameter builds from a parameter list: column names, value markers,
    ''' SET clause, WHERE clause, and the literal-value variants that DBInsert and DBUpdate use in
    ''' demo mode.
    ''' </summary>
    Public Structure DBParameterList
        Public ParameterList As String
        Public ValueList As String
        Public SetList As String
        Public WhereList As String
        Public RealValueList As String
        Public RealWhereList As String
    End Structure

#End Region

    ''' <summary>
    ''' Returns True when the connection ends up closed or already was closed. A failure in Close is
    ''' logged and reported as False. A Nothing connection makes the State access throw, which is
    ''' logged the same way.
    ''' </summary>
    Public Shared Function DBConnectionClose(ByRef DBConnection As IDbConnection) As Boolean
        Try
            If DBConnection.State <> ConnectionState.Closed Then
                DBConnection.Close()
            End If
            Return True
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens only a closed connection, so a connection in any other state is left as it is and
    ''' still reports True.
    ''' </summary>
    Public Shared Function DBConnectionOpen(ByRef DBConnection As IDbConnection) As Boolean
        Try
            If DBConnection.State = ConnectionState.Closed Then
                DBConnection.Open()
            End If
            Return True
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Probes reachability with a full open and close. Any exception gives False and nothing is
    ''' logged. DBConnect and DBClone use it to decide which candidate connection to keep.
    ''' </summary>
    Public Shared Function DBConnectionCheck(ByVal DBConnection As IDbConnection) As Boolean
        Try
            DBConnection.Open()
            DBConnection.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Reports whether a one-column SELECT against the table succeeds. The result is True once the
    ''' adapter fills without error, even with zero rows, and False on any failure. Errors go only
    ''' to the debug trace, not to the error log, so a missing table is a quiet False. The
    ''' connection is closed afterwards, even if the caller had it open.
    ''' </summary>
    Public Shared Function DBTableCheck(ByRef DBConnection As IDbConnection, ByVal DBTableName As String, ByVal DBColumnName As String, Optional ByVal ConnectionType As EnumConnectionType = EnumConnectionType.None) As Boolean
        Try
            Dim DBCommand As IDbCommand = Nothing
            Dim DBAdapter As IDataAdapter = Nothing
            Dim DBResultSet As DataSet = Nothing
            Dim DBResultTable As DataTable = Nothing
            ' Brackets quote both names; DBCorrectCommandString strips them again for Oracle, DB2
            ' and MySQL, so the same text serves each dialect.
            Dim SQL As String = "SELECT [" & DBColumnName & "] FROM [" & DBTableName & "]"

            'Determine connection type & Create Objects
            If TypeOf DBConnection Is OleDbConnection Then
                WriteDebug("DBTableCheck: OleDbConnection")
                DBCommand = New OleDbCommand
                DBAdapter = New OleDbDataAdapter
                ' Connection strings built by DBConnect for DB2 contain "Provider=IBMDADB2", where
                ' DB2 sits past index 0, so this test detects them. Other OleDb connections keep
                ' the caller's ConnectionType.
                If DBConnection.ConnectionString.IndexOf("DB2") > 0 Then
                    ConnectionType = EnumConnectionType.DB2
                End If
            ElseIf TypeOf DBConnection Is OracleConnection Then
                WriteDebug("DBTableCheck: OracleConnection")
                DBCommand = New OracleCommand
                DBAdapter = New OracleDataAdapter
                ' Oracle and ODBC connections override the caller's ConnectionType because the
                ' command text correction depends on it; an SAConnection keeps the value passed
                ' in.
                ConnectionType = EnumConnectionType.Oracle
            ElseIf TypeOf DBConnection Is SAConnection Then
                WriteDebug("DBTableCheck: SAConnection")
                DBCommand = New SACommand
                DBAdapter = New SADataAdapter
            ElseIf TypeOf DBConnection Is OdbcConnection Then
                WriteDebug("DBTableCheck: OdbcConnection")
                DBCommand = New OdbcCommand
                DBAdapter = New OdbcDataAdapter
                ' ODBC connections are treated as MySQL throughout this class, matching DBConnect,
                ' which only builds ODBC strings for the MySQL driver.
                ConnectionType = EnumConnectionType.MySQL
            End If
            WriteDebug("DBTableCheck: ConnectionType " & ConnectionType.ToString)


            'Try to Read Datatable
            Try
                'CommandObject setzen
                With DBCommand
                    .CommandTimeout = 600 'Set CommandTimeout to 10 Minutes
                    .CommandType = CommandType.Text
                    .CommandText = DBCorrectCommandString(SQL, ConnectionType)
                    .Connection = DBConnection
                    WriteDebug("DBTableCheck: CommandText " & .CommandText)
                    WriteDebug("DBTableCheck: Connection " & HidePassword(.Connection.ConnectionString))
                End With

                'DataAdapter setzen
                CType(DBAdapter, IDbDataAdapter).SelectCommand = DBCommand

                'Connection öffnen
                If DBConnection.State = ConnectionState.Closed Then
                    DBConnection.Open()
                End If

                'Datatable Abfüllen
                DBResultTable = New DataTable
                DBResultSet = New DataSet
                ' Fill puts the result into the DataSet's first table; only the fact that Fill did
                ' not throw decides the result, not the row count.
                DBAdapter.Fill(DBResultSet)
                DBResultTable = DBResultSet.Tables(0)

                'Connection schliessen
                If DBConnection.State <> ConnectionState.Closed Then
                    DBConnection.Close()
                End If

                'Ergebnis
                WriteDebug("DBTableCheck: DBTable")
                Return True
            Catch ex As Exception
                WriteDebug("DBTableCheck: " & ex.Message)
                Return False
            Finally
                'Connection schliessen
                If DBConnection.State <> ConnectionState.Closed Then
                    ' Runs on both success and failure, so a failed query does not leave the
                    ' connection open.
                    DBConnection.Close()
                End If

                ' For an unrecognised connection type DBCommand is still Nothing here: the With
                ' block threw, the inner Catch returned False, and this guard keeps the cleanup
                ' from throwing too.
                If DBCommand IsNot Nothing Then
                    DBCommand.Dispose()
                End If
                DBAdapter = Nothing
                DBResultSet = Nothing
            End Try
        Catch ex As Exception
            Return False
        End Try
    End Function

#Region "Connect Handling"


#Region "Clone"
    ''' <summary>
    ''' DBS-prefixed methods are thin wrappers that pass the shared DB connection, and where
    ''' relevant DBSConnectionType, to the method of the same name.
    ''' </summary>
    Public Shared Function DBSClone(ByRef DBTargetConnection As IDbConnection) As EnumConnectionType
        Return DBClone(DB, DBTargetConnection)
    End Function
    ''' <summary>
    ''' Builds a second, independent connection object of the same provider class from the source's
    ''' connection string, checks that it opens, and returns its dialect. When the check fails, the
    ''' target still holds the new unopened object while None is returned. Exceptions are logged
    ''' with the password masked and also give None.
    ''' </summary>
    Public Shared Function DBClone(ByRef DBSourceConnection As IDbConnection, ByRef DBTargetConnection As IDbConnection) As EnumConnectionType
        Try
            Dim DBConnectionType As EnumConnectionType = EnumConnectionType.None

            'Create Connection
            If TypeOf DBSourceConnection Is OleDbConnection Then
                DBTargetConnection = New OleDbConnection(DBSourceConnection.ConnectionString)
                If DBSourceConnection.ConnectionString.IndexOf("DB2") > 0 Then
                    DBConnectionType = EnumConnectionType.DB2
                Else
                    ' Every other OleDb connection string is reported as Access.
                    DBConnectionType = EnumConnectionType.Access
                End If
            ElseIf TypeOf DBSourceConnection Is OracleConnection Then
                DBTargetConnection = New OracleConnection(DBSourceConnection.ConnectionString)
                DBConnectionType = EnumConnectionType.Oracle
            ElseIf TypeOf DBSourceConnection Is SAConnection Then
                DBTargetConnection = New SAConnection(DBSourceConnection.ConnectionString)
                DBConnectionType = EnumConnectionType.Sybase_Windows
            ElseIf TypeOf DBSourceConnection Is OdbcConnection Then
                DBTargetConnection = New OdbcConnection(DBSourceConnection.ConnectionString)
                DBConnectionType = EnumConnectionType.MySQL
            End If

            'Check Connection
            If DBConnectionCheck(DBTargetConnection) = True Then
                WriteDebug("DBConnect: " & DBConnectionType.ToString)
                Return DBConnectionType
            Else
                WriteDebug("DBConnect: None")
                Return EnumConnectionType.None
            End If
        Catch ex As Exception
            WriteDebug("DBConnect: " & ex.Message)
            WriteErrorLog(ex, HidePassword(DBSourceConnection.ConnectionString), Not DBQuiet, "ERROR.LOG", False)
            Return EnumConnectionType.None
        End Try
    End Function


#End Region

#Region "DBConnect"
    ''' <summary>
    ''' Empties the list of recorded connections; DB and DBSConnectionParameter are not touched.
    ''' </summary>
    Public Shared Sub DBConnectionParameterClear()
        Try
            DBConnectionParameter.Clear()
        Catch ex As Exception
            WriteDebug("DBConnectionParameterClear: " & ex.Message)
            WriteErrorLog(ex, ex.Message, Not DBQuiet, "ERROR.LOG", False)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one record to the shared list. ServerName is only set when a caller passes it, and
    ''' no DBConnect overload here does, so it stays empty in these entries.
    ''' </summary>
    Private Shared Sub DBConnectionParameterAdd(ByVal DBConnection As IDbConnection, ByVal Server As String, ByVal Database As String, ByVal User As String, ByVal Password As String, ByVal Type As EnumConnectionType, Optional ByVal ServerName As String = "")
        Try
            Dim DBConnectionData As New DBConnectionParameterData

            DBConnectionData.Connection = DBConnection
            DBConnectionData.Server = Server
            DBConnectionData.ServerName = ServerName
            DBConnectionData.Database = Database
            DBConnectionData.User = User
            DBConnectionData.Password = Password
            DBConnectionData.Type = Type

            DBConnectionParameter.Add(DBConnectionData)
        Catch ex As Exception
            WriteDebug("DBConnectionParameterAdd: " & ex.Message)
            ' The log text lists server, database and user but writes *** in place of the
            ' password.
            WriteErrorLog(ex, HidePassword(DBConnection.ConnectionString) & ", " & NINS(Server, , ) & ", " & NINS(Database, , ) & ", " & NINS(User, , ) & "," & "***", Not DBQuiet, "ERROR.LOG", False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a provider-specific connection string for the requested dialect and keeps it once it
    ''' passes DBConnectionCheck. It then records it with DBConnectionParameterAdd and returns its
    ''' dialect. With Type None it guesses: a blank Server with a non-blank Database is an Access
    ''' file path; otherwise SQL Server, DB2, Oracle and MySQL are tried in that order. The
    ''' connection is returned closed. When nothing opens, DBConnection holds the last attempt and
    ''' the result is None.
    ''' </summary>
    Public Shared Function DBConnect(ByRef DBConnection As IDbConnection, ByVal Server As String, ByVal Database As String, ByVal User As String, ByVal Password As String, Optional ByVal Type As EnumConnectionType = EnumConnectionType.None, Optional ByVal WindowsAuth As Boolean = False) As EnumConnectionType
        Try
            Select Case Type
                Case EnumConnectionType.Access
                    WriteDebug("DBConnect: Try Access")
                    ' Delegates to the single-argument overload, which treats Database as a file
                    ' path for the Jet OLE DB provider.
                    Return DBConnect(DBConnection, Database)
                Case EnumConnectionType.DB2
                    DBConnection = New OleDbConnection("Provider=IBMDADB2;DBALIAS=" & Database & ";Hostname=" & Server & ";Uid=" & User & ";Pwd=" & Password)
                    If DBConnectionCheck(DBConnection) = True Then
                        DBConnectionParameterAdd(DBConnection, Server, Database, User, Password, EnumConnectionType.DB2)
                        WriteDebug("DBConnect: DB2")
                        Return EnumConnectionType.DB2
                    End If
                Case EnumConnectionType.Oracle
                    DBConnection = New OracleConnection("Server=" & Server & ";Data Source=" & Database & ";User Id=" & User & ";Password=" & Password)
                    If DBConnectionCheck(DBConnection) = True Then
                        WriteDebug("DBConnect: Oracle")
                        DBConnectionParameterAdd(DBConnection, Server, Database, User, Password, EnumConnectionType.Oracle)
                        Return EnumConnectionType.Oracle
                    End If
                Case EnumConnectionType.SQL
                    ' WindowsAuth selects integrated security and leaves User and Password out of
                    ' the string; they are still stored in the connection record.
                    If WindowsAuth Then
                        DBConnection = New OleDbConnection("Provider=SQLOLEDB.1;Data Source=" & Server & ";Initial Catalog=" & Database & ";Persist Security Info=False;Integrated Security=SSPI;database=" & Database & ";server=" & Server)
                    Else
                        DBConnection = New OleDbConnection("Provider=SQLOLEDB.1;Data Source=" & Server & ";Initial Catalog=" & Database & ";UId=" & User & ";Pwd=" & Password)
                    End If
                    If DBConnectionCheck(DBConnection) = True Then
                        WriteDebug("DBConnect: SQL")
                        DBConnectionParameterAdd(DBConnection, Server, Database, User, Password, EnumConnectionType.SQL)
                        Return EnumConnectionType.SQL
                    End If
                ' Sybase is not attempted in this overload and gives None; the SAConnection
                ' overload, which also takes the engine name, builds that connection.
                Case EnumConnectionType.Sybase_Windows
                    WriteDebug("DBConnect: None")
                    Return EnumConnectionType.None
                Case EnumConnectionType.MySQL
                    DBConnection = New OdbcConnection("Driver={MySQL ODBC 3.51 Driver};Server=" & Server & ";DB=" & Database & ";UID=" & User & ";PWD=" & Password)
                    If DBConnectionCheck(DBConnection) = True Then
                        WriteDebug("DBConnect: MySQL")
                        DBConnectionParameterAdd(DBConnection, Server, Database, User, Password, EnumConnectionType.MySQL)
                        Return EnumConnectionType.MySQL
                    End If
                Case Else
                    ' NINS guards against a Nothing Server, but Database must not be Nothing here,
                    ' or Trim throws and the Catch returns None. Example: Server "" with Database
                    ' set to a file path chooses Access.
                    If NINS(Server).Trim.Length = 0 AndAlso Database.Trim.Length > 0 Then
                        WriteDebug("DBConnect: Try Access")
                        Return DBConnect(DBConnection, Database)
                    Else
                        If WindowsAuth Then
                            DBConnection = New OleDbConnection("Provider=SQLOLEDB.1;Data Source=" & Server & ";Initial Catalog=" & Database & ";Persist Security Info=False;Integrated Security=SSPI;database=" & Database & ";server=" & Server)
                        Else
                            DBConnection = New OleDbConnection("Provider=SQLOLEDB.1;Data Source=" & Server & ";Initial Catalog=" & Database & ";UId=" & User & ";Pwd=" & Password)
                        End If
                        If DBConnectionCheck(DBConnection) = True Then
                            WriteDebug("DBConnect: SQL")
                            DBConnectionParameterAdd(DBConnection, Server, Database, User, Password, EnumConnectionType.SQL)
                            Return EnumConnectionType.SQL
                        Else
                            ' Each fallback overwrites DBConnection, so after a failed cascade the
                            ' caller's variable holds the MySQL ODBC attempt, not the first one.
                            DBConnection = New OleDbConnection("Provider=IBMDADB2;DBALIAS=" & Database & ";Hostname=" & Server & ";Uid=" & User & ";Pwd=" & Password)
                            If DBConnectionCheck(DBConnection) = True Then
                                WriteDebug("DBConnect: DB2")
                                DBConnectionParameterAdd(DBConnection, Server, Database, User, Password, EnumConnectionType.DB2)
                                Return EnumConnectionType.DB2
                            Else
                                DBConnection = New OracleConnection("Server=" & Server & ";Data Source=" & Database & ";User Id=" & User & ";Password=" & Password)
                                If DBConnectionCheck(DBConnection) = True Then
                                    WriteDebug("DBConnect: Oracle")
                                    DBConnectionParameterAdd(DBConnection, Server, Database, User, Password, EnumConnectionType.Oracle)
                                    Return EnumConnectionType.Oracle
                                Else
                                    DBConnection = New OdbcConnection("Driver={MySQL ODBC 3.51 Driver};Server=" & Server & ";DB=" & Database & ";UID=" & User & ";PWD=" & Password)
                                    If DBConnectionCheck(DBConnection) = True Then
                                        WriteDebug("DBConnect: MySQL")
                                        DBConnectionParameterAdd(DBConnection, Server, Database, User, Password, EnumConnectionType.MySQL)
                                        Return EnumConnectionType.MySQL
                                    End If
                                End If
                            End If
                        End If
                    End If
            End Select
            ' Reached when a specific type's check failed and when no provider in the cascade
            ' opened.
            WriteDebug("DBConnect: None")
            Return EnumConnectionType.None
        Catch ex As Exception
            WriteDebug("DBConnect: " & ex.Message)
            WriteErrorLog(ex, HidePassword(DBConnection.ConnectionString) & ", " & NINS(Server, , ) & ", " & NINS(Database, , ) & ", " & NINS(User, , ) & "," & "***", Not DBQuiet, "ERROR.LOG", False)
            Return EnumConnectionType.None
        End Try
    End Function

    ''' <summary>
    ''' Oracle-only variant for callers holding a typed OracleConnection variable. When the check
    ''' fails no Return is reached, so the function yields the enum's default value, which is None.
    ''' </summary>
    Public Shared Function DBConnect(ByRef DBConnection As OracleConnection, ByVal Server As String, ByVal Database As String, ByVal User As String, ByVal Password As String) As EnumConnectionType
        Try
            DBConnection = New OracleConnection("Server=" & Server & ";Data Source=" & Database & ";User Id=" & User & ";Password=" & Password)
            If DBConnectionCheck(DBConnection) = True Then
                WriteDebug("DBConnect: Oracle")
                DBConnectionParameterAdd(DBConnection, Server, Database, User, Password, EnumConnectionType.Oracle)
                Return EnumConnectionType.Oracle
            End If
        Catch ex As Exception
            WriteDebug("DBConnect: " & ex.Message)
            ' The password argument is written as *** in the log detail.
            WriteErrorLog(ex, DBConnection.ToString & ", " & NINS(Server, , ) & ", " & NINS(Database, , ) & ", " & NINS(User, , ) & "," & "***", Not DBQuiet, "ERROR.LOG", False)
            Return EnumConnectionType.None
        End Try
    End Function

    ''' <summary>
    ''' MySQL through the MySQL ODBC 3.51 driver. Like the Oracle variant, it yields the default
    ''' None when the check fails.
    ''' </summary>
    Public Shared Function DBConnect(ByRef DBConnection As OdbcConnection, ByVal Server As String, ByVal Database As String, ByVal User As String, ByVal Password As String) As EnumConnectionType
        Try
            DBConnection = New OdbcConnection("Driver={MySQL ODBC 3.51 Driver};Server=" & Server & ";DB=" & Database & ";UID=" & User & ";PWD=" & Password)
            If DBConnectionCheck(DBConnection) = True Then
                WriteDebug("DBConnect: MySQL")
                DBConnectionParameterAdd(DBConnection, Server, Database, User, Password, EnumConnectionType.MySQL)
                Return EnumConnectionType.MySQL
            End If
        Catch ex As Exception
            WriteDebug("DBConnect: " & ex.Message)
            WriteErrorLog(ex, DBConnection.ToString & ", " & NINS(Server, , ) & ", " & NINS(Database, , ) & ", " & NINS(User, , ) & "," & "***", Not DBQuiet, "ERROR.LOG", False)
            Return EnumConnectionType.None
        End Try
    End Function

    ''' <summary>
    ''' Access variant: Database is a file path opened through the Jet 4.0 OLE DB provider. The
    ''' record stores an empty server, user and password.
    ''' </summary>
    Public Shared Function DBConnect(ByRef DBConnection As OleDbConnection, ByVal Database As String) As EnumConnectionType
        Try
            DBConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Database)
            If DBConnectionCheck(DBConnection) = True Then
                WriteDebug("DBConnect: Access")
                DBConnectionParameterAdd(DBConnection, String.Empty, Database, String.Empty, String.Empty, EnumConnectionType.Access)
                Return EnumConnectionType.Access
            End If
        Catch ex As Exception
            WriteDebug("DBConnect: " & ex.Message)
            WriteErrorLog(ex, DBConnection.ToString & ", " & NINS(Database, , ), Not DBQuiet, "ERROR.LOG", False)
            Return EnumConnectionType.None
        End Try
    End Function


    ''' <summary>
    ''' SQL Anywhere connection over TCP/IP. Server is the host, SybaseServername the engine name
    ''' (ENG), and Database the database name (DBN). The engine name goes only into the connection
    ''' string; the stored record omits it.
    ''' </summary>
    Public Shared Function DBConnect(ByRef DBConnection As SAConnection, ByVal Server As String, ByVal SybaseServername As String, ByVal Database As String, ByVal User As String, ByVal Password As String) As EnumConnectionType
        Try
            DBConnection = New SAConnection("LINKS=tcpip(HOST=" & Server & ");ENG=" & SybaseServername & ";DBN=" & Database & ";UID=" & User & ";PWD=" & Password)
            If DBConnectionCheck(DBConnection) = True Then
                WriteDebug("DBConnect: Sybase_Windows")
                DBConnectionParameterAdd(DBConnection, Server, Database, User, Password, EnumConnectionType.Sybase_Windows)
                Return EnumConnectionType.Sybase_Windows
            End If
        Catch ex As Exception
            WriteDebug("DBConnect: " & ex.Message)
            WriteErrorLog(ex, DBConnection.ToString & ", " & NINS(Server, , ) & ", " & NINS(SybaseServername, , ) & ", " & NINS(Database, , ) & ", " & NINS(User, , ) & "," & "***", Not DBQuiet, "ERROR.LOG", False)
            Return EnumConnectionType.None
        End Try
    End Function

#End Region

#End Region


    Public Shared Function DBSGetValue(ByVal TableName As String, ByVal ColumnName As String, Optional ByVal Constraint As String = Nothing) As Object
        Return DBGetValue(DB, TableName, ColumnName, Constraint)
    End Function
    Public Shared Function DBSGetValues(ByVal TableName As String, ByVal ColumnName As String, Optional ByVal Constraint As String = Nothing) As ArrayList
        Return DBGetValues(DB, TableName, ColumnName, Constraint)
    End Function

    ''' <summary>
    ''' Reads one column value. It builds SELECT ColumnName FROM TableName plus an optional filter,
    ''' fills a table through DBRead, and returns the first row's value, which may be DBNull. No
    ''' rows, a failed read or any exception give Nothing. ColumnName must also be the name of the
    ''' result column, because the row is indexed by it.
    ''' </summary>
    Public Shared Function DBGetValue(ByRef DBConnection As IDbConnection, ByVal TableName As String, ByVal ColumnName As String, Optional ByVal Constraint As String = Nothing) As Object
        Try
            Dim tblTable As DataTable = Nothing
            Const strCommandStart As String = "SELECT "
            Const strCommandFrom As String = " FROM "

            'Constraint Check
            Constraint = NINS(Constraint).Trim
            ' Example: "ID = 5" becomes "WHERE ID = 5", while "where ID = 5" is kept as it is
            ' because the check ignores case. A blank constraint adds nothing.
            If Constraint.Length > 0 AndAlso Not Constraint.ToUpper.StartsWith("WHERE") Then
                Constraint = "WHERE " & Constraint
            End If

            'Daten lesen
            DBRead(DBConnection, tblTable, strCommandStart & ColumnName & strCommandFrom & TableName & " " & Constraint, Nothing, False, True, EnumConnectionType.None)

            'Daten checken
            If tblTable.Rows.Count > 0 Then
                ' After a failed DBRead, tblTable is either Nothing or an empty table; Nothing
                ' makes Rows throw and the Catch returns Nothing, and an empty table takes the
                ' Else branch.
                Return tblTable.Rows(0).Item(ColumnName)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs the same query as DBGetValue but collects the column from every row, in result order,
    ''' into an ArrayList. An empty result gives an empty list; an exception gives Nothing.
    ''' </summary>
    Public Shared Function DBGetValues(ByRef DBConnection As IDbConnection, ByVal TableName As String, ByVal ColumnName As String, Optional ByVal Constraint As String = Nothing) As ArrayList
        Try
            Dim tblTable As DataTable = Nothing
            Dim lstResult As New ArrayList
            Const strCommandStart As String = "SELECT "
            Const strCommandFrom As String = " FROM "

            'Constraint Check
            Constraint = NINS(Constraint).Trim
            If Constraint.Length > 0 AndAlso Not Constraint.ToUpper.StartsWith("WHERE") Then
                Constraint = "WHERE " & Constraint
            End If

            'Daten lesen
            DBRead(DBConnection, tblTable, strCommandStart & ColumnName & strCommandFrom & TableName & " " & Constraint, Nothing, False, True, EnumConnectionType.None)

            'Daten checken
            For i As Integer = 0 To tblTable.Rows.Count - 1
                lstResult.Add(tblTable.Rows(i).Item(ColumnName))
            Next
            Return lstResult
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function


#Region "DBRead/DBExecute"

#Region "Read"

    ''' <summary>
    ''' Streaming variant that hands back an open data reader instead of a table. The reader is
    ''' created with CommandBehavior.CloseConnection, so the caller owns it and closing it closes
    ''' the connection. Any reader passed in is closed first, so one variable can be reused across
    ''' calls.
    ''' </summary>
    Public Shared Function DBRead(ByRef DBConnection As IDbConnection, ByRef DBReader As IDataReader, ByVal CommandString As String, Optional ByVal ParameterList As ArrayList = Nothing, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal AutoCloseConnection As Boolean = True, Optional ConnectionType As EnumConnectionType = EnumConnectionType.None) As Boolean
        Dim DBCommand As IDbCommand = Nothing

        'Determine connection type & Create Objects
        If TypeOf DBConnection Is OleDbConnection Then
            WriteDebug("DBRead: OleDbConnection")
            DBCommand = New OleDbCommand
            If DBConnection.ConnectionString.IndexOf("DB2") > 0 Then
                ConnectionType = EnumConnectionType.DB2
            End If

        ElseIf TypeOf DBConnection Is OracleConnection Then
            WriteDebug("DBRead: OracleConnection")
            DBCommand = New OracleCommand
            ConnectionType = EnumConnectionType.Oracle

        ElseIf TypeOf DBConnection Is SAConnection Then
            WriteDebug("DBRead: SAConnection")
            DBCommand = New SACommand
        ElseIf TypeOf DBConnection Is OdbcConnection Then
            WriteDebug("DBRead: OdbcConnection")
            DBCommand = New OdbcCommand
            ConnectionType = EnumConnectionType.MySQL


        End If
        WriteDebug("DBRead: ConnectionType " & ConnectionType.ToString)

        'DBRead
        Try
            'DBReader auf Closed prüfen
            If Not DBReader Is Nothing Then
                ' A reader from an earlier DBRead was opened with CommandBehavior.CloseConnection,
                ' so closing it here also closes its connection before the new command runs.
                DBReader.Close()
            End If

            'CommandObject setzen
            With DBCommand
                .CommandTimeout = 600 'Set CommandTimeout to 10 Minutes
                .CommandType = CommandType.Text
                ' The text is rewritten for the dialect first, so bracketed names, LIKE wildcards
                ' and function names suit the target database.
                .CommandText = DBCorrectCommandString(CommandString, ConnectionType)
                .Connection = DBConnection
                WriteDebug("DBRead: CommandText " & .CommandText)
                WriteDebug("DBRead: Connection " & HidePassword(.Connection.ConnectionString))
            End With

            'Parameter setzen
            If Not ParameterList Is Nothing Then
                For Each DBParameterItem As IDataParameter In ParameterList
                    ' InsertBrackets renames the caller's parameter objects in place, for example
                    ' "@Name" to "[@Name]". MakeBrackets leaves an already bracketed name
                    ' unchanged, so repeating the call does not add a second pair.
                    If InsertBrackets Then DBParameterItem.ParameterName = MakeBrackets(DBParameterItem.ParameterName)
                    DBCommand.Parameters.Add(DBParameterItem)
                Next
            End If

            'Connection öffnen
            If DBConnection.State = ConnectionState.Closed Then
                ' The connection stays open after this method returns and closes only when the
                ' caller closes the reader.
                DBConnection.Open()
            End If

            'DBReader Abfüllen
            DBReader = DBCommand.ExecuteReader(CommandBehavior.CloseConnection)
            WriteDebug("DBRead: DBReader")
            Return True
        Catch ex As Exception
            WriteDebug("DBRead: " & ex.Message)
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            If DBNothingOnError Then DBReader = Nothing
            Return False
        Finally
            If Not DBCommand Is Nothing Then
                DBCommand.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Table variant that fills a DataSet through the provider's data adapter and returns its first
    ''' table in DBTable. It returns True on success and False after logging on failure. The
    ''' connection is closed after a successful fill whatever AutoCloseConnection says; the flag
    ''' only matters on the failure path in Finally.
    ''' </summary>
    Public Shared Function DBRead(ByRef DBConnection As IDbConnection, ByRef DBTable As DataTable, ByVal CommandString As String, Optional ByVal ParameterList As ArrayList = Nothing, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal AutoCloseConnection As Boolean = True, Optional ConnectionType As EnumConnectionType = EnumConnectionType.None) As Boolean
        Dim DBCommand As IDbCommand = Nothing
        Dim DBAdapter As IDataAdapter = Nothing
        Dim DBResultSet As DataSet = Nothing

        'Determine connection type & Create Objects
        If TypeOf DBConnection Is OleDbConnection Then
            WriteDebug("DBRead: OleDbConnection")
            DBCommand = New OleDbCommand
            DBAdapter = New OleDbDataAdapter
            If DBConnection.ConnectionString.IndexOf("DB2") > 0 Then
                ConnectionType = EnumConnectionType.DB2
            End If

        ElseIf TypeOf DBConnection Is OracleConnection Then
            WriteDebug("DBRead: OracleConnection")
            DBCommand = New OracleCommand
            DBAdapter = New OracleDataAdapter
            ConnectionType = EnumConnectionType.Oracle

        ElseIf TypeOf DBConnection Is SAConnection Then
            WriteDebug("DBRead: SAConnection")
            DBCommand = New SACommand
            DBAdapter = New SADataAdapter
        ElseIf TypeOf DBConnection Is OdbcConnection Then
            WriteDebug("DBRead: OdbcConnection")
            DBCommand = New OdbcCommand
            DBAdapter = New OdbcDataAdapter
            ConnectionType = EnumConnectionType.MySQL


        End If
        WriteDebug("DBRead: ConnectionType " & ConnectionType.ToString)

        'DBRead
        Try
            'Parameter setzen
            If Not ParameterList Is Nothing Then
                ' Parameters are attached before the text is set. For providers with positional
                ' "?" markers, the list order must match the order of the markers in the
                ' statement.
                For Each DBParameterItem As IDataParameter In ParameterList
                    If InsertBrackets Then DBParameterItem.ParameterName = MakeBrackets(DBParameterItem.ParameterName)
                    DBCommand.Parameters.Add(DBParameterItem)
                Next
            End If

            'CommandObject setzen
            With DBCommand
                .CommandTimeout = 600 'Set CommandTimeout to 10 Minutes
                .CommandType = CommandType.Text
                .CommandText = DBCorrectCommandString(CommandString, ConnectionType)
                .Connection = DBConnection
                WriteDebug("DBRead: CommandText " & .CommandText)
                WriteDebug("DBRead: Connection " & HidePassword(.Connection.ConnectionString))
            End With

            'DataAdapter setzen
            CType(DBAdapter, IDbDataAdapter).SelectCommand = DBCommand

            'Connection öffnen
            If DBConnection.State = ConnectionState.Closed Then
                DBConnection.Open()
            End If

            'Datatable Abfüllen
            DBTable = New DataTable
            ' DBTable is first replaced with an empty table, so a failure during Fill leaves the
            ' caller an empty table rather than old data (or Nothing with DBNothingOnError); the
            ' next lines put in the filled result.
            DBResultSet = New DataSet
            DBAdapter.Fill(DBResultSet)
            ' Only the first result table is returned; further result sets of a batch are not
            ' passed on.
            DBTable = DBResultSet.Tables(0)

            'Connection schliessen
            If DBConnection.State <> ConnectionState.Closed Then
                ' Closing straight after the fill leaves the returned table as disconnected data;
                ' using it needs no open connection.
                DBConnection.Close()
            End If

            'Ergebnis
            WriteDebug("DBRead: DBTable")
            Return True
        Catch ex As Exception
            WriteDebug("DBRead: " & ex.Message)
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            If DBNothingOnError Then DBTable = Nothing
            Return False
        Finally
            'Connection schliessen
            If AutoCloseConnection = True AndAlso DBConnection.State <> ConnectionState.Closed Then
                DBConnection.Close()
            End If
            If Not DBCommand Is Nothing Then
                'release the caller's parameters, so that its list can go into the next command
                DBCommand.Parameters.Clear()
                DBCommand.Dispose()
            End If
            DBAdapter = Nothing
            DBResultSet = Nothing
        End Try
    End Function

#End Region

#Region "Execute"

    ''' <summary>
    ''' Runs a non-query statement and returns ExecuteNonQuery's row count, or -1 for an unknown
    ''' connection type or any exception. ADO.NET providers also return -1 for statements that
    ''' report no row count, so -1 alone does not prove failure. Unlike DBRead, the dialect comes
    ''' only from the ConnectionType argument and is not derived from the connection's class.
    ''' </summary>
    Public Shared Function DBExecute(ByRef DBConnection As IDbConnection, ByVal CommandString As String, Optional ByVal ParameterList As ArrayList = Nothing, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal AutoCloseConnection As Boolean = True, Optional ConnectionType As EnumConnectionType = EnumConnectionType.None, Optional ConstraintList As ArrayList = Nothing) As Integer
        Dim DBCommand As IDbCommand = Nothing

        'Execute
        Try

            'create OleDb Command
            If TypeOf DBConnection Is OleDbConnection Then
                WriteDebug("DBExecute: OleDbConnection")
                DBCommand = New OleDbCommand
            ElseIf TypeOf DBConnection Is OracleConnection Then
                WriteDebug("DBExecute: OracleConnection")
                DBCommand = New OracleCommand
            ElseIf TypeOf DBConnection Is SAConnection Then
                WriteDebug("DBExecute: SAConnection")
                DBCommand = New SACommand
            ElseIf TypeOf DBConnection Is OdbcConnection Then
                WriteDebug("DBExecute: OdbcConnection")
                DBCommand = New OdbcCommand
            Else
                ' Other connection classes are rejected before any command is built. The Finally
                ' still runs and closes the connection if it was open and AutoCloseConnection is
                ' set.
                WriteDebug("DBExecute: Unknown")
                Return -1
            End If

            'CommandObject setzen
            With DBCommand
                .CommandTimeout = 600 'Set CommandTimeout to 10 Minutes
                .CommandType = CommandType.Text
                .CommandText = DBCorrectCommandString(CommandString, ConnectionType)
                .Connection = DBConnection
                WriteDebug("DBExecute: CommandText" & .CommandText)
                WriteDebug("DBExecute: Connection" & HidePassword(.Connection.ConnectionString))
            End With

            'Set Parameter
            If Not ParameterList Is Nothing Then
                ' ParameterList is attached before ConstraintList, matching DBUpdate's statement,
                ' where the SET markers come before the WHERE markers.
                For Each DBParameterItem As IDataParameter In ParameterList
                    If InsertBrackets Then DBParameterItem.ParameterName = MakeBrackets(DBParameterItem.ParameterName)
                    DBCommand.Parameters.Add(DBParameterItem)
                Next
            End If

            'Set Constraint
            If Not ConstraintList Is Nothing Then
                For Each DBParameterItem As IDataParameter In ConstraintList
                    If InsertBrackets Then DBParameterItem.ParameterName = MakeBrackets(DBParameterItem.ParameterName)
                    DBCommand.Parameters.Add(DBParameterItem)
                Next
            End If

            'Open Connection
            If DBConnection.State = ConnectionState.Closed Then
                ' Opened only if closed, so with AutoCloseConnection False several DBExecute calls
                ' can share one open connection, which the caller then has to close.
                DBConnection.Open()
            End If

            'Execute DBStatement
            Return DBCommand.ExecuteNonQuery
        Catch ex As Exception
            WriteDebug("DBExecute: " & ex.Message)
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return -1
        Finally
            'close Connection
            If AutoCloseConnection = True AndAlso DBConnection.State <> ConnectionState.Closed Then
                ' Finally runs after the Return value has been computed, so the connection is
                ' closed only after the statement has executed.
                DBConnection.Close()
            End If
            If Not DBCommand Is Nothing Then
                DBCommand.Dispose()
            End If
        End Try
    End Function

#End Region

#End Region

#Region "Copy"

    Public Shared Function DBSCopy(ByVal TableSource As String, ByVal TableTarget As String, ByVal DBParameterList As ArrayList, Optional ByVal EmptyTargetOnly As Boolean = False) As Boolean
        Return DBCopy(DB, TableSource, TableTarget, DBParameterList, EmptyTargetOnly)
    End Function
    ''' <summary>
    ''' Copies rows from TableSource to TableTarget, filtered by the WHERE clause built from
    ''' DBParameterList. With EmptyTargetOnly, the copy is refused (False) when the target already
    ''' has rows matching the same filter. Each source row becomes one parameterised INSERT over the
    ''' non-auto-increment columns found in the schema. A row whose insert reports 0 or fewer rows
    ''' sets the result to False while the loop continues, so False can follow a partial copy.
    ''' </summary>
    Public Shared Function DBCopy(ByRef DBConnection As IDbConnection, ByVal TableSource As String, ByVal TableTarget As String, ByVal DBParameterList As ArrayList, Optional ByVal EmptyTargetOnly As Boolean = False) As Boolean
        Try
            Dim DBColumns As DataTable = Nothing
            Dim dtSource As DataTable = Nothing
            Dim DBParameterListKopieren As New ArrayList
            Dim OleDbTypeColumn As System.Data.OleDb.OleDbType
            Dim blnResult As Boolean = True

            'Ziel leeren?
            If EmptyTargetOnly = True Then
                ' The same parameter objects serve both reads, which works because DBRead clears
                ' them from its command in Finally. This first read brackets their names in place,
                ' and they stay bracketed for the source read.
                DBRead(DBConnection, dtSource, "SELECT * FROM " & TableTarget & " " & DBParameter(DBParameterList).WhereList, DBParameterList, True)
                If dtSource.Rows.Count > 0 Then Return False
            End If

            'read Source
            DBRead(DBConnection, dtSource, "SELECT * FROM " & TableSource & " " & DBParameter(DBParameterList).WhereList, DBParameterList, False)
            ' The source read overwrites dtSource. If it failed, dtSource may be Nothing or empty,
            ' which ends in False.
            If dtSource.Rows.Count > 0 Then
                'get columns
                DBColumns = Database.DBColumns(DBConnection, TableSource)

                'move rows
                For i As Integer = 0 To dtSource.Rows.Count - 1

                    ' The list is reused for every row and cleared first, so each INSERT carries
                    ' only the current row's values.
                    DBParameterListKopieren.Clear()

                    'process columns
                    For iCol As Integer = 0 To DBColumns.Rows.Count - 1
                        ' DBColumns rows follow the layout defined in DBColumns: Item(0) is
                        ' COLUMN_NAME, Item(3) DATA_TYPE and Item(5) CHARACTER_MAXIMUM_LENGTH. A
                        ' schema column missing from the source result is skipped.
                        If Not dtSource.Columns.Item(DBColumns.Rows(iCol).Item(0)) Is Nothing Then
                            ' AutoIncrement is read from the filled DataTable column, so only
                            ' columns the provider marks that way are left out of the INSERT.
                            If dtSource.Columns.Item(NINS(DBColumns.Rows(iCol).Item(0))).AutoIncrement = False Then
                                ' DATA_TYPE is taken as an OleDbType number whatever the provider.
                                ' Only VarChar columns pass their maximum length as Size; other
                                ' types get Size 0.
                                OleDbTypeColumn = NINI(DBColumns.Rows(iCol).Item(3))
                                Select Case OleDbTypeColumn
                                    Case Data.OleDb.OleDbType.VarChar
                                        DBParameterAdd(DBConnection, DBParameterListKopieren, dtSource.Rows(i).Item(DBColumns.Rows(iCol).Item(0)), CStr(DBColumns.Rows(iCol).Item(0)), OleDbTypeColumn, NINI(DBColumns.Rows(iCol).Item(5)))
                                    Case Else
                                        DBParameterAdd(DBConnection, DBParameterListKopieren, dtSource.Rows(i).Item(DBColumns.Rows(iCol).Item(0)), CStr(DBColumns.Rows(iCol).Item(0)), OleDbTypeColumn)
                                End Select
                            End If
                        End If
                    Next
                    ' A row with no copyable columns is not inserted and marks the result False.
                    If DBParameterListKopieren.Count > 0 Then
                        If DBExecute(DBConnection, "INSERT INTO " & TableTarget & "(" & DBParameter(DBParameterListKopieren).ParameterList & ") VALUES (" & DBParameter(DBParameterListKopieren).ValueList & ")", DBParameterListKopieren) <= 0 Then
                            blnResult = False
                        End If
                    Else
                        blnResult = False
                    End If

                Next
            Else
                ' An empty source, including one emptied by the filter, gives False.
                blnResult = False
            End If

            'return
            Return blnResult
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return False
        End Try

    End Function

    Public Shared Function DBSCopy(ByVal TableSource As String, ByVal TableTarget As String, Optional ByVal Constraint As String = Nothing, Optional ByVal EmptyTargetOnly As Boolean = False) As Boolean
        Return DBCopy(DB, TableSource, TableTarget, Constraint, EmptyTargetOnly)
    End Function
    ''' <summary>
    ''' Variant of DBCopy that filters with a constraint string. The constraint is appended after "
    ''' WHERE ", so it must not carry the keyword itself, unlike DBGetValue. It applies to both the
    ''' target check and the source read, and rows are then copied as in the parameter-list variant.
    ''' </summary>
    Public Shared Function DBCopy(ByRef DBConnection As IDbConnection, ByVal TableSource As String, ByVal TableTarget As String, Optional ByVal Constraint As String = Nothing, Optional ByVal EmptyTargetOnly As Boolean = False) As Boolean
        Try
            Dim SQL As String = String.Empty
            Dim DBColumns As DataTable = Nothing
            Dim dtSource As DataTable = Nothing
            Dim DBParameterListKopieren As New ArrayList
            Dim OleDbTypeColumn As System.Data.OleDb.OleDbType
            Dim blnResult As Boolean = True

            'Ziel leeren?
            If EmptyTargetOnly = True Then
                SQL = "SELECT * FROM " & TableTarget
                If NINS(Constraint).Length > 0 Then
                    SQL = SQL & " WHERE " & Constraint
                End If
                DBRead(DBConnection, dtSource, SQL)
                ' A non-empty target makes the copy return False before the source is read.
                If dtSource.Rows.Count > 0 Then Return False
            End If

            'read Source
            SQL = "SELECT * FROM " & TableSource
            If NINS(Constraint).Length > 0 Then
                SQL = SQL & " WHERE " & Constraint
            End If
            DBRead(DBConnection, dtSource, SQL)

            If dtSource.Rows.Count > 0 Then
                'get columns
                DBColumns = Database.DBColumns(DBConnection, TableSource)

                'move rows
                For i As Integer = 0 To dtSource.Rows.Count - 1

                    DBParameterListKopieren.Clear()

                    'process columns
                    For iCol As Integer = 0 To DBColumns.Rows.Count - 1
                        If dtSource.Columns.Item(DBColumns.Rows(iCol).Item(0)) IsNot Nothing Then
                            If dtSource.Columns.Item(NINS(DBColumns.Rows(iCol).Item(0))).AutoIncrement = False Then
                                OleDbTypeColumn = NINI(DBColumns.Rows(iCol).Item(3))
                                Select Case OleDbTypeColumn
                                    Case Data.OleDb.OleDbType.VarChar
                                        DBParameterAdd(DBConnection, DBParameterListKopieren, dtSource.Rows(i).Item(DBColumns.Rows(iCol).Item(0)), CStr(DBColumns.Rows(iCol).Item(0)), OleDbTypeColumn, NINI(DBColumns.Rows(iCol).Item(5)))
                                    Case Else
                                        DBParameterAdd(DBConnection, DBParameterListKopieren, dtSource.Rows(i).Item(DBColumns.Rows(iCol).Item(0)), CStr(DBColumns.Rows(iCol).Item(0)), OleDbTypeColumn)
                                End Select
                            End If
                        End If
                    Next
                    If DBParameterListKopieren.Count > 0 Then
                        ' Example: a source row with columns Name (VarChar 50) and Age on an OleDb
                        ' connection gives "INSERT INTO T(Name, Age) VALUES (?,?)", with the
                        ' parameters in schema column order.
                        If DBExecute(DBConnection, "INSERT INTO " & TableTarget & "(" & DBParameter(DBParameterListKopieren).ParameterList & ") VALUES (" & DBParameter(DBParameterListKopieren).ValueList & ")", DBParameterListKopieren) <= 0 Then blnResult = False
                    Else
                        blnResult = False
                    End If

                Next
            Else
                blnResult = False
            End If

            'return
            Return blnResult
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return False
        End Try

    End Function

#End Region

#Region "Columns"

    ''' <summary>
    ''' Returns one row per column of TableName in a fixed six-column layout, merged from the
    ''' provider's "Columns" schema collection. MissingSchemaAction.Ignore drops extra schema
    ''' columns, and columns the provider does not supply stay DBNull. DATA_TYPE_NAME is filled by
    ''' casting the numeric DATA_TYPE to the provider's own type enum and taking its name. Unknown
    ''' connection types and errors give Nothing. Finally closes the connection even if it was open
    ''' before the call.
    ''' </summary>
    Public Shared Function DBColumns(ByRef DBConnection As IDbConnection, ByVal TableName As String) As DataTable
        Try
            Try
                'Connection öffnen
                If DBConnection.State <> ConnectionState.Open Then
                    DBConnection.Open()
                End If

                'Column Table aufbauen
                Dim FieldsAll As New DataTable
                Dim Fields As DataTable
                ' Position matters: DBCopy, GetOleDbType and GetOleDbSize read these columns by
                ' index (0 name, 3 type, 5 length).
                With FieldsAll.Columns
                    .Add("COLUMN_NAME")
                    .Add("COLUMN_FLAGS", GetType(Integer))
                    .Add("IS_NULLABLE", GetType(Boolean))
                    .Add("DATA_TYPE", GetType(Integer))
                    .Add("DATA_TYPE_NAME")
                    .Add("CHARACTER_MAXIMUM_LENGTH", GetType(Long))
                End With

                'read Columns
                Dim i As Integer
                If TypeOf DBConnection Is OleDbConnection Then
                    WriteDebug("DBColumns: OleDbConnection")
                    ' For OleDb, the third restriction of the Columns collection is the table
                    ' name, with catalog and schema left open.
                    Fields = DirectCast(DBConnection, OleDbConnection).GetSchema("Columns", {Nothing, Nothing, TableName})
                    FieldsAll.Merge(Fields, False, MissingSchemaAction.Ignore)
                    For i = 0 To FieldsAll.Rows.Count - 1
                        With FieldsAll.Rows(i)
                            Dim DataType As OleDbType = CType(.Item("DATA_TYPE"), OleDbType)
                            .Item("DATA_TYPE_NAME") = DataType.ToString
                        End With
                    Next
                ElseIf TypeOf DBConnection Is OracleConnection Then
                    WriteDebug("DBColumns: OracleConnection")
                    Fields = DirectCast(DBConnection, OracleConnection).GetSchema("Columns", {Nothing, Nothing, TableName})
                    FieldsAll.Merge(Fields, False, MissingSchemaAction.Ignore)
                    For i = 0 To FieldsAll.Rows.Count - 1
                        With FieldsAll.Rows(i)
                            Dim DataType As OracleType = CType(.Item("DATA_TYPE"), OracleType)
                            .Item("DATA_TYPE_NAME") = DataType.ToString
                        End With
                    Next
                ElseIf TypeOf DBConnection Is SAConnection Then
                    WriteDebug("DBColumns: SAConnection")
                    Fields = DirectCast(DBConnection, SAConnection).GetSchema("Columns", {Nothing, Nothing, TableName})
                    FieldsAll.Merge(Fields, False, MissingSchemaAction.Ignore)
                    For i = 0 To FieldsAll.Rows.Count - 1
                        With FieldsAll.Rows(i)
                            Dim DataType As iAnywhere.Data.SQLAnywhere.SADbType = CType(.Item("DATA_TYPE"), iAnywhere.Data.SQLAnywhere.SADbType)
                            .Item("DATA_TYPE_NAME") = DataType.ToString
                        End With
                    Next
                ElseIf TypeOf DBConnection Is OdbcConnection Then
                    WriteDebug("DBColumns: OdbcConnection")
                    Fields = DirectCast(DBConnection, OdbcConnection).GetSchema("Columns", {Nothing, Nothing, TableName})
                    FieldsAll.Merge(Fields, False, MissingSchemaAction.Ignore)
                    For i = 0 To FieldsAll.Rows.Count - 1
                        With FieldsAll.Rows(i)
                            Dim DataType As System.Data.Odbc.OdbcType = CType(.Item("DATA_TYPE"), System.Data.Odbc.OdbcType)
                            .Item("DATA_TYPE_NAME") = DataType.ToString
                        End With
                    Next
                Else
                    WriteDebug("DBColumns: Unknown")
                    Return Nothing
                End If
                Return FieldsAll
            Catch ex As Exception
                WriteDebug("DBColumns: " & ex.Message)
                Return Nothing
            End Try
        Finally
            'Connection schliessen
            If DBConnection.State <> ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
    End Function

    'tables
    Public Shared Function DBTables(ByRef DBConnection As IDbConnection) As DataTable
        ' Lists base tables and views in one table with TABLE_NAME, TABLE_TYPE and DATE_CREATED.
        ' Like DBColumns, it opens the connection if needed and closes it in Finally, and it
        ' returns Nothing for unknown connection types or errors.
        Try
            Try
                'Tabelle erstellen
                Dim TablesAll As New DataTable
                Dim TablesTable As DataTable
                Dim TablesView As DataTable
                With TablesAll.Columns
                    .Add("TABLE_NAME")
                    .Add("TABLE_TYPE")
                    .Add("DATE_CREATED", GetType(Date))
                End With

                'Connection öffnen
                If DBConnection.State <> ConnectionState.Open Then DBConnection.Open()

                'Tabellen-Daten lesen
                If TypeOf DBConnection Is OleDbConnection Then
                    WriteDebug("DBTables: OleDbConnection")
                    ' The fourth restriction value is the table type, so the two calls fetch base
                    ' tables and views separately.
                    TablesTable = DirectCast(DBConnection, OleDbConnection).GetSchema("Tables", {Nothing, Nothing, Nothing, "TABLE"})
                    TablesView = DirectCast(DBConnection, OleDbConnection).GetSchema("Tables", {Nothing, Nothing, Nothing, "VIEW"})
                ElseIf TypeOf DBConnection Is OracleConnection Then
                    WriteDebug("DBTables: OracleConnection")
                    TablesTable = DirectCast(DBConnection, OracleConnection).GetSchema("Tables", {Nothing, Nothing, Nothing, "TABLE"})
                    TablesView = DirectCast(DBConnection, OracleConnection).GetSchema("Tables", {Nothing, Nothing, Nothing, "VIEW"})
                ElseIf TypeOf DBConnection Is SAConnection Then
                    WriteDebug("DBTables: SAConnection")
                    TablesTable = DirectCast(DBConnection, SAConnection).GetSchema("Tables", {Nothing, Nothing, Nothing, "TABLE"})
                    TablesView = DirectCast(DBConnection, SAConnection).GetSchema("Tables", {Nothing, Nothing, Nothing, "VIEW"})
                ElseIf TypeOf DBConnection Is OdbcConnection Then
                    WriteDebug("DBTables: OdbcConnection")
                    TablesTable = DirectCast(DBConnection, OdbcConnection).GetSchema("Tables", {Nothing, Nothing, Nothing, "TABLE"})
                    TablesView = DirectCast(DBConnection, OdbcConnection).GetSchema("Tables", {Nothing, Nothing, Nothing, "VIEW"})
                Else
                    WriteDebug("DBTables: Unknown")
                    Return Nothing
                End If
                ' Merging into a table without a primary key appends rows, so base tables come
                ' first and views follow. Schema columns other than the three defined above are
                ' ignored.
                TablesAll.Merge(TablesTable, False, MissingSchemaAction.Ignore)
                TablesAll.Merge(TablesView, False, MissingSchemaAction.Ignore)

                'Tabellenstruktur zurückgeben
                Return TablesAll
            Catch ex As Exception
                WriteDebug("DBTables: " & ex.Message)
                Return Nothing
            End Try
        Finally
            'Connection schliessen
            If DBConnection.State <> ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
    End Function

#End Region

#Region "Parameters"

    ''' <summary>
    ''' Looks up FieldName in a table shaped like DBColumns' result and returns its character
    ''' maximum length, but only when the column maps to OleDbType VarChar. Every other type, a
    ''' missing column or an error gives 0. Example: a _Char column of length 40 gives 40; at length
    ''' 300 it maps to LongVarChar and gives 0.
    ''' </summary>
    Public Shared Function GetOleDbSize(ByVal TableScheme As DataTable, ByVal FieldName As String) As Integer
        Try
            Dim TableSchemeRow As DataRow() = TableScheme.Select("COLUMN_NAME='" & FieldName & "'")
            If TableSchemeRow.Length > 0 Then
                Dim DBFieldType As OleDb.OleDbType = GetOleDbType(CType(NINI(TableSchemeRow(0).Item(3)), Database.EnumFieldType), NINI(TableSchemeRow(0).Item(5)))
                If DBFieldType = Data.OleDb.OleDbType.VarChar Then
                    Return NINI(TableSchemeRow(0).Item(5))
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as GetOleDbSize, returning the mapped OleDbType; IUnknown means not found or not
    ''' mapped.
    ''' </summary>
    Public Shared Function GetOleDbType(ByVal TableScheme As DataTable, ByVal FieldName As String) As OleDb.OleDbType
        Try
            Dim TableSchemeRow As DataRow() = TableScheme.Select("COLUMN_NAME='" & FieldName & "'")
            If TableSchemeRow.Length > 0 Then
                Return GetOleDbType(CType(NINI(TableSchemeRow(0).Item(3)), Database.EnumFieldType), NINI(TableSchemeRow(0).Item(5)))
            Else
                Return Data.OleDb.OleDbType.IUnknown
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return Data.OleDb.OleDbType.IUnknown
        End Try
    End Function

    ''' <summary>
    ''' Maps the field codes to OleDbType; for the two text codes the size decides between VarChar
    ''' and LongVarChar.
    ''' </summary>
    Public Shared Function GetOleDbType(ByVal Type As Database.EnumFieldType, Optional ByVal Size As Integer = 0) As OleDb.OleDbType
        Try
            Select Case Type
                Case EnumFieldType._SmallInt
                    Return OleDb.OleDbType.SmallInt
                Case EnumFieldType._Integer
                    Return OleDb.OleDbType.Integer
                Case EnumFieldType._Double
                    Return OleDb.OleDbType.Double
                Case EnumFieldType._Date
                    Return OleDb.OleDbType.DBTimeStamp
                Case EnumFieldType._UnsignedTinyInt
                    Return OleDb.OleDbType.TinyInt
                Case EnumFieldType._Char
                    ' Example: _Char with Size 255 gives VarChar, and 256 gives LongVarChar.
                    If Size > 255 Then
                        Return OleDb.OleDbType.LongVarChar
                    Else
                        Return OleDb.OleDbType.VarChar
                    End If
                Case EnumFieldType._WChar
                    ' _WChar uses another rule: any positive size gives VarChar, and only a size
                    ' of 0 or less gives LongVarChar. Example: Size 4000 gives VarChar.
                    If Size > 0 Then
                        Return OleDb.OleDbType.VarChar
                    Else
                        Return OleDb.OleDbType.LongVarChar
                    End If
                Case EnumFieldType._DBTimeStamp
                    Return OleDb.OleDbType.DBTimeStamp
                Case Else
                    Return OleDb.OleDbType.IUnknown
            End Select
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return OleDb.OleDbType.IUnknown
        End Try

    End Function

#Region "DBCommand"

    ''' <summary>
    ''' Prepares a caller-owned command for the connection and opens the connection if it is closed,
    ''' leaving it open for the caller to close. Unlike DBRead and DBExecute, the text is used as
    ''' given, without DBCorrectCommandString. Errors go only to the debug trace and give False.
    ''' </summary>
    Public Shared Function DBCommandSet(ByRef DBConnection As IDbConnection, ByRef DBCommand As IDbCommand, ByVal CommandString As String) As Boolean
        Try
            With DBCommand
                .CommandTimeout = 600 'Set CommandTimeout to 10 Minutes
                .CommandType = CommandType.Text
                .CommandText = CommandString
                .Connection = DBConnection

                WriteDebug("DBCommandSet: CommandText" & CommandString)
                WriteDebug("DBCommandSet: Connection" & HidePassword(DBConnection.ConnectionString))
            End With


            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Return True
        Catch ex As Exception
            WriteDebug("DBCommandSet: " & ex.Message)
            Return False
        End Try

    End Function

#End Region

#Region "DBParameterAdd"

    Public Shared Function DBSParameterAdd(ByRef DBArrayList As ArrayList, ByVal Value As Object, ByVal name As String, ByVal Type As Data.OleDb.OleDbType, Optional ByVal Size As Integer = 0, Optional ByVal CheckUpdate As Boolean = False) As Boolean
        Return DBParameterAdd(DB, DBArrayList, Value, name, Type, Size, CheckUpdate)
    End Function

    ''' <summary>
    ''' OleDbType front end. A temporary OleDbParameter converts the OleDbType into the matching
    ''' DbType, and the DbType overload builds the real provider parameter. The OleDbType therefore
    ''' only serves this conversion, even when DBConnection is not OleDb.
    ''' </summary>
    Public Shared Function DBParameterAdd(ByVal DBConnection As IDbConnection, ByRef DBArrayList As ArrayList, ByVal Value As Object, ByVal name As String, ByVal Type As Data.OleDb.OleDbType, Optional ByVal Size As Integer = 0, Optional ByVal CheckUpdate As Boolean = False) As Boolean
        Try
            Dim DBParameterCommand As System.Data.OleDb.OleDbParameter = New System.Data.OleDb.OleDbParameter
            DBParameterCommand.OleDbType = Type
            WriteDebug("DBParameterAdd: OleDbParameter " & name & "@" & Type.ToString)
            Return DBParameterAdd(DBConnection, DBArrayList, Value, name, DBParameterCommand.DbType, Size, CheckUpdate)
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends a provider-specific parameter matching the connection's class, with name, DbType,
    ''' value and size set. With CheckUpdate, an existing parameter of the same name only gets its
    ''' value replaced and nothing is appended, so its type and size stay as first set. Unknown
    ''' connection types give False and append nothing.
    ''' </summary>
    Public Shared Function DBParameterAdd(ByVal DBConnection As IDbConnection, ByRef DBArrayList As ArrayList, ByVal Value As Object, ByVal Name As String, ByVal Type As Data.DbType, Optional ByVal Size As Integer = 0, Optional ByVal CheckUpdate As Boolean = False) As Boolean
        Try
            If CheckUpdate Then
                If DBParameterUpdate(DBArrayList, Value, Name) Then
                    Return True
                End If
            End If

            If TypeOf DBConnection Is OleDbConnection Then
                Dim DBParameterCommand As OleDbParameter = New OleDbParameter
                With DBParameterCommand
                    ' OleDb and SQL Anywhere names keep any brackets and get an "@" prefix; ODBC
                    ' strips brackets before adding "@", and Oracle strips them and uses ":".
                    ' DBParameter later removes these prefixes when it turns names into column
                    ' lists.
                    .ParameterName = "@" & Name
                    .DbType = Type
                    .Value = Value
                    .Size = Size
                End With

                WriteDebug("DBParameterAdd: OleDbParameter " & Name & "@" & Type.ToString)
                DBArrayList.Add(DBParameterCommand)
            ElseIf TypeOf DBConnection Is OdbcConnection Then
                Dim DBParameterCommand As OdbcParameter = New OdbcParameter
                With DBParameterCommand
                    .ParameterName = "@" & Name.Replace("[", String.Empty).Replace("]", String.Empty)
                    .DbType = Type
                    .Value = Value
                    .Size = Size
                End With

                WriteDebug("DBParameterAdd: OdbcParameter " & Name & "@" & Type.ToString)
                DBArrayList.Add(DBParameterCommand)
            ElseIf TypeOf DBConnection Is OracleConnection Then
                Dim DBParameterCommand As OracleParameter = New OracleParameter
                With DBParameterCommand
                    ' Oracle parameters are not OleDb, SQL Anywhere or ODBC parameters, so
                    ' DBParameter emits their own ":Name" as the marker instead of "?".
                    .ParameterName = ":" & Name.Replace("[", String.Empty).Replace("]", String.Empty)
                    .DbType = Type
                    .Value = Value
                    .Size = Size
                End With

                WriteDebug("DBParameterAdd: OdbcParameter " & Name & "@" & Type.ToString)
                DBArrayList.Add(DBParameterCommand)
            ElseIf TypeOf DBConnection Is SAConnection Then
                Dim DBParameterCommand As SAParameter = New SAParameter
                With DBParameterCommand
                    .ParameterName = "@" & Name
                    .DbType = Type
                    .Value = Value
                    .Size = Size
                    If .SADbType = CType(19, SADbType) Then .SADbType = CType(36, SADbType)
                End With

                WriteDebug("DBParameterAdd: SAParameter " & Name & "@" & Type.ToString)
                DBArrayList.Add(DBParameterCommand)
            Else
                WriteDebug("DBParameterAdd: Unkown")
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteDebug("DBParameterAdd: " & ex.Message)
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return False
        End Try
    End Function

#End Region

#Region "DBMakeParameter"

    Public Shared Function DBParameterUpdate(ByRef DBArrayList As ArrayList, ByVal Value As Object, ByVal name As String) As Boolean
        Try
            Dim CheckField As String = String.Empty

            For i As Integer = 0 To DBArrayList.Count - 1
                CheckField = (CType(DBArrayList.Item(i), IDataParameter).ParameterName.ToUpper).Trim
                CheckField = CheckField.Replace("@", String.Empty)
                CheckField = CheckField.Replace(":", String.Empty)
                CheckField = CheckField.Replace("[", String.Empty)
                CheckField = CheckField.Replace("]", String.Empty)
                If CheckField = name.Trim.ToUpper Then
                    CType(DBArrayList.Item(i), IDataParameter).Value = Value
                    WriteDebug("DBParameterUpdate: " & name)
                    Return True
                End If
            Next
            WriteDebug("DBParameterUpdate: Unkown")
            Return False
        Catch ex As Exception
            WriteDebug("DBParameterUpdate: " & ex.Message)
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return False
        End Try
    End Function

#Region "DBParameter"

    Public Shared Function DBParameter(ByRef DBArrayList As ArrayList, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal IndexStart As Integer = -1, Optional ByVal IndexEnd As Integer = -1) As DBParameterList
        Try
            Dim result As New DBParameterList
            Dim i, jStart, jEnd As Integer
            Dim DBParameterItem As IDataParameter

            'Check Start/End
            jStart = 0
            jEnd = DBArrayList.Count - 1
            ' Negative indexes mean "from the start" and "to the end". Indexes past the end are
            ' clamped to the last item, and reversed bounds are swapped. Example: with 5 items,
            ' IndexStart 3 and IndexEnd 1 give items 1 to 3.
            If IndexStart >= 0 Then jStart = IndexStart
            If IndexEnd >= 0 Then jEnd = IndexEnd
            ' With an empty list both bounds become -1, so the lookup of item -1 throws. After the
            ' Catch the function ends without a Return, and the caller gets a structure whose
            ' strings are all Nothing.
            If jStart > DBArrayList.Count - 1 Then jStart = DBArrayList.Count - 1
            If jEnd > DBArrayList.Count - 1 Then jEnd = DBArrayList.Count - 1
            If jStart > jEnd Then
                i = jEnd
                jEnd = jStart
                jStart = i
            End If

            'Write Strings
            result.ParameterList = ""
            result.ValueList = ""
            result.SetList = ""
            result.WhereList = ""
            result.RealValueList = ""
            result.RealWhereList = ""
            For i = jStart To jEnd
                'get Param
                DBParameterItem = CType(DBArrayList.Item(i), System.Data.IDataParameter)

                'fill lists
                If TypeOf DBParameterItem Is OleDbParameter OrElse TypeOf DBParameterItem Is SAParameter OrElse TypeOf DBParameterItem Is OdbcParameter Then
                    ' The parameter object's class, not the connection, decides the marker style,
                    ' so a list built for one provider must be used with that provider.
                    result.ValueList &= ",?"
                    If InsertBrackets = True Then
                        result.ParameterList &= ", " & MakeBrackets(DBParameterItem.ParameterName)
                        ' The first item opens each clause with SET or WHERE; later items are
                        ' joined with ", " in SET and " AND " in WHERE.
                        If i = jStart Then
                            result.SetList &= "SET " & MakeBrackets(DBParameterItem.ParameterName) & "=?"
                            result.WhereList &= "WHERE " & MakeBrackets(DBParameterItem.ParameterName) & "=?"
                            result.RealWhereList &= "SET " & MakeBrackets(DBParameterItem.ParameterName) & "=" & MakeRealValue(DBParameterItem)
                        Else
                            result.SetList &= ", " & MakeBrackets(DBParameterItem.ParameterName) & "=?"
                            result.WhereList &= " AND " & MakeBrackets(DBParameterItem.ParameterName) & "=?"
                            result.RealWhereList &= ", " & MakeBrackets(DBParameterItem.ParameterName) & "=" & MakeRealValue(DBParameterItem)
                        End If
                    Else
                        result.ParameterList &= ", " & DBParameterItem.ParameterName
                        If i = jStart Then
                            result.SetList &= "SET " & DBParameterItem.ParameterName & "=?"
                            result.WhereList &= "WHERE " & DBParameterItem.ParameterName & "=?"
                            result.RealWhereList &= "SET " & DBParameterItem.ParameterName & "=" & MakeRealValue(DBParameterItem)
                        Else
                            result.SetList &= ", " & DBParameterItem.ParameterName & "=?"
                            result.WhereList &= " AND " & DBParameterItem.ParameterName & "=?"
                            result.RealWhereList &= ", " & DBParameterItem.ParameterName & "=" & MakeRealValue(DBParameterItem)
                        End If
                    End If
                    result.RealValueList &= "," & MakeRealValue(DBParameterItem)
                Else
                    ' Here the marker is the parameter's own name, for example ":Name" in
                    ' ValueList and "Name=:Name" before the prefixes are stripped.
                    result.ValueList &= "," & DBParameterItem.ParameterName
                    If InsertBrackets = True Then
                        result.ParameterList &= ", " & MakeBrackets(DBParameterItem.ParameterName)
                        If i = jStart Then
                            result.SetList &= "SET " & MakeBrackets(DBParameterItem.ParameterName) & "=" & DBParameterItem.ParameterName
                            result.WhereList &= "WHERE " & MakeBrackets(DBParameterItem.ParameterName) & "=" & DBParameterItem.ParameterName
                            result.RealWhereList &= "SET " & MakeBrackets(DBParameterItem.ParameterName) & "=" & MakeRealValue(DBParameterItem)
                        Else
                            result.SetList &= ", " & MakeBrackets(DBParameterItem.ParameterName) & "=" & DBParameterItem.ParameterName
                            result.WhereList &= " AND " & MakeBrackets(DBParameterItem.ParameterName) & "=" & DBParameterItem.ParameterName
                            result.RealWhereList &= ", " & MakeBrackets(DBParameterItem.ParameterName) & "=" & MakeRealValue(DBParameterItem)
                        End If
                    Else
                        result.ParameterList &= ", " & DBParameterItem.ParameterName
                        If i = jStart Then
                            result.SetList &= "SET " & DBParameterItem.ParameterName & "=" & DBParameterItem.ParameterName
                            result.WhereList &= "WHERE " & DBParameterItem.ParameterName & "=" & DBParameterItem.ParameterName
                            result.RealWhereList &= "SET " & DBParameterItem.ParameterName & "=" & MakeRealValue(DBParameterItem)
                        Else
                            result.SetList &= ", " & DBParameterItem.ParameterName & "=" & DBParameterItem.ParameterName
                            result.WhereList &= " AND " & DBParameterItem.ParameterName & "=" & DBParameterItem.ParameterName
                            result.RealWhereList &= ", " & DBParameterItem.ParameterName & "=" & MakeRealValue(DBParameterItem)
                        End If
                    End If
                    result.RealValueList &= "," & MakeRealValue(DBParameterItem)
                End If
            Next

            'Remove First "," && "@"
            If result.ParameterList.Length > 2 Then
                ' Prefixes are stripped only after the lists are built, and Substring drops the
                ' leading separator. Example: ", @Name, @Age" becomes ", Name, Age" and then
                ' "Name, Age".
                result.ParameterList = result.ParameterList.Replace("@", String.Empty)
                result.ParameterList = result.ParameterList.Replace(":", String.Empty)
                result.ParameterList = result.ParameterList.Substring(2)
            End If
            If result.ValueList.Length > 1 Then
                result.ValueList = result.ValueList.Substring(1)
            End If
            If result.RealValueList.Length > 1 Then
                result.RealValueList = result.RealValueList.Substring(1)
            End If
            result.WhereList = result.WhereList.Replace("@", String.Empty)
            result.SetList = result.SetList.Replace("@", String.Empty)
            result.WhereList = result.WhereList.Replace(":", String.Empty)
            result.SetList = result.SetList.Replace(":", String.Empty)
            result.RealWhereList = result.RealWhereList.Replace("@", String.Empty)

            Return result
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Renders a parameter's value as an SQL literal for demo text. Strings go in single quotes,
    ''' booleans as their text, and numbers through Double with commas turned into dots. Dates go
    ''' through DBDate in its default SQL Server format, Nothing becomes NULL, and a conversion that
    ''' throws gives "?". Example: Decimal 1,5 under a comma-decimal culture becomes 1.5, and a date
    ''' becomes 'yyyyMMdd' without its time.
    ''' </summary>
    Private Shared Function MakeRealValue(ByVal DBParameterItem As IDataParameter) As String
        Try
            If Not DBParameterItem.Value Is Nothing Then
                Select Case DBParameterItem.DbType
                    Case System.Data.DbType.String, System.Data.DbType.AnsiString, System.Data.DbType.StringFixedLength, System.Data.DbType.AnsiStringFixedLength
                        Return "'" & NINS(DBParameterItem.Value) & "'"
                    Case System.Data.DbType.Boolean
                        Return NINS(DBParameterItem.Value)
                    Case System.Data.DbType.Byte, System.Data.DbType.Decimal, System.Data.DbType.Double, System.Data.DbType.Int16, System.Data.DbType.Int32, System.Data.DbType.Int64, System.Data.DbType.SByte, System.Data.DbType.Single, System.Data.DbType.UInt16, System.Data.DbType.UInt32, System.Data.DbType.VarNumeric, System.Data.DbType.Currency
                        Return NIND(DBParameterItem.Value).ToString.Replace(",", ".")
                    Case System.Data.DbType.DateTime, System.Data.DbType.Date, System.Data.DbType.Time
                        Return DBDate(NINT(DBParameterItem.Value))
                    Case Else
                        Return NINS(DBParameterItem.Value)
                End Select

            Else
                ' Only Nothing becomes NULL; a DBNull value goes through the branch for the
                ' parameter's DbType.
                Return "NULL"
            End If
        Catch ex As Exception
            Return "?"
        End Try
    End Function

#End Region

#Region "DBInsert"

    ''' <summary>
    ''' Inserts one row built from DBParameterList and returns the affected row count as text: "-1"
    ''' on an execution failure, or Nothing on an exception here. With DemoMode nothing is executed,
    ''' and the returned text is the INSERT with literal values. Example: an AnsiString Name "abc"
    ''' and Int32 Age 30 give "INSERT INTO T(Name, Age) VALUES ('abc',30)".
    ''' </summary>
    Public Shared Function DBInsert(ByRef DBConnection As IDbConnection, ByVal DBTableName As String, ByVal DBParameterList As ArrayList, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal DemoMode As Boolean = False) As String
        Try
            'InsertBrackets
            If InsertBrackets Then DBTableName = MakeBrackets(DBTableName)

            'Demo
            If DemoMode Then
                ' With InsertBrackets the table name is bracketed, and a parameter "@Name" appears
                ' as "[Name]" in the column list.
                Return "INSERT INTO " & DBTableName & "(" & DBParameter(DBParameterList, InsertBrackets).ParameterList & ") VALUES (" & DBParameter(DBParameterList, InsertBrackets).RealValueList & ")"
            Else
                ' DBParameter builds the text before DBExecute runs. Passing InsertBrackets on
                ' makes DBExecute rename the parameter objects to "[@Name]", which DBParameter
                ' still turns into "[Name]" on later calls.
                Return DBExecute(DBConnection, "INSERT INTO " & DBTableName & "(" & DBParameter(DBParameterList, InsertBrackets).ParameterList & ") VALUES (" & DBParameter(DBParameterList, InsertBrackets).ValueList & ")", DBParameterList, InsertBrackets).ToString
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function

    Public Shared Function DBSInsert(ByVal DBTableName As String, ByVal DBParameterList As ArrayList, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal DemoMode As Boolean = False) As String
        Return DBInsert(DB, DBTableName, DBParameterList, InsertBrackets, DemoMode)
    End Function

#End Region

#Region "DBUpdate"

    ''' <summary>
    ''' Updates rows with the SET clause from DBParameterList and a free-text DBConstraint appended
    ''' after " WHERE ", so the caller supplies it without the keyword. A Nothing constraint means
    ''' no WHERE clause, so every row is updated. Returns the row count as text, or in DemoMode the
    ''' statement with literals, for example "UPDATE T SET Name='abc', Age=30 WHERE ID=5".
    ''' </summary>
    Public Shared Function DBUpdate(ByRef DBConnection As IDbConnection, ByVal DBTableName As String, ByVal DBParameterList As ArrayList, Optional ByVal DBConstraint As String = Nothing, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal DemoMode As Boolean = False) As String
        Try
            Dim strWhere As String = String.Empty

            'InsertBrackets
            If DBConstraint IsNot Nothing Then strWhere = " WHERE " & DBConstraint
            If InsertBrackets Then DBTableName = MakeBrackets(DBTableName)

            'Demo
            If DemoMode Then
                Return "UPDATE " & DBTableName & " " & DBParameter(DBParameterList, InsertBrackets).RealWhereList & strWhere
            Else
                Return DBExecute(DBConnection, "UPDATE " & DBTableName & " " & DBParameter(DBParameterList, InsertBrackets).SetList & strWhere, DBParameterList, InsertBrackets).ToString
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function
    Public Shared Function DBSUpdate(ByVal DBTableName As String, ByVal DBParameterList As ArrayList, Optional ByVal DBConstraint As String = Nothing, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal DemoMode As Boolean = False) As String
        Return DBUpdate(DB, DBTableName, DBParameterList, DBConstraint, InsertBrackets, DemoMode)
    End Function

    ''' <summary>
    ''' Variant whose WHERE clause is also built from parameters. The constraint markers come after
    ''' the SET markers in the text, and DBExecute attaches ParameterList before ConstraintList, so
    ''' positional "?" values line up. Example: "UPDATE T SET Name=? WHERE ID=?" binds the Name
    ''' value first and the ID value second.
    ''' </summary>
    Public Shared Function DBUpdate(ByRef DBConnection As IDbConnection, ByVal DBTableName As String, ByVal DBParameterList As ArrayList, ByVal DBConstraintList As ArrayList, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal DemoMode As Boolean = False) As String
        Try
            'InsertBrackets
            If InsertBrackets Then DBTableName = MakeBrackets(DBTableName)

            'Demo
            If DemoMode Then
                ' In demo mode only the SET part shows literal values; the WHERE part comes from
                ' WhereList and keeps its markers.
                Return "UPDATE " & DBTableName & " " & DBParameter(DBParameterList, InsertBrackets).RealWhereList & " " & DBParameter(DBConstraintList, InsertBrackets).WhereList
            Else
                Return DBExecute(DBConnection, "UPDATE " & DBTableName & " " & DBParameter(DBParameterList, InsertBrackets).SetList & " " & DBParameter(DBConstraintList, InsertBrackets).WhereList, DBParameterList, InsertBrackets, , , DBConstraintList).ToString
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function

    Public Shared Function DBSUpdate(ByVal DBTableName As String, ByVal DBParameterList As ArrayList, ByVal DBConstraintList As ArrayList, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal DemoMode As Boolean = False) As String
        Return DBUpdate(DB, DBTableName, DBParameterList, DBConstraintList, InsertBrackets, DemoMode)
    End Function

#End Region

#End Region

#Region "Shared Subs for Database Handling"

    ''' <summary>
    ''' Connects the shared DB through DBConnect and stores the dialect in DBSConnectionType and the
    ''' inputs in DBSConnectionParameter. These are overwritten even when the connection fails, so
    ''' callers should check the returned value for None.
    ''' </summary>
    Public Shared Function DBSConnect(ByVal Server As String, ByVal Database As String, ByVal User As String, ByVal Password As String, Optional ByVal Type As EnumConnectionType = EnumConnectionType.None, Optional ByVal WindowsAuth As Boolean = False) As EnumConnectionType
        DB = Nothing
        DBSConnectionType = DBConnect(DB, Server, Database, User, Password, Type, WindowsAuth)
        DBSConnectionParameter.Connection = DB
        DBSConnectionParameter.Server = Server
        DBSConnectionParameter.ServerName = String.Empty
        DBSConnectionParameter.Database = Database
        DBSConnectionParameter.User = User
        DBSConnectionParameter.Password = Password
        DBSConnectionParameter.Type = DBSConnectionType
        Return DBSConnectionType
    End Function

    ''' <summary>
    ''' The Sybase variant goes through a local SAConnection because that DBConnect overload takes
    ''' an SAConnection ByRef; DB then receives whatever that call left in it.
    ''' </summary>
    Public Shared Function DBSConnect(ByVal Server As String, ByVal SybaseServername As String, ByVal Database As String, ByVal User As String, ByVal Password As String) As EnumConnectionType
        DB = Nothing
        Dim SybaseConnection As SAConnection = Nothing
        DBSConnectionType = DBConnect(SybaseConnection, Server, SybaseServername, Database, User, Password)
        DB = SybaseConnection
        DBSConnectionParameter.Connection = DB
        DBSConnectionParameter.Server = Server
        DBSConnectionParameter.ServerName = SybaseServername
        DBSConnectionParameter.Database = Database
        DBSConnectionParameter.User = User
        DBSConnectionParameter.Password = Password
        DBSConnectionParameter.Type = DBSConnectionType
        Return DBSConnectionType
    End Function

    ''' <summary>
    ''' Access file variant; server, user and password are recorded as empty.
    ''' </summary>
    Public Shared Function DBSConnect(ByVal Database As String) As EnumConnectionType
        DB = Nothing
        DBSConnectionType = DBConnect(DB, Database)
        DBSConnectionParameter.Connection = DB
        DBSConnectionParameter.Server = String.Empty
        DBSConnectionParameter.ServerName = String.Empty
        DBSConnectionParameter.Database = Database
        DBSConnectionParameter.User = String.Empty
        DBSConnectionParameter.Password = String.Empty
        DBSConnectionParameter.Type = DBSConnectionType
        Return DBSConnectionType
    End Function

    ''' <summary>
    ''' The DBS read and execute wrappers pass DBSConnectionType, so dialect correction follows the
    ''' last DBSConnect result.
    ''' </summary>
    Public Shared Function DBSExecute(ByVal CommandString As String, Optional ByVal ParameterList As ArrayList = Nothing, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal AutoCloseConnection As Boolean = True, Optional ByVal ConstraintList As ArrayList = Nothing) As Integer
        Return DBExecute(DB, CommandString, ParameterList, InsertBrackets, AutoCloseConnection, DBSConnectionType, ConstraintList)
    End Function

    ''' <summary>
    ''' The caller must close the returned reader, which also closes DB.
    ''' </summary>
    Public Shared Function DBSRead(ByRef DBReader As IDataReader, ByVal CommandString As String, Optional ByVal ParameterList As ArrayList = Nothing, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal AutoCloseConnection As Boolean = True) As Boolean
        Return DBRead(DB, DBReader, CommandString, ParameterList, InsertBrackets, AutoCloseConnection, DBSConnectionType)
    End Function

    Public Shared Function DBSRead(ByRef DBTable As DataTable, ByVal CommandString As String, Optional ByVal ParameterList As ArrayList = Nothing, Optional ByVal InsertBrackets As Boolean = False, Optional ByVal AutoCloseConnection As Boolean = True) As Boolean
        Return DBRead(DB, DBTable, CommandString, ParameterList, InsertBrackets, AutoCloseConnection, DBSConnectionType)
    End Function

    Public Shared Function DBSCommandSet(ByRef DBCommand As IDbCommand, ByVal CommandString As String) As Boolean
        Return DBCommandSet(DB, DBCommand, CommandString)
    End Function

    ''' <summary>
    ''' These act on the shared DB. Before DBSConnect has set it, DB is Nothing and the calls report
    ''' False.
    ''' </summary>
    Public Shared Function DBSConnectionOpen() As Boolean
        Return DBConnectionOpen(DB)
    End Function

    Public Shared Function DBSConnectionClose() As Boolean
        Return DBConnectionClose(DB)
    End Function

    Public Shared Function DBSConnectionCheck() As Boolean
        Return DBConnectionCheck(DB)
    End Function

    ''' <summary>
    ''' Passes no ConnectionType, so only the dialects DBTableCheck detects from the connection
    ''' class (DB2 over OleDb, Oracle, ODBC) get command correction.
    ''' </summary>
    Public Shared Function DBSTableCheck(ByVal DBTableName As String, ByVal DBColumnName As String) As Boolean
        Return DBTableCheck(DB, DBTableName, DBColumnName)
    End Function

#End Region

#Region "DBTable Helper Subs"

    ''' <summary>
    ''' These helpers format for DBSConnectionType. Before any DBSConnect it is None, and the
    ''' culture's plain short date string is returned.
    ''' </summary>
    Public Shared Function DBSDate(ByVal vbDate As DateTime, Optional ByVal DeltaDays As Integer = 0) As String
        Return DBDate(vbDate, DBSConnectionType, DeltaDays)
    End Function

    Public Shared Function DBSDateTime(ByVal vbDate As DateTime, Optional ByVal DeltaMinutes As Integer = 0) As String
        Return DBDateTime(vbDate, DBSConnectionType, DeltaMinutes)
    End Function

    ''' <summary>
    ''' DBSColumns and DBSTables leave DB closed afterwards.
    ''' </summary>
    Public Shared Function DBSColumns(ByVal TableName As String) As DataTable
        Return DBColumns(DB, TableName)
    End Function

    Public Shared Function DBSTables() As DataTable
        Return DBTables(DB)
    End Function

#End Region

#Region "Null Handling"

    ''' <summary>
    ''' Null-to-string: DBNull or Nothing gives DefaultValueIfNothing; otherwise the CStr text plus
    ''' AppendValueIfNotNothing. A value CStr cannot convert also gives the default. Example:
    ''' NINS(DBNull.Value, "-") is "-", and NINS(12, , " kg") is "12 kg".
    ''' </summary>
    Public Shared Function NINS(ByVal Value As Object, Optional ByVal DefaultValueIfNothing As String = "", Optional ByVal AppendValueIfNotNothing As String = "") As String
        Try
            If IsDBNull(Value) OrElse Value Is Nothing Then
                Return DefaultValueIfNothing
            Else
                Try
                    Return CStr(Value) & AppendValueIfNotNothing
                Catch ex As Exception
                    Return DefaultValueIfNothing
                End Try
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Null-to-Double: DBNull, Nothing and any value equal to Nothing under VB's late-bound
    ''' comparison give the default. Otherwise the result is CDbl(Value) plus
    ''' AppendValueIfNotNothing, or the default if CDbl fails. Example: NIND("2.5", 0, 1) gives 3.5
    ''' in a culture that reads "." as the decimal point.
    ''' </summary>
    Public Shared Function NIND(ByVal Value As Object, Optional ByVal DefaultValueIfNothing As Double = 0, Optional ByVal AppendValueIfNotNothing As Double = 0) As Double
        Try
            If IsDBNull(Value) OrElse Value Is Nothing OrElse Value = Nothing Then
                Return DefaultValueIfNothing
            Else
                Try
                    Return CDbl(Value) + AppendValueIfNotNothing
                Catch ex As Exception
                    Return DefaultValueIfNothing
                End Try
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Integer counterpart of NIND. CInt rounds a tie to the nearest even integer, so with "." as
    ''' the decimal point "2.5" becomes 2 and "3.5" becomes 4.
    ''' </summary>
    Public Shared Function NINI(ByVal Value As Object, Optional ByVal DefaultValueIfNothing As Integer = 0, Optional ByVal AppendValueIfNotNothing As Integer = 0) As Integer
        Try
            If IsDBNull(Value) OrElse Value Is Nothing OrElse Value = Nothing Then
                Return DefaultValueIfNothing
            Else
                Try
                    Return CInt(Value) + AppendValueIfNotNothing
                Catch ex As Exception
                    Return DefaultValueIfNothing
                End Try
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Loose Boolean test. Boolean values pass through, the Integers 1 and -1 count as True, and
    ''' strings count only when StringAsBoolean is set: a non-zero number, or "TRUE" or "WAHR" in
    ''' any case. Everything else gives False, including Integer 2 and other numeric types such as a
    ''' Long 1. Example: NINB("1") is False, and NINB("1", True) is True.
    ''' </summary>
    Public Shared Function NINB(ByVal Value As Object, Optional ByVal StringAsBoolean As Boolean = False) As Boolean
        Try
            If IsNothing(Value) OrElse IsDBNull(Value) OrElse (TypeOf Value Is Boolean AndAlso Value = False) Then
                Return False
            ElseIf TypeOf Value Is Boolean AndAlso Value = True Then
                Return True
            ElseIf TypeOf Value Is Integer AndAlso Value = 1 Then
                Return True
            ElseIf TypeOf Value Is Integer AndAlso Value = -1 Then
                Return True
            ElseIf StringAsBoolean = True Then
                If TypeOf Value Is String Then
                    If (IsNumeric(Value) AndAlso CInt(Value) <> 0) OrElse CStr(Value).ToUpper = "TRUE" OrElse CStr(Value).ToUpper = "WAHR" Then
                        Return True
                    End If
                End If
                Return False
            Else
                Return False
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Null-to-Date: a null value, or one equal to Nothing, gives DefaultValueIfNothing converted
    ''' to a date, or Date.MinValue when no default is given. A value or default that cannot be
    ''' converted gives Now(). TimeType keeps the full value, midnight of its date, or only the time
    ''' of day.
    ''' </summary>
    Public Shared Function NINT(ByVal Value As Object, Optional ByVal DefaultValueIfNothing As String = Nothing, Optional ByVal TimeType As EnumTimeType = EnumTimeType.DateTime) As Date
        Try
            If IsDBNull(Value) OrElse Value Is Nothing OrElse Value = Nothing Then
                If DefaultValueIfNothing Is Nothing Then
                    ' Date.MinValue is the result for a missing value without a default, so
                    ' callers can test for it.
                    Return Date.MinValue
                Else
                    Try
                        Select Case TimeType
                            Case EnumTimeType.DateTime
                                Return CType(DefaultValueIfNothing, Date)
                            Case EnumTimeType.DateOnly
                                Return CType(DefaultValueIfNothing, Date).Date
                            Case EnumTimeType.TimeOnly
                                Return CType(CType(DefaultValueIfNothing, Date).ToShortTimeString, Date)
                        End Select
                    Catch ex As Exception
                        Return Now()
                    End Try
                End If
            Else
                Try
                    Select Case TimeType
                        Case EnumTimeType.DateTime
                            Return CType(Value, Date)
                        Case EnumTimeType.DateOnly
                            Return CType(Value, Date).Date
                        Case EnumTimeType.TimeOnly
                            ' The time goes through the culture's short time text and back; when
                            ' that pattern omits seconds, as many do, the seconds are lost.
                            Return CType(CType(Value, Date).ToShortTimeString, Date)
                    End Select
                Catch ex As Exception
                    Return Now()
                End Try
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return Date.MinValue
        End Try
    End Function

#End Region

#Region "DBCommandString Correction"

    ''' <summary>
    ''' Rewrites command text for the target dialect. Oracle, DB2 and MySQL lose square-bracket
    ''' quoting. Access and SQL Server get LIKE wildcards rewritten by CorrectLikeString and
    ''' function names swapped in opposite directions: CONVERT(INTEGER, and CONVERT(FLOAT, become
    ''' VAL( for Access, and VAL( becomes CONVERT(INTEGER, for SQL Server. Other values leave the
    ''' text unchanged. An error gives Nothing.
    ''' </summary>
    Public Shared Function DBCorrectCommandString(ByVal CommandString As String, Optional ByVal ConnectionType As EnumConnectionType = EnumConnectionType.None) As String
        Try
            'Special Corrections
            Select Case ConnectionType
                Case EnumConnectionType.Oracle
                    CommandString = CommandString.Replace("[", String.Empty).Replace("]", String.Empty).Replace("AS", String.Empty)
                Case EnumConnectionType.DB2, EnumConnectionType.MySQL
                    CommandString = CommandString.Replace("[", String.Empty).Replace("]", String.Empty)
                Case EnumConnectionType.Access
                    ' The LIKE rewrite runs first, and only then are the function names replaced.
                    CommandString = CorrectLikeString(CommandString, ConnectionType)
                    CommandString = CommandString.Replace("CONVERT(INTEGER,", "VAL(")
                    CommandString = CommandString.Replace("CONVERT(FLOAT,", "VAL(")
                    CommandString = CommandString.Replace("SUBSTRING(,", "MID(")
                Case EnumConnectionType.SQL
                    CommandString = CorrectLikeString(CommandString, ConnectionType)
                    CommandString = CommandString.Replace("VAL(", "CONVERT(INTEGER,")
                    CommandString = CommandString.Replace("MID(,", "SUBSTRING(")
            End Select

            Return CommandString
        Catch ex As Exception
            WriteErrorLog(ex, ConnectionType.ToString & ": " & CommandString, Not DBQuiet, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Splits the text at every LIKE (ignoring case), then rewrites the first quoted literal in the
    ''' piece after each LIKE: * becomes %, ? becomes _ and # becomes [0-9]. Text outside that
    ''' literal is copied unchanged. Pieces are rejoined with single spaces and trimmed, which
    ''' normalises the whitespace around LIKE. Example: "WHERE Name LIKE 'A*?'" becomes "WHERE Name
    ''' LIKE 'A%_'".
    ''' </summary>
    Private Shared Function CorrectLikeString(ByVal CommandString As String, Optional ByVal ConnectionType As EnumConnectionType = EnumConnectionType.None) As String
        Try
            'Correct Like Abort
            If CommandString.ToUpper.IndexOf("LIKE") >= 0 Then
                Dim result As String = String.Empty
                Dim Liste As New List(Of String)
                Dim scan As Boolean = False
                Dim i, j As Integer

                'get Like Items
                Do While CommandString.ToUpper.IndexOf("LIKE") >= 0
                    ' Each cut puts everything up to and including LIKE into one item and
                    ' continues with the rest, so every item except the last ends with LIKE.
                    Liste.Add(CommandString.Substring(0, CommandString.ToUpper.IndexOf("LIKE") + 4).Trim)
                    CommandString = CommandString.Substring(CommandString.ToUpper.IndexOf("LIKE") + 4).Trim
                Loop
                Liste.Add(CommandString)

                'Correct Like Items
                Select Case ConnectionType
                    Case EnumConnectionType.Access
                        For i = 1 To Liste.Count - 1
                            If Liste(i - 1).ToUpper.EndsWith("LIKE") Then
                                result = String.Empty
                                scan = False
                                For j = 0 To Liste(i).Length - 1
                                    If Liste(i).Substring(j, 1) = "'" Then
                                        If scan Then
                                            ' At the closing quote the rest of the item, quote
                                            ' included, is copied in one piece and scanning stops,
                                            ' so later text in the same item is not rewritten.
                                            result &= Liste(i).Substring(j)
                                            Exit For
                                        Else
                                            scan = True
                                            result &= Liste(i).Substring(j, 1)
                                        End If
                                    ElseIf scan Then
                                        Select Case Liste(i).Substring(j, 1)
                                            Case "*"
                                                result &= "%"
                                            Case "?"
                                                result &= "_"
                                            Case "#"
                                                result &= "[0-9]"
                                            Case Else
                                                result &= Liste(i).Substring(j, 1)
                                        End Select
                                    Else
                                        result &= Liste(i).Substring(j, 1)
                                    End If
                                Next
                                Liste(i) = result
                            End If
                        Next

                        'fill result
                        result = String.Empty
                        For i = 0 To Liste.Count - 1
                            result &= Liste(i) & " "
                        Next
                    Case EnumConnectionType.SQL
                        For i = 1 To Liste.Count - 1
                            If Liste(i - 1).ToUpper.EndsWith("LIKE") Then
                                result = String.Empty
                                scan = False
                                For j = 0 To Liste(i).Length - 1
                                    If Liste(i).Substring(j, 1) = "'" Then
                                        If scan Then
                                            result &= Liste(i).Substring(j)
                                            Exit For
                                        Else
                                            scan = True
                                            result &= Liste(i).Substring(j, 1)
                                        End If
                                    ElseIf scan Then
                                        Select Case Liste(i).Substring(j, 1)
                                            Case "*"
                                                result &= "%"
                                            Case "?"
                                                result &= "_"
                                            Case "#"
                                                result &= "[0-9]"
                                            Case Else
                                                result &= Liste(i).Substring(j, 1)
                                        End Select
                                    Else
                                        result &= Liste(i).Substring(j, 1)
                                    End If
                                Next
                                Liste(i) = result
                            End If
                        Next

                        'fill result
                        result = String.Empty
                        For i = 0 To Liste.Count - 1
                            result &= Liste(i) & " "
                        Next
                    Case Else
                        result = CommandString
                End Select

                Return result.Trim
            Else
                Return CommandString
            End If
        Catch ex As Exception
            WriteErrorLog(ex, ConnectionType.ToString & ": " & CommandString, Not DBQuiet, "ERROR.LOG", False)
            Return String.Empty
        End Try
    End Function

#End Region

#Region "DBDateTime Function"

    ''' <summary>
    ''' Formats the date part, after adding DeltaDays, as a literal for the dialect; the default
    ''' dialect is SQL Server. Patterns: SQL 'yyyyMMdd'; Access #yyyy/M/d# without leading zeros;
    ''' Oracle TIMESTAMP'yyyy-MM-dd HH:mm:ss' at midnight; DB2 'yyyy-MM-dd-HH.mm.ss'; Sybase and
    ''' MySQL 'yyyy-MM-dd'; any other value the culture's short date string without quotes.
    ''' </summary>
    Public Shared Function DBDate(ByVal vbDate As DateTime, Optional ByVal DBType As EnumConnectionType = EnumConnectionType.SQL, Optional ByVal DeltaDays As Integer = 0) As String
        Try
            vbDate = vbDate.AddDays(DeltaDays)
            vbDate = vbDate.Date
            Select Case DBType
                Case EnumConnectionType.SQL
                    Return "'" & vbDate.ToString("yyyyMMdd") & "'"
                Case EnumConnectionType.Access
                    Return "#" & vbDate.Year.ToString & "/" & vbDate.Month.ToString & "/" & vbDate.Day.ToString & "#"
                Case EnumConnectionType.Oracle
                    Return "TIMESTAMP'" & Format(vbDate, "yyyy-MM-dd HH:mm:ss") & "'"
                Case EnumConnectionType.DB2
                    Return "'" & Format(vbDate, "yyyy-MM-dd-HH.mm.ss") & "'"
                Case EnumConnectionType.Sybase_Windows, EnumConnectionType.MySQL
                    Return "'" & Format(vbDate, "yyyy-MM-dd") & "'"
                Case Else
                    Return vbDate.ToShortDateString
            End Select
        Catch ex As Exception
            WriteErrorLog(ex, vbDate.ToString & ", " & DBType.ToString & ", " & DeltaDays.ToString, Not DBQuiet, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same as DBDate but keeps the time and shifts by DeltaMinutes. SQL Server gets 'yyyyMMdd
    ''' HH:mm:ss', and Access adds HH:mm:ss inside the # marks. Sybase, MySQL and the fallback write
    ''' only the date.
    ''' </summary>
    Public Shared Function DBDateTime(ByVal vbDate As DateTime, Optional ByVal DBType As EnumConnectionType = EnumConnectionType.SQL, Optional ByVal DeltaMinutes As Integer = 0) As String
        Try
            vbDate = vbDate.AddMinutes(DeltaMinutes)
            Select Case DBType
                Case EnumConnectionType.SQL
                    Return "'" & vbDate.ToString("yyyyMMdd HH:mm:ss") & "'"
                Case EnumConnectionType.Access
                    Return "#" & vbDate.Year.ToString & "/" & vbDate.Month.ToString & "/" & vbDate.Day.ToString & " " & vbDate.ToString("HH:mm:ss") & "#"
                Case EnumConnectionType.Oracle
                    Return "TIMESTAMP'" & Format(vbDate, "yyyy-MM-dd HH:mm:ss") & "'"
                Case EnumConnectionType.DB2
                    Return "'" & Format(vbDate, "yyyy-MM-dd-HH.mm.ss") & "'"
                Case EnumConnectionType.Sybase_Windows, EnumConnectionType.MySQL
                    Return "'" & Format(vbDate, "yyyy-MM-dd") & "'"
                Case Else
                    Return vbDate.ToShortDateString
            End Select
        Catch ex As Exception
            WriteErrorLog(ex, vbDate.ToString & ", " & DBType.ToString & ", " & DeltaMinutes.ToString, Not DBQuiet, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Joins the Value of every parameter with ", " through NINS, so DBNull and Nothing show as
    ''' empty. WithPrefix keeps the leading ", ", and a Nothing list gives an empty string. Example:
    ''' values 1, DBNull and "x" give "1, , x".
    ''' </summary>
    Public Shared Function DBValues(ByRef DBArrayList As ArrayList, Optional ByVal WithPrefix As Boolean = False) As String
        Try
            Dim result As String = String.Empty
            Dim DBParameterItem As IDbDataParameter

            If Not DBArrayList Is Nothing Then
                For i As Integer = 0 To DBArrayList.Count - 1
                    DBParameterItem = CType(DBArrayList.Item(i), IDbDataParameter)
                    result &= ", " & NINS(DBParameterItem.Value)
                Next
                If WithPrefix = False Then
                    If result.Length > 2 Then result = result.Substring(2)
                End If
            Else
                result = String.Empty
            End If
            Return result
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, Not DBQuiet, "ERROR.LOG", False)
            Return Nothing
        End Try
    End Function

    Private Shared Function DBValue(ByVal Value As Object) As String
        Return NINS(Value)
    End Function

#End Region

#Region "Non Shared utility Subs"

    Private Shared Function MakeBrackets(ByVal ParameterName As String) As String
        Try
            If String.IsNullOrEmpty(ParameterName) Then
                Return ParameterName
            Else
                ParameterName = ParameterName.Trim
                If Not ParameterName.StartsWith("[") Then ParameterName = "[" & ParameterName
                If Not ParameterName.EndsWith("]") Then ParameterName &= "]"
                Return ParameterName
            End If
        Catch ex As Exception
            Return ParameterName
        End Try
    End Function

    Public Shared Function NewID(ByVal Table As String, Optional ByVal Column As String = "ID") As Integer
        Return Database.NewID(DB, Table, Column)
    End Function

    ''' <summary>
    ''' Computes the next ID as the largest numeric value in Column plus 1, scanning every row on
    ''' the client and ignoring non-numeric values. It returns 1 for an empty table or when no value
    ''' is numeric, 0 when the read fails, and -1 on an exception. Example: values 3, 7 and "x" give
    ''' 8.
    ''' </summary>
    Public Shared Function NewID(ByRef DBConnection As IDbConnection, ByVal Table As String, Optional ByVal Column As String = "ID") As Integer
        Try
            Dim DBData As DataTable
            Dim MaxID As Integer
            Dim i As Integer
            DBData = New DataTable
            MaxID = 0
            ' Brackets in the names are stripped and then added again, so "[Orders]" and "Orders"
            ' give the same query; the loop reads the values through the alias MeineID.
            If Database.DBRead(DBConnection, DBData, "SELECT [" & Column.Replace("[", "").Replace("]", "").Trim & "] AS MeineID FROM [" & Table.Replace("[", "").Replace("]", "").Trim & "]") Then
                If DBData.Rows.Count > 0 Then
                    'Fehler im AR? Dann Max ID Suchen
                    For i = 0 To DBData.Rows.Count - 1
                        If IsNumeric(DBData.Rows.Item(i)("MeineID")) AndAlso NINI(DBData.Rows.Item(i)("MeineID")) > MaxID Then
                            MaxID = NINI(DBData.Rows.Item(i)("MeineID"))
                        End If
                    Next

                    'Neuer AR-Wert
                    Return MaxID + 1
                Else
                    'Tabelle Leer
                    Return 1
                End If
            Else
                'Fehler
                Return 0
            End If
        Catch ex As Exception
            WriteErrorLog(ex, NINS(Table) & "/" & NINS(Column), Not DBQuiet, "ERROR.LOG", False)
            Return -1
        End Try
    End Function

#End Region

#Region "Debug"

    ''' <summary>
    ''' Writes one line through FileWrite to Debug.Log in the application's startup folder, stamped
    ''' with the time, user, machine and operating system from getSystemInformation. It does nothing
    ''' unless Database.Debug is True. Its own failures go to the error log with False as the third
    ''' argument.
    ''' </summary>
    Private Shared Sub WriteDebug(ByVal Text As String)
        Try
            If Database.Debug Then
                Dim userinfo As MySystem = getSystemInformation()
                Dim debugtext As String = "[" & Now.ToString & "] " & userinfo.UserName & "@" & userinfo.Machine.Name & " " & userinfo.OperationSystem.Name & " " & userinfo.OperationSystem.Version & ": " & Text
                FileWrite(Application.StartupPath & "\Debug.Log", debugtext, False, FileIO.TextEncodings._Default)
            End If
        Catch ex As Exception
            WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try
    End Sub

    ''' <summary>
    ''' Masks password values before connection strings reach the logs. "pwd=" or "password=" (any
    ''' case, spaces allowed before "="), together with everything up to the next ";", becomes the
    ''' key followed by "=***", keeping the key's original spelling. Example: "Uid=u;Pwd=p;Server=s"
    ''' becomes "Uid=u;Pwd=***;Server=s". Nothing is treated as an empty string.
    ''' </summary>
    Private Shared Function HidePassword(ByVal ConnectionString As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(NINS(ConnectionString), "(pwd|password)\s*=[^;]*", "$1=***", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

#End Region

End Class
