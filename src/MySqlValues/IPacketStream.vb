Namespace MySqlValues

    ''' <summary>
    ''' The packet that a value is read from and written to.
    ''' </summary>
    Friend Interface IPacketStream
        ''' <summary>Writes the bytes as they are.</summary>
        Sub ow38pDqLy(ByVal bytes As Byte())
        ''' <summary>Writes a string: its length, then its bytes.</summary>
        Sub kuP5vEBQZ(ByVal value As String)
        ''' <summary>Reads a field's length; -1 for a NULL field.</summary>
        Function aoxM0XpuU() As Long
        ''' <summary>Reads one byte.</summary>
        Function OphOibSRi() As Integer
        ''' <summary>Skips a number of bytes.</summary>
        Sub okiwpoSfb(ByVal count As Integer)
    End Interface

End Namespace
