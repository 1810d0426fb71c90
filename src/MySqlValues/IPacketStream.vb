Namespace MySqlValues

    ''' <summary>
    ''' The packet that a value is read from and written to.
    ''' </summary>
    Friend Interface IPacketStream
        ''' <summary>Writes the bytes as they are.</summary>
        Sub WriteBytes(ByVal bytes As Byte())
        ''' <summary>Writes a string: its length, then its bytes.</summary>
        Sub WriteLengthCodedString(ByVal value As String)
        ''' <summary>Reads a field's length; -1 for a NULL field.</summary>
        Function ReadFieldLength() As Long
        ''' <summary>Reads one byte.</summary>
        Function ReadByte() As Integer
        ''' <summary>Skips a number of bytes.</summary>
        Sub Skip(ByVal count As Integer)
    End Interface

End Namespace
