' Holds one unsigned 64-bit column value and converts it to and from the packet stream for
' IMySqlValue. ReadValue fills an 8-byte scratch buffer from the packet and turns it into the
' number. WriteValue sends either raw bytes or decimal text, and SkipValue steps over a field
' without decoding it. The null flag and value are fields that ReadValue updates in place. The
' shared SetDSInfo appends one row describing this type to a schema table the caller supplies.
Namespace MySqlValues

    Friend Structure UInt64Value
        Implements IMySqlValue

        ''' <summary>
        ''' The buffer is created here, but a structure made with its default constructor leaves it
        ''' Nothing, which ReadValue checks for.
        ''' </summary>
        Public Sub New(ByVal isnull As Boolean)
            mValue = 0UL
            nullFlag = isnull
            readBuffer = New Byte(7) {}
        End Sub

        Private mValue As ULong
        Private nullFlag As Boolean
        Private readBuffer() As Byte


        Public ReadOnly Property IsNull() As Boolean Implements IMySqlValue.IsNull
            Get
                Return nullFlag
            End Get
        End Property

        Private ReadOnly Property MySqlDbType() As MySql.Data.MySqlClient.MySqlDbType Implements IMySqlValue.MySqlDbType
            Get
                Return MySql.Data.MySqlClient.MySqlDbType.Bit
            End Get
        End Property


        Private ReadOnly Property DbType() As System.Data.DbType Implements IMySqlValue.DbType
            Get
                Return System.Data.DbType.UInt64
            End Get
        End Property


        Private ReadOnly Property Value() As Object Implements IMySqlValue.Value
            Get
                Return mValue
            End Get
        End Property


        Private ReadOnly Property SystemType() As System.Type Implements IMySqlValue.SystemType
            Get
                Return GetType(ULong)
            End Get
        End Property

        Private ReadOnly Property MySqlTypeName() As String Implements IMySqlValue.MySqlTypeName
            Get
                Return StringDecoder.cr("QgBJAFQA")
            End Get
        End Property

        ''' <summary>
        ''' In binary mode the 8 bytes come from BitConverter in the platform's byte order;
        ''' otherwise the number goes out as decimal text, so 300 becomes the string 300.
        ''' </summary>
        Public Sub WriteValue(ByVal packet As IPacketStream, ByVal binary As Boolean, ByVal val As Object, ByVal length As Integer) Implements IMySqlValue.WriteValue
            Dim v As ULong = Convert.ToUInt64(val)

            If binary Then
                packet.WriteBytes(BitConverter.GetBytes(v))
            Else
                packet.WriteLengthCodedString(v.ToString())
            End If
        End Sub

        ''' <summary>
        ''' The result is a boxed copy of this structure as it stands after the read, so callers
        ''' should keep the returned value.
        ''' </summary>
        Public Function ReadValue(ByVal packet As IPacketStream, ByVal length As Long, ByVal nullVal As Boolean) As IMySqlValue Implements IMySqlValue.ReadValue
            Dim i As Long

            If nullVal Then
                nullFlag = True
                Return Me
            End If

            If readBuffer Is Nothing Then
                readBuffer = New Byte(7) {}
            End If

            ' A length of -1 means the caller did not know it, so the field's length is read from
            ' the packet first.
            If length = -1 Then
                length = packet.ReadFieldLength()
            End If

            ' Clearing matters when fewer than 8 bytes are read, so high bytes left from an
            ' earlier read do not leak into the result.
            Array.Clear(readBuffer, 0, readBuffer.Length)
            ' Bytes arrive most significant first and are stored from the end backwards; with
            ' length 2 and bytes 01 02, readBuffer(1)=1 and readBuffer(0)=2, giving 258 on a
            ' little-endian platform.
            For i = length - 1 To 0 Step -1
                readBuffer(i) = CByte(packet.ReadByte())
            Next

            mValue = BitConverter.ToUInt64(readBuffer, 0)
            nullFlag = False
            Return Me
        End Function


        Public Sub SkipValue(ByVal packet As IPacketStream) Implements IMySqlValue.SkipValue
            ' Reads the field's length prefix and skips exactly that many bytes, leaving the
            ' stream at the start of the next field.
            Dim len As Long = packet.ReadFieldLength()
            packet.Skip(CInt(len))
        End Sub

        ''' <summary>
        ''' The table must already have every column named below, since indexing a DataRow by an
        ''' unknown column name throws; the row joins the table only when it is added at the end.
        ''' </summary>
        Public Shared Sub SetDSInfo(ByVal dsTable As DataTable)
            Dim row As DataRow = dsTable.NewRow()

            row(StringDecoder.cr("VAB5AHAAZQBOAGEAbQBlAA==")) = StringDecoder.cr("QgBJAFQA")
            row(StringDecoder.cr("UAByAG8AdgBpAGQAZQByAEQAYgBUAHkAcABlAA==")) = MySql.Data.MySqlClient.MySqlDbType.Bit
            row("ColumnSize") = 64
            row(StringDecoder.cr("QwByAGUAYQB0AGUARgBvAHIAbQBhAHQA")) = StringDecoder.cr("QgBJAFQA")
            row(StringDecoder.cr("QwByAGUAYQB0AGUAUABhAHIAYQBtAGUAdABlAHIAcwA=")) = Nothing
            row("DataType") = GetType(ULong).ToString()
            row(StringDecoder.cr("SQBzAEEAdQB0AG8AaQBuAGMAcgBlAG0AZQBuAHQAYQBiAGwAZQA=")) = False
            row(StringDecoder.cr("SQBzAEIAZQBzAHQATQBhAHQAYwBoAA==")) = True
            row(StringDecoder.cr("SQBzAEMAYQBzAGUAUwBlAG4AcwBpAHQAaQB2AGUA")) = False
            row(StringDecoder.cr("SQBzAEYAaQB4AGUAZABMAGUAbgBnAHQAaAA=")) = False
            row(StringDecoder.cr("SQBzAEYAaQB4AGUAZABQAHIAZQBjAGkAcwBpAG8AbgBTAGMAYQBsAGUA")) = True
            row("IsLong") = False
            row("IsNullable") = True
            row(StringDecoder.cr("SQBzAFMAZQBhAHIAYwBoAGEAYgBsAGUA")) = True
            row(StringDecoder.cr("SQBzAFMAZQBhAHIAYwBoAGEAYgBsAGUAVwBpAHQAaABMAGkAawBlAA==")) = False
            row(StringDecoder.cr("")) = False
            row(StringDecoder.cr("")) = 0
            row(StringDecoder.cr("TQBpAG4AaQBtAHUAbQBTAGMAYQBsAGUA")) = 0
            row(StringDecoder.cr("SQBzAEMAbwBuAGMAdQByAHIAZQBuAGMAeQBUAHkAcABlAA==")) = DBNull.Value
            row(StringDecoder.cr("SQBzAEwAaQB0AGUAcgBhAGwAcwBTAHUAcABwAG8AcgB0AGUAZAA=")) = False
            row(StringDecoder.cr("TABpAHQAZQByAGEAbABQAHIAZQBmAGkAeAA=")) = Nothing
            row(StringDecoder.cr("TABpAHQAZQByAGEAbABTAHUAZgBmAGkAeAA=")) = Nothing
            row(StringDecoder.cr("TgBhAHQAaQB2AGUARABhAHQAYQBUAHkAcABlAA==")) = Nothing

            dsTable.Rows.Add(row)
        End Sub
    End Structure
End Namespace
