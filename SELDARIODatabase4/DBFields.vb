Option Explicit On

''' <summary>
''' Collects name/value/type triples and turns them into SQL statement text for Access or SQL
''' Server. Fields are used in the order they were added, so that order decides the column order in
''' every generated statement.
''' </summary>
Public Class DBFields

    ''' <summary>
    ''' Public list of the collected fields, which callers can also read or change directly. Every
    ''' query builder reads it, and none of them removes anything from it.
    ''' </summary>
    Public FieldArray As New List(Of DBFieldArray)

    ''' <summary>
    ''' Appends one field with no check for duplicates, so adding the same name twice puts it into
    ''' the SQL twice. If FieldType is left out it defaults to Text, which quotes the value as a
    ''' string.
    ''' </summary>
    Public Sub Add(ByVal FieldName As String, ByVal FieldValue As Object, Optional ByVal FieldType As DBFieldArray.DatenTyp = DBFieldArray.DatenTyp.Text)
        Try
            Dim fd As New DBFieldArray
            fd.FieldName = FieldName
            fd.FieldValue = FieldValue
            fd.FieldType = FieldType
            ' Any exception here is swallowed, so a failed Add leaves the list unchanged without
            ' telling the caller.
            FieldArray.Add(fd)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Empties the list so the same instance can build the next statement; without it, fields from
    ''' the previous statement would be carried over.
    ''' </summary>
    Public Sub Clear()
        Try
            FieldArray.Clear()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds an UPDATE, INSERT or DELETE from the collected fields. DatabaseType only affects how
    ''' Datum values are written, and TableName is placed into the text as given. For UPDATE,
    ''' WhereConditionForUpdate becomes the WHERE clause. For INSERT, a non-empty IDFieldCondition
    ''' adds one more column whose value comes from ExecuteSelect.GetNewID.
    ''' </summary>
    Public Function CreateQuery(ByVal QType As QueryType, ByVal DatabaseType As Universal4.Database.EnumConnectionType, ByVal TableName As String, Optional ByVal WhereConditionForUpdate As String = "", Optional ByVal IDFieldCondition As String = "") As String

        Try
            Dim strQuery As String = ""
            Dim skipped As Boolean = False

            ' With no fields there is nothing to build, so an empty string is returned for every
            ' query type.
            If FieldArray.Count = 0 Then
                Return strQuery
            End If

            Select Case QType
                Case QueryType.UPDATE
                    strQuery = "UPDATE " & TableName & " SET "

                    For i As Integer = 0 To FieldArray.Count - 1

                        ' Reset for each field, because only a Datum field can set it and it
                        ' decides whether a separator follows.
                        skipped = False
                        Select Case FieldArray(i).FieldType
                            Case DBFieldArray.DatenTyp.Text, DBFieldArray.DatenTyp.TextMemo
                                ' Text and TextMemo values have each single quote doubled inside
                                ' the literal, so a value of it's becomes 'it''s'.
                                strQuery &= Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "='" & Universal4.Database.NINS(FieldArray(i).FieldValue, "", "").Replace("'", "''") & "'"
                            Case DBFieldArray.DatenTyp.ZahlINT
                                strQuery &= Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "=" & Universal4.Database.NINI(FieldArray(i).FieldValue, 0, 0)
                            Case DBFieldArray.DatenTyp.ZahlDBL
                                ' A culture that writes decimals with a comma would render 2.5 as
                                ' "2,5". The replace turns it into "2.5", the form SQL expects.
                                strQuery &= Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "=" & Universal4.Database.NIND(FieldArray(i).FieldValue, 0, 0).ToString.Replace(",", ".")
                            Case DBFieldArray.DatenTyp.Datum

                                ' A Datum value that is not a date, or has a year before 1800, is
                                ' left out of the SET list. For example, an unset Date, whose year
                                ' is 1, is left out.
                                If IsDate(FieldArray(i).FieldValue) Then
                                    If CType(FieldArray(i).FieldValue, Date).Year >= 1800 Then

                                        ' Access gets #MM/DD/YYYY HH:MM:SS#, and SQL Server gets
                                        ' 'YYYYMMDD HH:MM:SS'. Each part is zero-padded, so month
                                        ' 3 becomes 03 and year 800 would become 0800.
                                        If DatabaseType = Universal4.Database.EnumConnectionType.Access Then
                                            strQuery &= Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "=#" & CType(FieldArray(i).FieldValue, Date).Month.ToString.PadLeft(2, "0"c) & "/" & CType(FieldArray(i).FieldValue, Date).Day.ToString.PadLeft(2, "0"c) & "/" & CType(FieldArray(i).FieldValue, Date).Year.ToString.PadLeft(4, "0"c) & " " & CType(FieldArray(i).FieldValue, Date).Hour.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Minute.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Second.ToString.PadLeft(2, "0"c) & "#"
                                        ElseIf DatabaseType = Universal4.Database.EnumConnectionType.SQLServer Then
                                            strQuery &= Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "='" & CType(FieldArray(i).FieldValue, Date).Year.ToString.PadLeft(4, "0"c) & CType(FieldArray(i).FieldValue, Date).Month.ToString.PadLeft(2, "0"c) & CType(FieldArray(i).FieldValue, Date).Day.ToString.PadLeft(2, "0"c) & " " & CType(FieldArray(i).FieldValue, Date).Hour.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Minute.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Second.ToString.PadLeft(2, "0"c) & "'"
                                        End If
                                    Else
                                        skipped = True
                                    End If
                                Else
                                    skipped = True
                                End If
                        End Select
                        ' A separator is added after every field that was written, except the one
                        ' at the last index. If the last field itself is skipped, the separator
                        ' written before it is left hanging at the end.
                        If Not skipped Then
                            If i <> FieldArray.Count - 1 Then strQuery &= ", "
                        End If
                    Next
                    ' Removes that hanging separator. For example, with fields A (Text) and B (a
                    ' Datum in year 1700), the text "SET A='x', " becomes "SET A='x'".
                    If strQuery.EndsWith(", ") Then strQuery = strQuery.Remove(strQuery.Length - 2)

                    ' The condition is used as given. " WHERE " is put in front only when the
                    ' trimmed text does not already begin with WHERE in any letter case.
                    If WhereConditionForUpdate.Length > 0 Then
                        If Not Trim(WhereConditionForUpdate).StartsWith("WHERE", StringComparison.OrdinalIgnoreCase) Then
                            strQuery &= " WHERE "
                        Else
                            strQuery &= " "
                        End If
                        strQuery &= WhereConditionForUpdate
                    End If
                ' The column list and the VALUES list are built in two separate loops over the
                ' same list. They line up only because both loops walk the fields in the same
                ' order.
                Case QueryType.INSERT
                    strQuery = "INSERT INTO " & TableName

                    strQuery &= " ("
                    For i As Integer = 0 To FieldArray.Count - 1

                        strQuery &= Universal4.Database.NINS(FieldArray(i).FieldName, "", "")
                        If i <> FieldArray.Count - 1 Then strQuery &= ", "
                    Next
                    ' The ID column goes after all field columns. Because an empty list already
                    ' returned earlier, a separator always comes before it.
                    If IDFieldCondition.Length > 0 Then
                        If FieldArray.Count > 0 Then strQuery &= ", "
                        strQuery &= IDFieldCondition
                    End If
                    strQuery &= ") VALUES ("

                    For i As Integer = 0 To FieldArray.Count - 1

                        Select Case FieldArray(i).FieldType
                            Case DBFieldArray.DatenTyp.Text, DBFieldArray.DatenTyp.TextMemo
                                strQuery &= "'" & Universal4.Database.NINS(FieldArray(i).FieldValue, "", "").Replace("'", "''") & "'"
                            Case DBFieldArray.DatenTyp.ZahlINT
                                strQuery &= Universal4.Database.NINI(FieldArray(i).FieldValue, 0, 0)
                            Case DBFieldArray.DatenTyp.ZahlDBL
                                strQuery &= Universal4.Database.NIND(FieldArray(i).FieldValue, 0, 0).ToString.Replace(",", ".")
                            Case DBFieldArray.DatenTyp.Datum
                                ' The INSERT path has no IsDate or year check. A value that cannot
                                ' convert to Date throws, the Catch logs it, and the method
                                ' returns an empty string.
                                If DatabaseType = Universal4.Database.EnumConnectionType.Access Then
                                    strQuery &= "#" & CType(FieldArray(i).FieldValue, Date).Month.ToString.PadLeft(2, "0"c) & "/" & CType(FieldArray(i).FieldValue, Date).Day.ToString.PadLeft(2, "0"c) & "/" & CType(FieldArray(i).FieldValue, Date).Year & " " & CType(FieldArray(i).FieldValue, Date).Hour.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Minute.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Second.ToString.PadLeft(2, "0"c) & "#"
                                ElseIf DatabaseType = Universal4.Database.EnumConnectionType.SQLServer Then
                                    strQuery &= "'" & CType(FieldArray(i).FieldValue, Date).Year & CType(FieldArray(i).FieldValue, Date).Month.ToString.PadLeft(2, "0"c) & CType(FieldArray(i).FieldValue, Date).Day.ToString.PadLeft(2, "0"c) & " " & CType(FieldArray(i).FieldValue, Date).Hour.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Minute.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Second.ToString.PadLeft(2, "0"c) & "'"
                                End If
                        End Select
                        If i <> FieldArray.Count - 1 Then strQuery &= ", "
                    Next
                    ' The ID value is placed last, matching where its column was placed in the
                    ' column list. The generated ID is whatever ExecuteSelect.GetNewID returns for
                    ' this table and IDFieldCondition.
                    If IDFieldCondition.Length > 0 Then
                        If FieldArray.Count > 0 Then strQuery &= ", "
                        strQuery &= ExecuteSelect.GetNewID(TableName, IDFieldCondition)
                    End If
                    strQuery &= ")"

                ' Every field becomes an equality test joined with AND, so a row is deleted only
                ' if it matches all of them. A Datum field that is not a date or has a year before
                ' 1800 adds no test at all.
                Case QueryType.DELETE
                    ' True until the first test is written, so " AND " goes only between tests. A
                    ' skipped Datum field therefore never leaves a stray AND.
                    Dim FIRST As Boolean = True
                    strQuery = "DELETE FROM " & TableName & " WHERE "

                    For i As Integer = 0 To FieldArray.Count - 1

                        Select Case FieldArray(i).FieldType
                            Case DBFieldArray.DatenTyp.Text, DBFieldArray.DatenTyp.TextMemo
                                strQuery &= IIf(FIRST = False, " AND ", "") & Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "='" & Universal4.Database.NINS(FieldArray(i).FieldValue, "", "").Replace("'", "''") & "'"
                                FIRST = False

                            Case DBFieldArray.DatenTyp.ZahlINT
                                strQuery &= IIf(FIRST = False, " AND ", "") & Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "=" & Universal4.Database.NINI(FieldArray(i).FieldValue, 0, 0)
                                FIRST = False

                            Case DBFieldArray.DatenTyp.ZahlDBL
                                strQuery &= IIf(FIRST = False, " AND ", "") & Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "=" & Universal4.Database.NIND(FieldArray(i).FieldValue, 0, 0).ToString.Replace(",", ".")
                                FIRST = False

                            Case DBFieldArray.DatenTyp.Datum

                                If IsDate(FieldArray(i).FieldValue) Then
                                    If CType(FieldArray(i).FieldValue, Date).Year >= 1800 Then

                                        If DatabaseType = Universal4.Database.EnumConnectionType.Access Then
                                            strQuery &= IIf(FIRST = False, " AND ", "")
                                            strQuery &= Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "=#" & CType(FieldArray(i).FieldValue, Date).Month.ToString.PadLeft(2, "0"c) & "/" & CType(FieldArray(i).FieldValue, Date).Day.ToString.PadLeft(2, "0"c) & "/" & CType(FieldArray(i).FieldValue, Date).Year.ToString.PadLeft(4, "0"c) & " " & CType(FieldArray(i).FieldValue, Date).Hour.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Minute.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Second.ToString.PadLeft(2, "0"c) & "#"
                                            FIRST = False
                                        ElseIf DatabaseType = Universal4.Database.EnumConnectionType.SQLServer Then
                                            strQuery &= IIf(FIRST = False, " AND ", "")
                                            strQuery &= Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "='" & CType(FieldArray(i).FieldValue, Date).Year.ToString.PadLeft(4, "0"c) & CType(FieldArray(i).FieldValue, Date).Month.ToString.PadLeft(2, "0"c) & CType(FieldArray(i).FieldValue, Date).Day.ToString.PadLeft(2, "0"c) & " " & CType(FieldArray(i).FieldValue, Date).Hour.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Minute.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Second.ToString.PadLeft(2, "0"c) & "'"
                                            FIRST = False
                                        End If
                                    End If
                                End If

                        End Select
                    Next
            End Select

            ' The result ends up here for every QueryType. If the Select matched no case, this is
            ' still the empty starting string.
            Return strQuery

        Catch ex As Exception
            ' On any exception the error is passed to Universal4.FileIO.WriteErrorLog and
            ' execution falls through to the final Return, so callers see an empty string.
            Universal4.FileIO.WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Builds one INSERT ... SELECT in which the database computes the new ID as MAX(IDField)+1
    ''' from the same table. For example, this gives "INSERT INTO T (ID, A) SELECT COALESCE(MAX(ID),
    ''' 0) + 1, 'x' FROM T". The ID column comes first here, unlike in CreateQuery.
    ''' </summary>
    Public Function CreateQueryMaxID(ByVal DatabaseType As Universal4.Database.EnumConnectionType, ByVal TableName As String, ByVal IDField As String) As String
        Try
            Dim strQuery As String = ""

            ' An empty IDField or an empty field list returns an empty string instead of a partial
            ' statement.
            If IDField.Length = 0 Then Return ""
            If FieldArray.Count = 0 Then
                Return strQuery
            End If

            strQuery = "INSERT INTO " & TableName
            strQuery &= " ("
            ' The check at the top guarantees IDField is not empty, so this branch is always
            ' taken.
            If IDField.Length > 0 Then
                strQuery &= IDField
                If FieldArray.Count > 0 Then strQuery &= ", "
            End If

            For i As Integer = 0 To FieldArray.Count - 1
                strQuery &= Universal4.Database.NINS(FieldArray(i).FieldName, "", "")
                If i <> FieldArray.Count - 1 Then strQuery &= ", "
            Next
            ' The statement has no VALUES part. The SELECT below supplies the row, and its first
            ' expression fills the ID column.
            strQuery &= ") "
            ' MAX of an empty table is NULL: the first row gets 1.
            If DatabaseType = Universal4.Database.EnumConnectionType.Access Then
                strQuery &= "SELECT IIF(MAX(" & IDField & ") IS NULL, 0, MAX(" & IDField & ")) + 1, "
            Else
                ' If the largest existing ID is 41, the new row gets 42.
                strQuery &= "SELECT COALESCE(MAX(" & IDField & "), 0) + 1, "
            End If

            ' Value expressions follow the column order exactly. As in the INSERT path of
            ' CreateQuery, Datum values are converted without an IsDate check.
            For i As Integer = 0 To FieldArray.Count - 1

                Select Case FieldArray(i).FieldType
                    Case DBFieldArray.DatenTyp.Text, DBFieldArray.DatenTyp.TextMemo
                        strQuery &= "'" & Universal4.Database.NINS(FieldArray(i).FieldValue, "", "").Replace("'", "''") & "'"
                    Case DBFieldArray.DatenTyp.ZahlINT
                        strQuery &= Universal4.Database.NINI(FieldArray(i).FieldValue, 0, 0)
                    Case DBFieldArray.DatenTyp.ZahlDBL
                        strQuery &= Universal4.Database.NIND(FieldArray(i).FieldValue, 0, 0).ToString.Replace(",", ".")
                    Case DBFieldArray.DatenTyp.Datum
                        If DatabaseType = Universal4.Database.EnumConnectionType.Access Then
                            strQuery &= "#" & CType(FieldArray(i).FieldValue, Date).Month.ToString.PadLeft(2, "0"c) & "/" & CType(FieldArray(i).FieldValue, Date).Day.ToString.PadLeft(2, "0"c) & "/" & CType(FieldArray(i).FieldValue, Date).Year & " " & CType(FieldArray(i).FieldValue, Date).Hour.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Minute.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Second.ToString.PadLeft(2, "0"c) & "#"
                        ElseIf DatabaseType = Universal4.Database.EnumConnectionType.SQLServer Then
                            strQuery &= "'" & CType(FieldArray(i).FieldValue, Date).Year & CType(FieldArray(i).FieldValue, Date).Month.ToString.PadLeft(2, "0"c) & CType(FieldArray(i).FieldValue, Date).Day.ToString.PadLeft(2, "0"c) & " " & CType(FieldArray(i).FieldValue, Date).Hour.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Minute.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Second.ToString.PadLeft(2, "0"c) & "'"
                        End If
                End Select
                If i <> FieldArray.Count - 1 Then strQuery &= ", "
            Next

            ' MAX is an aggregate and there is no GROUP BY, so the SELECT returns exactly one row
            ' even when the table is empty. As a result, exactly one row is inserted.
            strQuery &= " FROM " & TableName

            Return strQuery

        Catch ex As Exception
            Universal4.FileIO.WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Builds a SELECT of IDField that matches every collected field joined with AND, for looking
    ''' up the ID of a row that has these values. It has the same empty-input rules as
    ''' CreateQueryMaxID.
    ''' </summary>
    Public Function CreateFindIDSelect(ByVal DatabaseType As Universal4.Database.EnumConnectionType, ByVal TableName As String, ByVal IDField As String) As String
        Try
            Dim strQuery As String = ""

            If IDField.Length = 0 Then Return ""
            If FieldArray.Count = 0 Then
                Return strQuery
            End If

            strQuery = "SELECT " & IDField & " FROM " & TableName
            strQuery &= " WHERE "

            For i As Integer = 0 To FieldArray.Count - 1

                strQuery &= Universal4.Database.NINS(FieldArray(i).FieldName, "", "")

                ' TextMemo is compared with LIKE instead of "=". With no wildcards added, any % or
                ' _ inside the value still act as LIKE wildcards.
                If FieldArray(i).FieldType = DBFieldArray.DatenTyp.TextMemo Then
                    strQuery &= " LIKE "
                Else
                    strQuery &= " = "
                End If

                Select Case FieldArray(i).FieldType
                    Case DBFieldArray.DatenTyp.Text, DBFieldArray.DatenTyp.TextMemo
                        strQuery &= "'" & Universal4.Database.NINS(FieldArray(i).FieldValue, "", "").Replace("'", "''") & "'"
                    Case DBFieldArray.DatenTyp.ZahlINT
                        strQuery &= Universal4.Database.NINI(FieldArray(i).FieldValue, 0, 0)
                    Case DBFieldArray.DatenTyp.ZahlDBL
                        strQuery &= Universal4.Database.NIND(FieldArray(i).FieldValue, 0, 0).ToString.Replace(",", ".")
                    Case DBFieldArray.DatenTyp.Datum
                        If DatabaseType = Universal4.Database.EnumConnectionType.Access Then
                            strQuery &= "#" & CType(FieldArray(i).FieldValue, Date).Month.ToString.PadLeft(2, "0"c) & "/" & CType(FieldArray(i).FieldValue, Date).Day.ToString.PadLeft(2, "0"c) & "/" & CType(FieldArray(i).FieldValue, Date).Year & " " & CType(FieldArray(i).FieldValue, Date).Hour.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Minute.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Second.ToString.PadLeft(2, "0"c) & "#"
                        ElseIf DatabaseType = Universal4.Database.EnumConnectionType.SQLServer Then
                            strQuery &= "'" & CType(FieldArray(i).FieldValue, Date).Year & CType(FieldArray(i).FieldValue, Date).Month.ToString.PadLeft(2, "0"c) & CType(FieldArray(i).FieldValue, Date).Day.ToString.PadLeft(2, "0"c) & " " & CType(FieldArray(i).FieldValue, Date).Hour.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Minute.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Second.ToString.PadLeft(2, "0"c) & "'"
                        End If
                End Select
                ' Fields are joined with " AND ", so a row is returned only when it matches every
                ' field.
                If i <> FieldArray.Count - 1 Then strQuery &= " AND "
            Next

            Return strQuery

        Catch ex As Exception
            Universal4.FileIO.WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Asks the database for MAX(IDField) and returns it plus one, so a largest ID of 41 gives 42.
    ''' It returns -1 when no row comes back or when anything throws.
    ''' </summary>
    Private Function NeueIDErmitteln(ByVal IDField As String, ByVal TableName As String, Optional ByVal WhereCondition As String = "") As Integer

        Try
            Dim strSQL As String = "SELECT MAX(" & IDField & ") AS MaxID FROM " & TableName
            Dim datTemp As New DataTable

            ' Adds an optional filter, so the maximum is taken only over matching rows. " WHERE "
            ' is added only if the trimmed text does not already start with it.
            If WhereCondition.Length > 0 Then
                If Trim(WhereCondition).StartsWith("WHERE", StringComparison.OrdinalIgnoreCase) Then
                    strSQL &= " " & WhereCondition
                Else
                    strSQL &= " WHERE " & WhereCondition
                End If
            End If

            ' Runs the statement through ExecuteSelect.FillTable into a local DataTable. The
            ' result is read from the column aliased MaxID.
            ExecuteSelect.FillTable(datTemp, strSQL, True)

            If datTemp.Rows.Count > 0 Then
                Return Universal4.Database.NINI(datTemp.Rows(0)("MaxID"), 0, 0) + 1
            Else
                Return -1
            End If

        Catch ex As Exception
            ' Every failure, including a failure of the query itself, collapses to -1, so callers
            ' must treat -1 as "no ID".
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Selects which statement CreateQuery builds. Any other value makes it return an empty string.
    ''' </summary>
    Public Enum QueryType
        UPDATE = 1
        INSERT = 2
        DELETE = 9
    End Enum

    ''' <summary>
    ''' Builds a WHERE clause from the fields, with tests joined by AND and the same per-type
    ''' formatting and Datum skipping as the DELETE path. The return type is Object, but every
    ''' return value is a String.
    ''' </summary>
    Public Function CreateWhereCondition(ByVal DatabaseType As Universal4.Database.EnumConnectionType) As Object

        Try
            Dim strQuery As String = ""
            Dim First As Boolean = True

            ' The leading space lets the result be appended straight after a statement. With an
            ' empty list the result is just " WHERE ".
            strQuery = " WHERE "

            For i As Integer = 0 To FieldArray.Count - 1

                Select Case FieldArray(i).FieldType
                    Case DBFieldArray.DatenTyp.Text, DBFieldArray.DatenTyp.TextMemo
                        strQuery &= IIf(First = False, " AND ", "") & Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "='" & Universal4.Database.NINS(FieldArray(i).FieldValue, "", "").Replace("'", "''") & "'"
                        First = False

                    Case DBFieldArray.DatenTyp.ZahlINT
                        strQuery &= IIf(First = False, " AND ", "") & Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "=" & Universal4.Database.NINI(FieldArray(i).FieldValue, 0, 0)
                        First = False

                    Case DBFieldArray.DatenTyp.ZahlDBL
                        strQuery &= IIf(First = False, " AND ", "") & Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "=" & Universal4.Database.NIND(FieldArray(i).FieldValue, 0, 0).ToString.Replace(",", ".")
                        First = False

                    ' Datum fields that are not dates, have a year before 1800, or target another
                    ' database type add nothing. First stays unchanged in those cases, so no
                    ' dangling AND is produced.
                    Case DBFieldArray.DatenTyp.Datum

                        If IsDate(FieldArray(i).FieldValue) Then
                            If CType(FieldArray(i).FieldValue, Date).Year >= 1800 Then

                                If DatabaseType = Universal4.Database.EnumConnectionType.Access Then
                                    strQuery &= IIf(First = False, " AND ", "")
                                    strQuery &= Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "=#" & CType(FieldArray(i).FieldValue, Date).Month.ToString.PadLeft(2, "0"c) & "/" & CType(FieldArray(i).FieldValue, Date).Day.ToString.PadLeft(2, "0"c) & "/" & CType(FieldArray(i).FieldValue, Date).Year.ToString.PadLeft(4, "0"c) & " " & CType(FieldArray(i).FieldValue, Date).Hour.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Minute.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Second.ToString.PadLeft(2, "0"c) & "#"
                                    First = False
                                ElseIf DatabaseType = Universal4.Database.EnumConnectionType.SQLServer Then
                                    strQuery &= IIf(First = False, " AND ", "")
                                    strQuery &= Universal4.Database.NINS(FieldArray(i).FieldName, "", "") & "='" & CType(FieldArray(i).FieldValue, Date).Year.ToString.PadLeft(4, "0"c) & CType(FieldArray(i).FieldValue, Date).Month.ToString.PadLeft(2, "0"c) & CType(FieldArray(i).FieldValue, Date).Day.ToString.PadLeft(2, "0"c) & " " & CType(FieldArray(i).FieldValue, Date).Hour.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Minute.ToString.PadLeft(2, "0"c) & ":" & CType(FieldArray(i).FieldValue, Date).Second.ToString.PadLeft(2, "0"c) & "'"
                                    First = False
                                End If
                            End If
                        End If

                End Select
            Next

            Return strQuery

        Catch ex As Exception
            ' Logs the exception and falls through to return an empty string instead of a partial
            ' clause.
            Universal4.FileIO.WriteErrorLog(ex, Nothing, False, "ERROR.LOG", False)
        End Try

        Return ""

    End Function
End Class
