' Declares the contract for a database helper bound to the MySQL client, covering connection
' settings, query execution, row-by-row reading of results, schema lookups and filling of DataSet
' and DataTable objects. A caller sets the connection properties or a connection string, runs
' Query or QueryCmdScalar, then reads results through the navigation members or AffectedRow and
' ScalarValue. Query and fill methods return only a Boolean, so data comes back through the object
' or through the DataSet or DataTable passed in. The interface extends IDisposable, so each
' instance should be disposed when done.
Imports System.Data.Common
Imports System.Collections
Imports MySql.Data.MySqlClient
Imports System.Data

Namespace Nordatix.MiniFramework.Data
    Public Interface IDataBase
        Inherits IDisposable

#Region "Property"
        Property Server() As String
        Property DataBase() As String
        Property Uid() As String
        Property Password() As String
        Property [Option]() As String
        Property Port() As String
        Property QueryText() As String
        ReadOnly Property AffectedRow() As Int32
        ''' <summary>
        ''' ScalarValue is typed as String whatever the column type, so callers convert it
        ''' themselves.
        ''' </summary>
        ReadOnly Property ScalarValue() As String

        Property Debug() As Boolean
#End Region

#Region "Query Content & Free"

        Sub SetConnString(ByVal constring As String)
        Sub SetConnString()
        Sub Free()

        Function QueryCmdScalar(ByVal Query As String) As Boolean

#End Region

#Region "Query Metodi"

        ''' <summary>
        ''' Each shorter overload drops a parameter, first CommandBehavior and then QueryType, so
        ''' the caller no longer passes those choices.
        ''' </summary>
        Function Query(ByVal strQuery As String, ByVal qtype As QueryType, ByVal cmdBehavior As CommandBehavior) As Boolean

        Function Query(ByVal strQuery As String, ByVal qtype As QueryType) As Boolean

        Function Query(ByVal strQuery As String) As Boolean

#End Region

#Region "Recordset Navigation"

        ''' <summary>
        ''' NextRecord and NextResulset move through the rows and result sets of the last query, and
        ''' the Fetch members read a field of the current row as String, by column name or by
        ''' number.
        ''' </summary>
        Function NextRecord() As Boolean
        Function NextResulset() As Boolean

        Function HasRows() As Boolean
        Function Seek(ByVal pos As Integer) As Boolean
        Function Fetch(ByVal fieldname As String) As String
        Function f(ByVal fieldname As String) As String
        Function Fetch(ByVal fieldnum As Integer) As String
        Function f(ByVal fieldnum As Integer) As String

#End Region

#Region "ID's functions"

        ''' <summary>
        ''' Takes the key column name and the table name and returns the id as Integer.
        ''' </summary>
        Function LastInsertID(ByVal PrimaryKeyName As String, ByVal MappingDbTableName As String) As Integer

#End Region

#Region "Database Generic Info"

        Function ChangeDB(ByVal NewDB As String) As Boolean
        ''' <summary>
        ''' These four return MySqlClient types directly, so code that uses them is tied to that
        ''' provider.
        ''' </summary>
        Function GetConnection() As MySqlConnection
        Function GetCommand() As MySqlCommand
        Function GetDataReader() As MySqlDataReader
        Function GetDataAdapter() As MySqlDataAdapter
        Function GetServerVersion() As String

#End Region

#Region "Generic save method"
        ''' <summary>
        ''' Salva un record in base agli oggetti del suo database legati alle proprieta'
        ''' </summary>
        ''' <param name="TableName">string</param>
        ''' <param name="objdb">object</param>
        ''' <returns>string</returns>
        Function GetInsertForSave(ByVal TableName As String, ByVal objdb As Object, ByVal CleanUp As Boolean) As String

        ''' <summary>
        ''' The save builders accept any Object and return a String rather than a success flag; the
        ''' overloads differ by the CleanUp flag and, for updates, by an explicit WHERE string.
        ''' </summary>
        Function GetInsertForSave(ByVal TableName As String, ByVal objdb As Object) As String

        Function GetUpdateForSave(ByVal TableName As String, ByVal objdb As Object, ByVal CleanUp As Boolean, ByVal strWhere As String) As String

        Function GetUpdateForSave(ByVal TableName As String, ByVal objdb As Object, ByVal CleanUp As Boolean) As String

        Function GetUpdateForSave(ByVal TableName As String, ByVal objdb As Object) As String

#End Region

#Region "LOCK/UNLOCK"

        Function LockTableWrite(ByVal TableName As String) As String
        Function UnLockTableWrite(ByVal TableName As String) As String

#End Region

#Region "Meta Data"
        ''' <summary>
        ''' Returns a dictionary from String keys to String arrays for the named table, with the
        ''' full flag passed through.
        ''' </summary>
        Function MetaData(ByVal table As String, ByVal full As Boolean) As Collections.Generic.Dictionary(Of String, String())

        ''' <summary>
        ''' TableNames returns a non-generic ArrayList, so its elements come back as Object and need
        ''' casting.
        ''' </summary>
        Function TableNames() As ArrayList

#End Region

#Region "Indici"
        Function GetDsTableIndexes(ByVal table As String) As DataSet
#End Region

#Region "DB Object Utilities"

        ''' <summary>
        ''' The paging overload takes page size and page number as Integer; the shorter overloads
        ''' drop those, then the mapping name, then the query text.
        ''' </summary>
        Function FillDataSet(ByVal ds As DataSet, ByVal strQuery As String, ByVal TableMappingName As String, ByVal pagesize As Integer, ByVal page As Integer) As Boolean

        Function FillDataSet(ByVal ds As DataSet, ByVal strQuery As String, ByVal TableMappingName As String) As Boolean

        Function FillDataSet(ByVal ds As DataSet, ByVal strQuery As String) As Boolean

        Function FillDataSet(ByVal ds As DataSet) As Boolean


        Function FillDataTable(ByVal ds As DataTable, ByVal strQuery As String, ByVal TableMappingName As String) As Boolean

        Function FillDataTable(ByVal ds As DataTable, ByVal strQuery As String) As Boolean

        Function FillDataTable(ByVal ds As DataTable) As Boolean

#End Region

#Region "Stored Procedures"

        ''' <summary>
        ''' These overloads match the text-query ones but take a stored procedure name and an
        ''' AdoNetBaseParamCollection of parameters.
        ''' </summary>
        Function Query(ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection, ByVal qtype As QueryType, ByVal cmdBehavior As CommandBehavior) As Boolean

        Function Query(ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection, ByVal qtype As QueryType) As Boolean

        Function Query(ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection) As Boolean

        Function QueryCmdScalar(ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection) As Boolean

#End Region

#Region "Stored Procedures Utilities"

        Function FillDataSet(ByVal ds As DataSet, ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection, ByVal TableMappingName As String, ByVal pagesize As Integer, ByVal page As Integer) As Boolean

        Function FillDataSet(ByVal ds As DataSet, ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection, ByVal TableMappingName As String) As Boolean

        Function FillDataSet(ByVal ds As DataSet, ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection) As Boolean


        Function FillDataTable(ByVal dt As DataTable, ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection, ByVal TableMappingName As String) As Boolean

        Function FillDataTable(ByVal dt As DataTable, ByVal storedProcedureName As String, ByVal paramsCollection As AdoNetBaseParamCollection) As Boolean

#End Region
    End Interface

    ''' <summary>
    ''' Values are fixed at 0 to 3, so any stored or passed integer keeps its meaning only while
    ''' this numbering stays the same.
    ''' </summary>
    Public Enum NullBehaviour
        ConvertNullToDBNull = 0
        NoConversion = 1
        ConvertNullToEmptyString = 2
        ConvertEmptyStringToDBNull = 3
    End Enum


End Namespace
