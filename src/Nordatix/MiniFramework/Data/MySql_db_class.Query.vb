Imports MySql.Data
Imports MySql.Data.Common
Imports MySql.Data.MySqlClient
Imports Nordatix.MiniFramework.Data
Imports Nordatix.MiniFramework.Data.QueryType
Imports System.Data.CommandBehavior


Namespace Nordatix.MiniFramework.Data


#Region "[Departamento]"
Partial Public Class MySql_db_class

    Implements IDataBase
    '  private props
    ' private var for mysql_db_class


    '' 
    '' Function:		Query_cmd_scalar 
    '' Date:			
    '' Parameters: 	Query: String, contains the query to execute
    '' Returns:		True if query is valid, false if not
    '' Desc:			Executes a query command and keeps its single value
    ''
    Public Overloads Function QueryCmdScalar(ByVal Query As String) As Boolean Implements IDataBase.QueryCmdScalar
        Dim OpeStart, OpeEnd As DateTime 'contains the time when the query is started
        Dim dif As System.TimeSpan
        Dim scalarValue As Object

        ' Make sure the SQL query is not null or empty
        If Len(Query) < 1 Then
            Return False
        End If

        ' If the connection hasn't been created yet then do that
        If _connection Is Nothing Then
            If Not OpenConnection() Then
                Return False
            End If
        End If

        ' If the connection is closed or broken then open it again
        If _connection.State = ConnectionState.Closed OrElse _connection.State = ConnectionState.Broken Then
            If Not OpenConnection() Then
                Return False
            End If
        End If

        '
        ' Be sure to close datareaders
        '
        Try
            If _dataReader IsNot Nothing Then
                If Not _dataReader.IsClosed Then
                    _dataReader.Close()
                End If
            End If

            ' If the command object hasn't been created then do it now
            If _command Is Nothing Then
                _command = New MySqlCommand(Query, _connection)
            Else
                _command.Connection = _connection
                ' Set the Query string inside the command object
                _command.CommandText = Query
            End If

            '	If query fail then set curr_row_num to 0
            _returnCode = 0

            If Debug Then
                Console.WriteLine(String.Concat(StringDecoder.cr(""), Environment.NewLine, StringDecoder.cr("cQB1AGUAcgB5ACAAPQAgAHsAMAB9AA=="), Environment.NewLine), Query)
            End If

            OpeStart = Date.Now
            scalarValue = _command.ExecuteScalar()
            If scalarValue Is Nothing Then
                _scalarResult = Nothing
            Else
                _scalarResult = scalarValue.ToString()
            End If
            OpeEnd = Date.Now

            If Debug Then
                dif = OpeEnd - OpeStart
                Console.WriteLine(String.Concat(StringDecoder.cr("UQB1AGUAcgB5ACAAUwB1AGMAYwBlAGQAZQBkACAAaQBuACAAewAwAH0AIABtAGkAbABsAGkAcwBlAGMAbwBuAGQAcwA="), Environment.NewLine), dif.TotalMilliseconds)
            End If

            Return True

        Catch ex As Exception
            LogException(StringDecoder.cr("RQBSAFIATwBSACAAUQB1AGUAcgB5AEMAbQBkAFMAYwBhAGwAYQByACgAKQAgAG0AZQB0AGgAbwBkACEAIABQAHIAbwBiAGEAYgBpAGwAeQAgAGkAbgB2AGEAbABpAGQAIABTAFEATAAgAHEAdQBlAHIAeQAuAA=="), ex)
            Return False
        End Try
    End Function


    '' 
    '' Function:		Query 
    '' Date:			01/12/2002 
    '' Parameters: 	strQuery: String, contains SQL statements
    ''				qtype: Type of query
    ''				cmdBehavior: Command behavior
    '' Returns:		True if the query was executed, false if not
    '' Desc:			Opens the database connection if needed and allows
    ''				data retrieval with a MySqlDataReader object.  This function
    ''				is an overload called when the user wants to choose
    ''				the command behavior and the query type.
    '' 
    Overridable Overloads Function Query(ByVal strQuery As String, ByVal qtype As QueryType, ByVal cmdBehavior As System.Data.CommandBehavior) As Boolean Implements IDataBase.Query
        Dim OpeStart, OpeEnd As DateTime 'contains the time when the query is started
        Dim dif As System.TimeSpan

        ' Make sure the SQL query is not null or empty
        If Len(strQuery) < 1 Then
            Return False
        End If

        ' We can set the Sql statement
        QueryText = strQuery

        'Keep track of the current query type and command behavior
        queryType = qtype
        Me.commandBehavior = cmdBehavior

        ' If the connection hasn't been created yet then do that
        If _connection Is Nothing Then
            If Not OpenConnection() Then
                Return False
            End If
        End If

        ' If the connection is closed or broken then open it again
        If _connection.State = ConnectionState.Closed OrElse _connection.State = ConnectionState.Broken Then
            If Not OpenConnection() Then
                Return False
            End If
        End If

        '
        ' Be sure to close datareaders
        '
        Try
            If _dataReader IsNot Nothing Then
                If Not _dataReader.IsClosed Then
                    _dataReader.Close()
                End If
            End If

            ' If the command object hasn't been created then do it now
            If _command Is Nothing Then
                _command = New MySqlCommand(QueryText, _connection)
            Else
                _command.Connection = _connection
                ' Set the Query string inside the command object
                _command.CommandText = QueryText
            End If

            '	If query fail then set curr_row_num to 0
            _returnCode = 0

            If Debug Then
                Console.WriteLine(String.Concat(StringDecoder.cr(""), Environment.NewLine, StringDecoder.cr("cQB1AGUAcgB5ACAAPQAgAHsAMAB9AA=="), Environment.NewLine), QueryText)
            End If

            OpeStart = Date.Now

            'Switch on the type of query we have
            If queryType = NonQuery Then
                'get the rows affected
                _affectedRowCount = _command.ExecuteNonQuery()
            ElseIf queryType = DataReader Then
                'Return the DataReader
                _dataReader = _command.ExecuteReader(Me.commandBehavior)
            Else
                Return False
            End If

            OpeEnd = Date.Now

            If Debug Then
                dif = OpeEnd - OpeStart
                Console.WriteLine(String.Concat(StringDecoder.cr("UQB1AGUAcgB5ACAAUwB1AGMAYwBlAGQAZQBkACAAaQBuACAAewAwAH0AIABtAGkAbABsAGkAcwBlAGMAbwBuAGQAcwA="), Environment.NewLine), dif.TotalMilliseconds)
            End If

            Return True

        Catch ex As Exception
            LogException(String.Concat(StringDecoder.cr("RQBSAFIATwBSACAAUQB1AGUAcgB5ACgAKQAgAG0AZQB0AGgAbwBkACEAIABQAHIAbwBiAGEAYgBpAGwAeQAgAGkAbgB2AGEAbABpAGQAIABTAFEATAAgAHEAdQBlAHIAeQAuACAAQwB1AHIAcgBlAG4AdAAgAHEAdQBlAHIAeQAgAHAAZQBuAGQAaQBuAGcAIABpAHMAOgA="), Environment.NewLine, QueryText, Environment.NewLine), ex)
            Return False
        End Try
    End Function

    '' 
    '' Function:		Query 
    '' Date:			01/12/2002 
    '' Parameters: 	strQuery: String, contains SQL statements
    ''				qtype: Type of query
    '' Returns:		True if the query was executed, false if not
    '' Desc:			Runs the query with the default command behavior.
    ''				This function is the overload that the user calls
    ''				when he wishes to choose a different Query Type
    ''				from the default.
    '' 
    Overridable Overloads Function Query(ByVal strQuery As String, ByVal qtype As QueryType) As Boolean Implements IDataBase.Query
        ' Make sure the SQL query is not null or empty
        If Len(strQuery) < 1 Then
            Return False
        End If

        ' We can set the Sql statement
        QueryText = strQuery

        queryType = qtype

        ' During this last query, what was the command behavior
        commandBehavior = System.Data.CommandBehavior.Default

        ' Order ADO.NET to run the query
        Try
            Return Query(QueryText, queryType, commandBehavior)
        Catch ex As Exception
            Throw New Exception(String.Concat(Environment.NewLine, StringDecoder.cr("TQB5AFMAcQBsAF8AZABiAF8AYwBsAGEAcwBzACAAZQByAHIAbwByADoAIAA="), Environment.NewLine), ex)
        End Try

    End Function

    '' 
    '' Function:		Query 
    '' Date:			01/12/2002 
    '' Parameters: 	strQuery: String, contains SQL statements
    '' Returns:		True if the query was executed, false if not
    '' Desc:			Runs the query as a DataReader query.  This function
    ''				is the overload called by the user when he wants to
    ''				work only with the defaults.  The default query type
    ''				is Datareader and the default command behavior is
    ''				CommandBehavior.Default
    '' 
    Overridable Overloads Function Query(ByVal strQuery As String) As Boolean Implements IDataBase.Query
        ' Make sure the SQL query is not null or empty
        If Len(strQuery) < 1 Then
            Return False
        End If

        ' We can set the Sql statement
        QueryText = strQuery

        queryType = DataReader 'valid for vbClass
        ' Order ADO.NET to run the query
        Try
            Return Query(QueryText, queryType)
        Catch ex As Exception
            Throw New Exception(String.Concat(Environment.NewLine, StringDecoder.cr("TQB5AFMAcQBsAF8AZABiAF8AYwBsAGEAcwBzACAAZQByAHIAbwByADoAIAA="), Environment.NewLine), ex)
        End Try
    End Function


    '' 
    '' Function:		NextRecord
    '' Date:			Apr 7, 04
    '' Parameters: 	None
    '' Returns:		true/false
    '' Desc:			This function moves the
    ''						current pointer to the next record.  This function
    ''						should be called just after a database query in order
    ''						to check to see if the query generated any records
    ''				
    '' 
    Overridable Overloads Function NextRecord() As Boolean Implements IDataBase.NextRecord
        'If no connection exists or connection hasen't been previously open then return false
        If _connection Is Nothing Then
            Return False
        End If

        If _connection.State <> ConnectionState.Open Then
            Return False
        End If

        If _dataReader Is Nothing Then
            Return False
        End If

        If _dataReader.IsClosed Then
            Return False
        End If

        If Not _dataReader.HasRows Then
            Return False
        End If

        'If we got to the end of the file, then return false
        Try
            If _dataReader.Read() = True Then
                _returnCode += 1
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(String.Concat(Environment.NewLine, StringDecoder.cr("TQB5AFMAcQBsAF8AZABiAF8AYwBsAGEAcwBzACAAZQByAHIAbwByADoAIAA="), Environment.NewLine), ex)
        End Try

    End Function


    '' 
    '' Function:		Returns the next recordset, if any.
    '' Date:			27/4/06
    '' Parameters: 	
    '' Returns:		True if succed moving to next recordset, false if not
    ''							(and if no recordset has been obtained from the query).
    '' Desc:			Move the result pointer at the next recordset retuned.
    '' 
    Overridable Overloads Function NextResulset() As Boolean Implements IDataBase.NextResulset
        'If no connection exists or connection hasen't been previously open then return false
        If _connection Is Nothing Then
            Return False
        End If

        If _connection.State <> ConnectionState.Open Then
            Return False
        End If

        If _dataReader Is Nothing Then
            Return False
        End If

        Try
            If _dataReader.NextResult() = True Then
                'reset to 0 the record row number (from 1!)
                _returnCode = 0

                Return True
            Else
                'No other recordset available
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(String.Concat(Environment.NewLine, StringDecoder.cr("TQB5AFMAcQBsAF8AZABiAF8AYwBsAGEAcwBzACAAZQByAHIAbwByADoAIAA="), Environment.NewLine), ex)
        End Try

    End Function


    '' 
    '' Function:		HasRows 
    '' Date:			01/12/2002 
    '' Parameters: 	null
    '' Returns:		True or false
    '' Desc:			Returns true if the database query generated
    ''				any records.
    '' 
    Public Function HasRows() As Boolean Implements IDataBase.HasRows
        If queryType = NonQuery Then
            ' If set nonquery then all records are afferent
            If _affectedRowCount > 0 Then
                Return True
            Else
                Return False
            End If

        Else
            Try
                If _dataReader.HasRows = True Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                Throw New Exception(String.Concat(Environment.NewLine, Environment.NewLine, StringDecoder.cr("TQB5AFMAcQBsAF8AZABiAF8AYwBsAGEAcwBzACAAZQByAHIAbwByADoAIAA="), Environment.NewLine, Environment.NewLine), ex)
            End Try
        End If
    End Function


    Public Overloads Function Seek(ByVal pos As Integer) As Boolean Implements IDataBase.Seek
        'make sure the position is valid
        If pos < 1 Then
            Return False
        End If

        Dim i As Integer

        i = 0
        Try
            While i < pos AndAlso _dataReader.Read() = True
                i += 1
            End While

            'EOF before the position
            If i <> pos Then
                Return False
            End If

            'ok, now the pointer is positioned at pos(i=pos) position
            'set the curr_row_num to the new position
            _returnCode = pos

            Return True

        Catch ex As Exception
            LogException(StringDecoder.cr("RgBBAFQAQQBMACAARQBSAFIATwBSACAAUwBlAGUAawAoACkAIABtAGUAdABoAG8AZAAhAA=="), ex)
            Return False

        End Try

    End Function
    '' 
    '' Function:		Fetch
    '' Date:			
    '' Parameters: 	FieldName: String, contains the name of the database field
    '' Returns:		the field value
    '' Desc:			Returns a string value contained in the field
    ''				specified either by name or by number.
    '' 
    Public Overloads Function Fetch(ByVal fieldname As String) As String Implements IDataBase.Fetch
        Try
            If _dataReader(fieldname) Is System.DBNull.Value Then
                Return Nothing
            Else
                Return _dataReader(fieldname).ToString()
            End If
        Catch ex As Exception
            LogException(StringDecoder.cr("RQBSAFIATwBSACAARgBlAHQAYwBoACgAKQAgAG0AZQB0AGgAbwBkACEA"), ex)
            Return ""
        End Try
    End Function
    Public Overloads Function FieldValue(ByVal fieldname As String) As String Implements IDataBase.f
        Return Fetch(fieldname)
    End Function

    '' 
    '' Function:		Fetch
    '' Date:			
    '' Parameters: 	fieldnum: Integer, contains the number of the database field
    '' Returns:		the field value as string
    '' Desc:			Returns a string value contained in the field
    ''				specified either by name or by number.
    '' 
    Public Overloads Function Fetch(ByVal fieldnum As Integer) As String Implements IDataBase.Fetch
        Try
            If _dataReader.IsDBNull(fieldnum) = True Then
                Return Nothing
            Else
                Return _dataReader.GetValue(fieldnum).ToString()
            End If
        Catch ex As Exception
            LogException(StringDecoder.cr("RQBSAFIATwBSACAARgBlAHQAYwBoACgAKQAgAG0AZQB0AGgAbwBkACEA"), ex)
            Return ""
        End Try

    End Function

    Public Overloads Function FieldValue(ByVal fieldnum As Integer) As String Implements IDataBase.f
        Return Fetch(fieldnum)
    End Function

End Class
#End Region


End Namespace
