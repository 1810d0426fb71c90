Imports System.Data.Common
Imports System.Globalization
Imports System.Reflection
Imports MySql.Data.MySqlClient

Namespace Nordatix.MiniFramework.Data
    Partial Public Class MySql_db_class
        Implements IDataBase

#Region " Database Generic Info "

        ''' <summary>
        ''' Reopens only a missing, Closed or Broken connection; other states such as Open or
        ''' Connecting count as usable, and the result is whatever OpenConnection reports.
        ''' </summary>
        Private Function EnsureConnection() As Boolean
            If _connection Is Nothing OrElse _connection.State = ConnectionState.Closed OrElse _connection.State = ConnectionState.Broken Then
                Return OpenConnection()
            End If
            Return True
        End Function

        Public Function ChangeDB(ByVal NewDB As String) As Boolean Implements IDataBase.ChangeDB
            If Not EnsureConnection() Then Return False
            Try
                _connection.ChangeDatabase(NewDB)
                ' DataBase changes only after ChangeDatabase succeeds, so on an exception it keeps
                ' its previous value.
                DataBase = NewDB
                Return True
            Catch ex As Exception
                LogException("ERROR ChangeDB() method!", ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' These getters return the shared objects as they are; each may be Nothing until a method
        ''' creates it, and every fill replaces _dataAdapter.
        ''' </summary>
        Public Function GetConnection() As MySqlConnection Implements IDataBase.GetConnection
            Return _connection
        End Function

        Public Function GetCommand() As MySqlCommand Implements IDataBase.GetCommand
            Return _command
        End Function

        Public Function GetDataReader() As MySqlDataReader Implements IDataBase.GetDataReader
            Return _dataReader
        End Function

        Public Function GetDataAdapter() As MySqlDataAdapter Implements IDataBase.GetDataAdapter
            Return _dataAdapter
        End Function

        Public Function GetServerVersion() As String Implements IDataBase.GetServerVersion
            If Not EnsureConnection() Then Return ""
            Return _connection.ServerVersion
        End Function

        ''' <summary>The highest value of the primary key in the table; 0 when there is none.</summary>
        Public Function LastInsertID(ByVal PrimaryKeyName As String, ByVal MappingDbTableName As String) As Integer Implements IDataBase.LastInsertID
            ' OrElse skips ScalarValue when the query fails; otherwise an empty ScalarValue also
            ' gives 0. For id and t the query is SELECT MAX(`id`) FROM `t`.
            If Not QueryCmdScalar("SELECT MAX(" & QuoteName(PrimaryKeyName) & ") FROM " & QuoteName(MappingDbTableName)) OrElse String.IsNullOrEmpty(ScalarValue) Then
                Return 0
            End If
            ' CInt rounds fractional text and throws for text that is not numeric or does not fit
            ' an Integer.
            Return CInt(ScalarValue)
        End Function

        ''' <summary>
        ''' Doubling inner backticks keeps the name one identifier: a`b becomes `a``b`.
        ''' </summary>
        Private Shared Function QuoteName(ByVal name As String) As String
            Return "`" & name.Replace("`", "``") & "`"
        End Function

#End Region

#Region " Meta Data "

        ''' <summary>
        ''' One entry per column attribute, each an array over the table's columns in column order.
        ''' </summary>
        Public Function MetaData(ByVal table As String, ByVal full As Boolean) As Dictionary(Of String, String()) Implements IDataBase.MetaData
            ' keys and columns are parallel, so the key at each position gets the result column at
            ' the same position; both lists must keep equal length and order.
            Dim keys As New List(Of String) From {StringDecoder.cr("bgBhAG0AZQA="), StringDecoder.cr("dAB5AHAAZQA="), StringDecoder.cr(""), "key", StringDecoder.cr("ZABlAGYAYQB1AGwAdAA="), StringDecoder.cr("ZQB4AHQAcgBhAA==")}
            Dim columns As New List(Of String) From {"Field", "Type", "Null", "Key", "Default", "Extra"}
            ' SHOW FULL COLUMNS adds Collation, Privileges and Comment, so full appends three
            ' entries to both lists.
            If full Then
                keys.AddRange({"collation", "privileges", "comment"})
                columns.AddRange({"Collation", "Privileges", "Comment"})
            End If

            ' The lists exist before the query runs, so a failed query still returns every key,
            ' each with an empty array.
            Dim values As New List(Of List(Of String))
            For Each key As String In keys
                values.Add(New List(Of String))
            Next
            If Query(If(full, "SHOW FULL COLUMNS FROM ", "SHOW COLUMNS FROM ") & QuoteName(table)) Then
                While NextRecord()
                    ' Each record describes one table column, so for a table of 4 columns every
                    ' array has 4 elements and index i always means the i-th column.
                    For index As Integer = 0 To columns.Count - 1
                        values(index).Add(Fetch(columns(index)))
                    Next
                End While
            End If

            Dim dict As New Dictionary(Of String, String())
            ' Assigning through the indexer lets a repeated key overwrite the earlier array
            ' instead of throwing as Add would.
            For index As Integer = 0 To keys.Count - 1
                dict(keys(index)) = values(index).ToArray()
            Next
            Return dict
        End Function

        Public Function TableNames() As ArrayList Implements IDataBase.TableNames
            Dim names As New ArrayList
            ' SHOW TABLES has a single column, read by position; a failed query gives an empty
            ' list.
            If Query("SHOW TABLES") Then
                While NextRecord()
                    names.Add(Fetch(0))
                End While
            End If
            Return names
        End Function

        Public Function GetDsTableIndexes(ByVal table As String) As DataSet Implements IDataBase.GetDsTableIndexes
            Dim ds As New DataSet
            ' The Boolean from FillDataSet is dropped, so a failure returns an empty DataSet
            ' rather than an error.
            FillDataSet(ds, "SHOW INDEX FROM " & QuoteName(table))
            Return ds
        End Function

#End Region

#Region " Generic save method "

        ''' <summary>
        ''' UPDATE of the columns that the object has a field for, WHERE strWhere or, when none is
        ''' given, where the primary key equals the object's value for it.
        ''' </summary>
        Public Function GetUpdateForSave(ByVal TableName As String, ByVal objdb As Object, ByVal CleanUp As Boolean, ByVal strWhere As String) As String Implements IDataBase.GetUpdateForSave
            ' Only the basic attributes are needed; every array in dict is indexed by column
            ' position, so index below selects one column across them all.
            Dim dict As Dictionary(Of String, String()) = MetaData(TableName, False)
            Dim names As String() = dict(StringDecoder.cr("bgBhAG0AZQA="))
            Dim assignments As New List(Of String)
            Dim keyWhere As String = ""

            For index As Integer = 0 To names.Length - 1
                ' Splitting on one character lets the token test below match whole words only,
                ' since Array.IndexOf compares entire elements.
                Dim extra As String() = dict(StringDecoder.cr("ZQB4AHQAcgBhAA=="))(index).Split(New Char() {StringDecoder.cr("IAA=").Chars(0)})
                ' Lookup is by the exact column name and finds only non-public fields, instance or
                ' Shared; a public field or a property of that name is not found.
                Dim fld As FieldInfo = objdb.GetType().GetField(names(index), BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic)
                ' Columns without a field, with the tested token in the split attribute, or with a
                ' blank attribute are left out of SET entirely.
                If fld Is Nothing OrElse Array.IndexOf(extra, StringDecoder.cr("YQB1AHQAbwBfAGkAbgBjAHIAZQBtAGUAbgB0AA==")) >= 0 OrElse
                    String.IsNullOrEmpty(dict(StringDecoder.cr("dAB5AHAAZQA="))(index).Trim()) Then
                    Continue For
                End If

                Dim assignment As String = QuoteName(names(index)) & " = " & SqlLiteral(fld.GetValue(objdb), CleanUp)
                assignments.Add(assignment)
                ' Only the first PRI column supplies keyWhere, so a composite key contributes only
                ' its first part. With id (PRI) and name holding 5 and x, and CleanUp False, the
                ' text is UPDATE `t` SET `id` = '5', `name` = 'x' WHERE `id` = '5'.
                If dict("key")(index) = "PRI" AndAlso keyWhere = "" Then keyWhere = assignment
            Next

            ' A caller's strWhere replaces the key condition and goes in as raw SQL; with neither,
            ' there is no WHERE clause and every row is updated.
            If String.IsNullOrEmpty(strWhere) Then strWhere = keyWhere
            Return "UPDATE " & QuoteName(TableName) & " SET " & String.Join(", ", assignments) & If(strWhere = "", "", " WHERE " & strWhere)
        End Function

        Public Function GetUpdateForSave(ByVal TableName As String, ByVal objdb As Object, ByVal CleanUp As Boolean) As String Implements IDataBase.GetUpdateForSave
            Return GetUpdateForSave(TableName, objdb, CleanUp, "")
        End Function

        ''' <summary>
        ''' CleanUp defaults to True, so values go through CleanupText rather than
        ''' MySqlHelper.EscapeString.
        ''' </summary>
        Public Function GetUpdateForSave(ByVal TableName As String, ByVal objdb As Object) As String Implements IDataBase.GetUpdateForSave
            Return GetUpdateForSave(TableName, objdb, True)
        End Function

        ''' <summary>
        ''' Nothing becomes the unquoted keyword NULL; every other value is quoted, so True gives
        ''' '1', 3.5 gives '3.5' under any culture, and a Date gives 24-hour year-month-day text.
        ''' </summary>
        Private Shared Function SqlLiteral(ByVal value As Object, ByVal CleanUp As Boolean) As String
            Dim text As String
            If value Is Nothing Then
                Return "NULL"
            ElseIf TypeOf value Is Date Then
                text = DirectCast(value, Date).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            ElseIf TypeOf value Is Boolean Then
                text = If(DirectCast(value, Boolean), "1", "0")
            Else
                ' DBNull.Value converts to an empty string, so it becomes '' rather than NULL.
                text = Convert.ToString(value, CultureInfo.InvariantCulture)
            End If
            Return "'" & If(CleanUp, CleanupText(text), MySqlHelper.EscapeString(text)) & "'"
        End Function

#End Region

#Region " LOCK/UNLOCK "

        ''' <summary>
        ''' Only builds the statement; the caller runs it, and the lock lasts for the session until
        ''' UNLOCK TABLES.
        ''' </summary>
        Public Function LockTableWrite(ByVal TableName As String) As String Implements IDataBase.LockTableWrite
            Return "LOCK TABLES " & QuoteName(TableName) & " WRITE"
        End Function

        Public Function UnLockTableWrite(ByVal TableName As String) As String Implements IDataBase.UnLockTableWrite
            ' TableName is unused: UNLOCK TABLES releases every table lock the session holds.
            Return "UNLOCK TABLES"
        End Function

#End Region

#Region " DB Object Utilities "

        ''' <summary>
        ''' Every fill overload passes its own adapter call as fill, while connection, command and
        ''' error handling live here; an empty or Nothing query or no usable connection returns
        ''' False, and any exception is logged with the query and returns False.
        ''' </summary>
        Private Function FillWith(ByVal strQuery As String, ByVal fill As Action(Of MySqlDataAdapter)) As Boolean
            If Len(strQuery) < 1 OrElse Not EnsureConnection() Then
                Return False
            End If
            Try
                ' A connection allows one open reader, so one left by an earlier query is closed
                ' first or the fill would fail.
                If _dataReader IsNot Nothing AndAlso Not _dataReader.IsClosed Then
                    _dataReader.Close()
                End If
                ' _command is reused, not replaced, so parameters CallText put on it are still
                ' attached when the CALL text runs.
                If _command Is Nothing Then _command = New MySqlCommand()
                _command.Connection = _connection
                _command.CommandText = strQuery
                ' QueryText keeps the statement for the overloads that take only a DataSet or
                ' DataTable.
                QueryText = strQuery
                _dataAdapter = New MySqlDataAdapter(_command)
                fill(_dataAdapter)
                Return True
            Catch ex As Exception
                LogException("ERROR Fill method! " & strQuery, ex)
                Return False
            End Try
        End Function

        ''' <summary>Fills one page of pagesize rows; the first page is page 0.</summary>
        Public Function FillDataSet(ByVal ds As DataSet, ByVal strQuery As String, ByVal TableMappingName As String, ByVal pagesize As Integer, ByVal page As Integer) As Boolean Implements IDataBase.FillDataSet
            ' Skips page * pagesize rows and keeps at most pagesize, so pagesize 20 and page 2
            ' give rows 40 to 59.
            Return FillWith(strQuery, Sub(adapter) adapter.Fill(ds, page * pagesize, pagesize, TableMappingName))
        End Function

        Public Function FillDataSet(ByVal ds As DataSet, ByVal strQuery As String, ByVal TableMappingName As String) As Boolean Implements IDataBase.FillDataSet
            Return FillWith(strQuery, Sub(adapter) adapter.Fill(ds, TableMappingName))
        End Function

        Public Function FillDataSet(ByVal ds As DataSet, ByVal strQuery As String) As Boolean Implements IDataBase.FillDataSet
            Return FillWith(strQuery, Sub(adapter) adapter.Fill(ds))
        End Function

        ''' <summary>Fills the DataSet from the last query.</summary>
        Public Function FillDataSet(ByVal ds As DataSet) As Boolean Implements IDataBase.FillDataSet
            Return FillDataSet(ds, QueryText)
        End Function

        Public Function FillDataTable(ByVal ds As DataTable, ByVal strQuery As String, ByVal TableMappingName As String) As Boolean Implements IDataBase.FillDataTable
            ' The rename happens before the fill, so it stays even when the fill fails.
            ds.TableName = TableMappingName
            Return FillDataTable(ds, strQuery)
        End Function

        Public Function FillDataTable(ByVal ds As DataTable, ByVal strQuery As String) As Boolean Implements IDataBase.FillDataTable
            Return FillWith(strQuery, Sub(adapter) adapter.Fill(ds))
        End Function

        ''' <summary>Fills the DataTable from the last query.</summary>
        Public Function FillDataTable(ByVal ds As DataTable) As Boolean Implements IDataBase.FillDataTable
            Return FillDataTable(ds, QueryText)
        End Function

#End Region

#Region " Stored Procedures "

        ''' <summary>
        ''' Puts the parameters on the command, as they are, and gives the CALL text that names them.
        ''' </summary>
        Private Function CallText(ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection) As String
            ' Clears and refills the parameters of the shared _command, so it must run just before
            ' the call that uses the returned text.
            Dim names As New List(Of String)
            If _command Is Nothing Then _command = New MySqlCommand()
            _command.Parameters.Clear()
            For Each param As DbParameter In paramsCollection
                _command.Parameters.Add(param)
                ' A missing @ is added in the CALL text only, not to the parameter: names id and
                ' @code give CALL p(@id, @code).
                names.Add(If(param.ParameterName.StartsWith("@"), "", "@") & param.ParameterName)
            Next
            Return "CALL " & storedProcedureName & "(" & String.Join(", ", names) & ")"
        End Function

        Public Overloads Function Query(ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection, ByVal qtype As QueryType, ByVal cmdBehavior As CommandBehavior) As Boolean Implements IDataBase.Query
            ' CallText runs first, so the parameters are on _command before Query gets the text.
            Return Query(CallText(storedProcedureName, paramsCollection), qtype, cmdBehavior)
        End Function

        Public Overloads Function Query(ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection, ByVal qtype As QueryType) As Boolean Implements IDataBase.Query
            Return Query(storedProcedureName, paramsCollection, qtype, CommandBehavior.Default)
        End Function

        Public Overloads Function Query(ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection) As Boolean Implements IDataBase.Query
            Return Query(storedProcedureName, paramsCollection, QueryType.DataReader)
        End Function

        Public Overloads Function QueryCmdScalar(ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection) As Boolean Implements IDataBase.QueryCmdScalar
            Return QueryCmdScalar(CallText(storedProcedureName, paramsCollection))
        End Function

        Public Function FillDataSet(ByVal ds As DataSet, ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection, ByVal TableMappingName As String, ByVal pagesize As Integer, ByVal page As Integer) As Boolean Implements IDataBase.FillDataSet
            ' Stored-procedure fills turn their parameters into CALL text and then take the
            ' plain-query path through FillWith.
            Return FillDataSet(ds, CallText(storedProcedureName, paramsCollection), TableMappingName, pagesize, page)
        End Function

        Public Function FillDataSet(ByVal ds As DataSet, ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection, ByVal TableMappingName As String) As Boolean Implements IDataBase.FillDataSet
            Return FillDataSet(ds, CallText(storedProcedureName, paramsCollection), TableMappingName)
        End Function

        Public Function FillDataSet(ByVal ds As DataSet, ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection) As Boolean Implements IDataBase.FillDataSet
            Return FillDataSet(ds, CallText(storedProcedureName, paramsCollection))
        End Function

        Public Function FillDataTable(ByVal dt As DataTable, ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection, ByVal TableMappingName As String) As Boolean Implements IDataBase.FillDataTable
            Return FillDataTable(dt, CallText(storedProcedureName, paramsCollection), TableMappingName)
        End Function

        Public Function FillDataTable(ByVal dt As DataTable, ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection) As Boolean Implements IDataBase.FillDataTable
            Return FillDataTable(dt, CallText(storedProcedureName, paramsCollection))
        End Function

#End Region

    End Class
End Namespace
