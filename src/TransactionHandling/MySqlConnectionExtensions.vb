Imports System.Runtime.CompilerServices
Imports System.Transactions

Namespace TransactionHandling

Friend Module MySqlConnectionExtensions

    ''' <summary>
    ''' Hands the transaction on to the connection's own EnlistTransaction; Nothing is no transaction.
    ''' </summary>
    <Extension()>
    Friend Sub ZhRQO2llvT(ByVal connection As MySql.Data.MySqlClient.MySqlConnection, ByVal transaction As Transaction)
        connection.EnlistTransaction(transaction)
    End Sub

End Module

End Namespace
