Namespace MySqlValues

    ''' <summary>
    ''' A value of one MySQL type, read from and written to a packet.
    ''' </summary>
    Friend Interface IMySqlValue
        ReadOnly Property IsNull() As Boolean
        ReadOnly Property MySqlDbType() As MySql.Data.MySqlClient.MySqlDbType
        ReadOnly Property DbType() As System.Data.DbType
        ReadOnly Property Value() As Object
        ReadOnly Property SystemType() As System.Type
        ReadOnly Property MySqlTypeName() As String
        Sub WriteValue(ByVal packet As IPacketStream, ByVal binary As Boolean, ByVal val As Object, ByVal length As Integer)
        Function ReadValue(ByVal packet As IPacketStream, ByVal length As Long, ByVal nullVal As Boolean) As IMySqlValue
        Sub SkipValue(ByVal packet As IPacketStream)
    End Interface

End Namespace
