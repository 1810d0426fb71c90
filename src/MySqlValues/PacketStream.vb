Imports System.IO
Imports PacketKinds

Namespace MySqlValues

    ''' <summary>
    ''' A packet over a Stream. Lengths are length-coded integers: below 251 one byte; 251 marks
    ''' NULL; 252, 253 and 254 are followed by 2, 3 and 8 bytes, least significant first.
    ''' </summary>
    Friend Class PacketStream
        Implements IPacketStream

        ''' <summary>
        ''' Every read and write goes straight to this stream; the class neither buffers nor closes
        ''' it.
        ''' </summary>
        Private ReadOnly baseStream As Stream

        Public Sub New(ByVal stream As Stream)
            baseStream = stream
        End Sub

        Public Sub WriteBytes(ByVal bytes As Byte()) Implements IPacketStream.WriteBytes
            baseStream.Write(bytes, 0, bytes.Length)
        End Sub

        Public Sub WriteLengthCodedString(ByVal value As String) Implements IPacketStream.WriteLengthCodedString
            Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(value)
            ' The prefix counts UTF-8 bytes, not characters, so a 3-character string with one
            ' accented letter is sent with length 4.
            WriteLength(bytes.Length)
            WriteBytes(bytes)
        End Sub

        Private Sub WriteLength(ByVal length As Long)
            ' Example: 300 is not below Code251 but is below &H10000, so it goes out as the
            ' Code252 marker followed by the bytes 2C 01.
            If length < PacketKind.Code251 Then
                baseStream.WriteByte(CByte(length))
            ElseIf length < &H10000L Then
                WriteMarked(PacketKind.Code252, length, 2)
            ElseIf length < &H1000000L Then
                WriteMarked(PacketKind.Code253, length, 3)
            Else
                WriteMarked(PacketKind.Code254, length, 8)
            End If
        End Sub

        Private Sub WriteMarked(ByVal marker As PacketKind, ByVal length As Long, ByVal size As Integer)
            baseStream.WriteByte(marker)
            ' BitConverter yields all eight bytes in host order. Taking the first size of them
            ' gives the low-order bytes, least significant first, on a little-endian host.
            baseStream.Write(BitConverter.GetBytes(length), 0, size)
        End Sub

        Public Function ReadFieldLength() As Long Implements IPacketStream.ReadFieldLength
            Dim marker As Integer = ReadByte()
            Select Case marker
                Case PacketKind.Code251
                    ' -1 stands for NULL, and nothing more is read for this field.
                    Return -1
                Case PacketKind.Code252
                    Return ReadInteger(2)
                Case PacketKind.Code253
                    Return ReadInteger(3)
                Case PacketKind.Code254
                    Return ReadInteger(8)
                Case Else
                    Return marker
            End Select
        End Function

        Private Function ReadInteger(ByVal size As Integer) As Long
            Dim value As Long = 0
            For index As Integer = 0 To size - 1
                ' Bytes arrive least significant first, so 2C then 01 gives &H012C, which is 300.
                value = value Or (CLng(ReadByte()) << (8 * index))
            Next
            Return value
        End Function

        Public Function ReadByte() As Integer Implements IPacketStream.ReadByte
            Dim value As Integer = baseStream.ReadByte()
            ' Stream.ReadByte returns -1 at the end of the stream. Throwing here makes a truncated
            ' packet fail instead of being read as data.
            If value < 0 Then Throw New EndOfStreamException()
            Return value
        End Function

        Public Sub Skip(ByVal count As Integer) Implements IPacketStream.Skip
            ' Bytes are read and discarded one at a time, so skipping past the end throws
            ' EndOfStreamException after consuming whatever bytes remained.
            For index As Integer = 1 To count
                ReadByte()
            Next
        End Sub

    End Class

End Namespace
