' Fulfils the IDataBase two-argument GetInsertForSave by forwarding to a three-argument overload,
' with the third argument fixed to True.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Namespace Nordatix.MiniFramework.Data
	Partial Public Class MySql_db_class
        Implements IDataBase

        ''' <summary>
        ''' Stops the JIT from inlining this method, so it keeps its own stack frame.
        ''' </summary>
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Public Function GetInsertForSave(ByVal TableName As String, ByVal objdb As Object) As String Implements IDataBase.GetInsertForSave

            ' Callers through IDataBase cannot choose the third argument here; it is always True.
            Return GetInsertForSave(TableName, objdb, True)

        End Function

    End Class
End Namespace
