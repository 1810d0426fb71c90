' Lets a MySqlConnection take part in a System.Transactions transaction through promotable
' single-phase enlistment. Initialize opens a local MySqlTransaction on the connection, and it
' must run before Rollback or SinglePhaseCommit. Each of those uses that transaction, finishes it,
' reports the outcome to the enlistment, then clears the connection's enlistment by passing
' Nothing. Promote throws NotSupportedException, so any attempt to escalate the transaction to a
' distributed one fails.
Imports System.Transactions

Namespace TransactionHandling

Friend NotInheritable Class PromotableTransactionHandler
Implements IPromotableSinglePhaseNotification, ITransactionPromoter

    Private connection As MySql.Data.MySqlClient.MySqlConnection

    Private baseTransaction As Transaction

    Private simpleTransaction As MySql.Data.MySqlClient.MySqlTransaction

    Public Sub New(ByVal connection As MySql.Data.MySqlClient.MySqlConnection, ByVal baseTransaction As Transaction)
        Me.connection = connection
        Me.baseTransaction = baseTransaction
    End Sub

    Public Function GetTransaction() As Transaction
        Return baseTransaction
    End Function

    Private Sub Initialize() Implements IPromotableSinglePhaseNotification.Initialize
        simpleTransaction = connection.BeginTransaction()
    End Sub

    Private Sub Rollback(ByVal singlePhaseEnlistment As SinglePhaseEnlistment) Implements IPromotableSinglePhaseNotification.Rollback
        simpleTransaction.Rollback()
        singlePhaseEnlistment.Aborted()
        connection.EnlistTransaction(Nothing)
    End Sub

    Private Sub SinglePhaseCommit(ByVal singlePhaseEnlistment As SinglePhaseEnlistment) Implements IPromotableSinglePhaseNotification.SinglePhaseCommit
        simpleTransaction.Commit()
        singlePhaseEnlistment.Committed()
        connection.EnlistTransaction(Nothing)
    End Sub

    Private Function Promote() As Byte() Implements ITransactionPromoter.Promote
        Throw New NotSupportedException()
    End Function
End Class


End Namespace
