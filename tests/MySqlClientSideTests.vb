Imports System.ComponentModel
Imports System.IO
Imports System.Transactions
Imports MySql.Data.MySqlClient
Imports MySqlDesign
Imports MySqlValues
Imports TransactionHandling

Public Class MySqlClientSideTests

    <Fact>
    Public Sub UInt64ValueWritesReadsAndSkipsBitValues()
        Dim buffer As New MemoryStream()
        Dim packet As New PacketStream(buffer)
        Dim value As New UInt64Value(False)
        ' With binary True, the value is written as 8 bytes in BitConverter order. With False, it
        ' is written as text preceded by its length: 3, then "258".
        value.WriteValue(packet, True, 258UL, 8)
        value.WriteValue(packet, False, 258UL, 0)
        Assert.Equal(BitConverter.GetBytes(258UL).Concat({3, AscW("2"c), AscW("5"c), AscW("8"c)}), buffer.ToArray())

        ' 252 3 0 is a two-byte length of 3 followed by three 9s, and 251 is the protocol's NULL
        ' length. The assertions read them in that order, with SkipValue consuming the 252 field.
        Dim fields As Byte() = {1, 2, 2, 1, 3, 252, 3, 0, 9, 9, 9, 251, 7, 5}
        packet = New PacketStream(New MemoryStream(fields))
        Assert.Equal(258UL, value.ReadValue(packet, 2, False).Value)
        Dim read As IMySqlValue = value.ReadValue(packet, -1, False)
        Assert.Equal(259UL, read.Value)
        value.SkipValue(packet)
        Assert.Equal(-1L, packet.ReadFieldLength())
        Assert.Equal(7, packet.ReadByte())
        ' With the null flag set, the result is null whatever the length. The next read, without
        ' the flag, consumes the 5.
        Assert.True(value.ReadValue(packet, 0, True).IsNull)
        Assert.False(value.ReadValue(packet, 1, False).IsNull)
    End Sub

    <Fact>
    Public Sub ConnectionProtocolDescriptorStoresOnlyAnotherProtocol()
        Dim builder As New MySqlConnectionStringBuilder()
        Dim descriptor As New ConnectionProtocolDescriptor("ConnectionProtocol", New Attribute() {})
        ' The default protocol is not serialized. After NamedPipe (value 2) is set, it is;
        ' ResetValue brings back value 1.
        Assert.False(descriptor.ShouldSerializeValue(builder))
        descriptor.SetValue(builder, [Enum].Parse(descriptor.PropertyType, "NamedPipe"))
        Assert.Equal(2, CInt(descriptor.GetValue(builder)))
        Assert.True(descriptor.ShouldSerializeValue(builder))
        descriptor.ResetValue(builder)
        Assert.Equal(1, CInt(descriptor.GetValue(builder)))
    End Sub

    ''' <summary>
    ''' The handler enlists the connection in the ambient transaction, so the INSERT belongs to the
    ''' scope. Leaving Using without Complete rolls it back, and the count is read after the scope
    ''' ends.
    ''' </summary>
    Private Shared Function CountAfterScope(ByVal connection As MySqlConnection, ByVal complete As Boolean) As Object
        Using scope As New TransactionScope()
            Transaction.Current.EnlistPromotableSinglePhase(New PromotableTransactionHandler(connection, Transaction.Current))
            Call New MySqlCommand("INSERT INTO scoped VALUES (1)", connection).ExecuteNonQuery()
            If complete Then scope.Complete()
        End Using
        Return New MySqlCommand("SELECT COUNT(*) FROM scoped", connection).ExecuteScalar()
    End Function

    <Fact>
    Public Sub PromotableTransactionHandlerCommitsAndRollsBackWithTheScope()
        Using connection As New MySqlConnection(ConnectionString)
            connection.Open()
            ' The table is recreated empty with a transactional engine so the rollback can undo
            ' the insert. The two calls must run in this order: rollback gives 0, then commit
            ' gives 1.
            Call New MySqlCommand("CREATE OR REPLACE TABLE scoped (id INT) ENGINE=InnoDB", connection).ExecuteNonQuery()
            Assert.Equal(0L, CountAfterScope(connection, False))
            Assert.Equal(1L, CountAfterScope(connection, True))
            ' This throws if the scopes left the connection unable to start a transaction of its
            ' own.
            connection.BeginTransaction().Rollback()
        End Using
    End Sub

End Class
