Imports App.Tracing

Namespace Nordatix.MiniFramework.Trasmission.Protocol.Trasmission

''' <summary>
''' The protocol that both links share: a message framed by STx and ETx, and a response that
''' starts with SRx and ends with ERx or at Message_rx_length bytes. This plain class has no link:
''' Open and Send fail and say why; SerialPortClass and SocketTCP_IPClass give it one.
''' The checksum is the sum of the CRCByteLength bytes from CRCByteStartIndex, kept to its
''' CRCNumByte low bytes and written most significant byte first.
''' </summary>
Public Class TrasmissionProtocol
    Implements ITrasmissionProtocol

    ''' <summary>
    ''' TrasmissionTypeInfo returns this value; nothing in this class assigns it, so it keeps its
    ''' default unless something outside this class sets it.
    ''' </summary>
    Protected LinkType As TrasmissionType

    Public Property TimeOutConnection As Integer Implements ITrasmissionProtocol.TimeOutConnection
    Public Property TimeOutRx As Integer Implements ITrasmissionProtocol.TimeOutRx
    Public Property TimeOutTx As Integer Implements ITrasmissionProtocol.TimeOutTx
    Public Property STx As Byte Implements ITrasmissionProtocol.STx
    Public Property ETx As Byte Implements ITrasmissionProtocol.ETx
    Public Property SRx As Byte() Implements ITrasmissionProtocol.SRx
    Public Property ERx As Byte() Implements ITrasmissionProtocol.ERx
    Public Property Message_tx_length As Integer Implements ITrasmissionProtocol.Message_tx_length
    Public Property Message_rx_length As Integer Implements ITrasmissionProtocol.Message_rx_length
    Public Property ProtocolloMessage As String Implements ITrasmissionProtocol.ProtocolloMessage
    Public Property ProtocolloErrorCode As String Implements ITrasmissionProtocol.ProtocolloErrorCode
    Public Property Message As Byte() Implements ITrasmissionProtocol.Message
    Public Property Response As Byte() Implements ITrasmissionProtocol.Response
    Public Property Result As Boolean Implements ITrasmissionProtocol.Result
    Public Property NoResponseAfterMessage As Boolean Implements ITrasmissionProtocol.NoResponseAfterMessage
    Public Property Debug As Boolean Implements ITrasmissionProtocol.Debug
    Public Property CRCByteIndex As Integer Implements ITrasmissionProtocol.CRCByteIndex
    Public Property CRCNumByte As Integer Implements ITrasmissionProtocol.CRCNumByte
    Public Property CRCByteStartIndex As Integer Implements ITrasmissionProtocol.CRCByteStartIndex
    Public Property CRCByteLength As Integer Implements ITrasmissionProtocol.CRCByteLength
    Public Property CRCEseguiCheck As Boolean Implements ITrasmissionProtocol.CRCEseguiCheck
    Public Property EseguiCheckERx As Boolean Implements ITrasmissionProtocol.EseguiCheckERx
    ''' <summary>
    ''' Holds received bytes that are not yet part of a complete response, across GetResponse calls.
    ''' It starts empty rather than Nothing so that GetResponse can build a list from it even before
    ''' any Send. Send empties it at its start.
    ''' </summary>
    Public Property ReceivedBytesBuffer As Byte() = New Byte() {} Implements ITrasmissionProtocol.ReceivedBytesBuffer
    ''' <summary>
    ''' Each response that completes and passes the checksum is added here, and its payload is added
    ''' to ReceivedPayload at the same time, so the two lists stay index-aligned. Send replaces both
    ''' with new lists, so they cover a single Send.
    ''' </summary>
    Public Property ReceivedResponses As New List(Of Byte()) Implements ITrasmissionProtocol.ReceivedResponses
    Public Property ReceivedPayload As New List(Of Byte()) Implements ITrasmissionProtocol.ReceivedPayload
    Public Property CloseConnectionAfterSend As Boolean Implements ITrasmissionProtocol.CloseConnectionAfterSend

    Public ReadOnly Property TrasmissionTypeInfo As TrasmissionType Implements ITrasmissionProtocol.TrasmissionTypeInfo
        Get
            Return LinkType
        End Get
    End Property

#Region "Link"

    ''' <summary>
    ''' The base class has no link, so Open records NOLINK and returns False. The TCP and RS232
    ''' objects built by the factory open a real link.
    ''' </summary>
    Public Overridable Function Open() As Boolean Implements ITrasmissionProtocol.Open
        Return Fail("No link for this transmission type", "NOLINK")
    End Function

    Public Overridable Function Close() As Boolean Implements ITrasmissionProtocol.Close
        Return Fail("No link for this transmission type", "NOLINK")
    End Function

    ''' <summary>
    ''' Because this returns False in the base class, Send stops with NOTOPEN before it builds or
    ''' writes a frame.
    ''' </summary>
    Protected Overridable Function IsOpen() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Send calls this once per Send with the whole frame, STx included. The base class discards
    ''' the bytes.
    ''' </summary>
    Protected Overridable Sub WriteLink(ByVal bytes As Byte())
    End Sub

    ''' <summary>Reads what arrives within timeout milliseconds into buffer; 0 when nothing did.</summary>
    Protected Overridable Function ReadLink(ByVal buffer As Byte(), ByVal timeout As Integer) As Integer
        ' Send copies the first count bytes of its 1024-byte buffer, so an override must never
        ' return more than buffer.Length.
        Return 0
    End Function

    ''' <summary>
    ''' Returns False so that callers can write Return Fail(...). The code is a short tag: NOLINK,
    ''' NOTOPEN, TIMEOUT, CRC, or the type name of a caught exception.
    ''' </summary>
    Protected Function Fail(ByVal why As String, ByVal code As String) As Boolean
        Result = False
        ProtocolloMessage = why
        ProtocolloErrorCode = code
        Return False
    End Function

#End Region

#Region "Protocol"

    Public Function Send() As Boolean Implements ITrasmissionProtocol.Send
        ' Clears what the previous Send left. Callers still holding the old lists keep their old
        ' contents, because the lists are replaced rather than cleared.
        Result = False
        Response = Nothing
        ReceivedBytesBuffer = New Byte() {}
        ReceivedResponses = New List(Of Byte())
        ReceivedPayload = New List(Of Byte())
        If Not IsOpen() Then
            Return Fail("The link is not open", "NOTOPEN")
        End If

        Try
            ' The frame is STx, then Message, then ETx; a Nothing Message gives a two-byte frame.
            ' For example, STx 2, Message 48 49 91 and ETx 3 give the 5 bytes 02 48 49 91 03.
            Dim frame As New List(Of Byte)
            frame.Add(STx)
            If Message IsNot Nothing Then frame.AddRange(Message)
            frame.Add(ETx)
            If Debug Then TraceLog.TraceLine("TX " & BitConverter.ToString(frame.ToArray()))
            WriteLink(frame.ToArray())

            ' The Finally block still runs on this early return, so CloseConnectionAfterSend also
            ' applies to sends that expect no answer.
            If NoResponseAfterMessage Then
                Result = True
                ProtocolloMessage = "Sent"
                ProtocolloErrorCode = ""
                Return True
            End If

            Dim flow As ControlFlowInfo = ControlFlowInfo.ContinueReading
            Dim buffer(1023) As Byte
            Dim deadline As Long = Environment.TickCount + CLng(TimeOutRx)
            ' A read that returns 0 just goes round again. The loop ends when GetResponse returns
            ' anything other than ContinueReading, or when the deadline passes.
            While flow = ControlFlowInfo.ContinueReading AndAlso deadline > Environment.TickCount
                ' Each read is given only the time that is left. For example, with TimeOutRx 2000
                ' and 300 ms already used, the read gets 1700.
                Dim count As Integer = ReadLink(buffer, CInt(deadline - Environment.TickCount))
                If count > 0 Then
                    ' Only the count bytes that just arrived are passed on, so stale bytes from an
                    ' earlier, longer read in the shared buffer never reach GetResponse.
                    Dim chunk(count - 1) As Byte
                    Array.Copy(buffer, chunk, count)
                    If Debug Then TraceLog.TraceLine("RX " & BitConverter.ToString(chunk))
                    flow = GetResponse(chunk)
                End If
            End While

            ' The bytes of an incomplete response stay in ReceivedBytesBuffer after the timeout,
            ' until the next Send clears them.
            If flow = ControlFlowInfo.ContinueReading Then
                Return Fail("No response within TimeOutRx", "TIMEOUT")
            End If
            ' ResponseError gives False here without calling Fail again, so the CRC code that
            ' GetResponse set is kept.
            Result = (flow = ControlFlowInfo.ResponseComplete)
            Return Result
        Catch ex As Exception
            Return Fail(ex.Message, ex.GetType().Name)
        Finally
            ' This only runs once the link was found open, because the NOTOPEN return comes before
            ' Try.
            If CloseConnectionAfterSend Then Close()
        End Try
    End Function

    ''' <summary>
    ''' Adds the bytes to ReceivedBytesBuffer and tells whether a whole response is there; the
    ''' bytes up to its end then leave the buffer.
    ''' </summary>
    Public Function GetResponse(ByVal response As Byte()) As ControlFlowInfo Implements ITrasmissionProtocol.GetResponse
        Dim received As New List(Of Byte)(ReceivedBytesBuffer)
        received.AddRange(response)
        ReceivedBytesBuffer = received.ToArray()

        ' A Nothing SRx becomes an empty marker, which IndexOfBytes matches at index 0, so the
        ' response then starts at the first buffered byte.
        Dim startMarker As Byte() = If(SRx, New Byte() {})
        ' When EseguiCheckERx is off, no end marker is used at all: the response is cut at
        ' Message_rx_length, and the payload drops only the start marker.
        Dim endMarker As Byte() = If(EseguiCheckERx, If(ERx, New Byte() {}), New Byte() {})
        ' Bytes before the start marker are not removed here. They are dropped together with the
        ' response once it completes.
        Dim start As Integer = IndexOfBytes(ReceivedBytesBuffer, startMarker, 0)
        If start < 0 Then Return ControlFlowInfo.ContinueReading

        Dim length As Integer
        If EseguiCheckERx Then
            ' The search for the end marker begins after the start marker, so one byte cannot
            ' count as both. For example, with SRx {2} and ERx {3}, the buffer 02 48 49 91 03
            ' gives start 0, finish 4 and length 4+1-0=5.
            Dim finish As Integer = IndexOfBytes(ReceivedBytesBuffer, endMarker, start + startMarker.Length)
            If finish < 0 Then Return ControlFlowInfo.ContinueReading
            length = finish + endMarker.Length - start
        ElseIf ReceivedBytesBuffer.Length - start >= Message_rx_length Then
            length = Message_rx_length
        Else
            Return ControlFlowInfo.ContinueReading
        End If

        Dim whole(length - 1) As Byte
        Array.Copy(ReceivedBytesBuffer, start, whole, 0, length)
        ' The payload is whole without its markers. Math.Max turns a length shorter than the
        ' markers into an empty array instead of a negative size.
        Dim payload(Math.Max(length - startMarker.Length - endMarker.Length, 0) - 1) As Byte
        Array.Copy(whole, startMarker.Length, payload, 0, payload.Length)
        ' Response is set before the checksum test, so after a CRC failure it still holds the
        ' rejected bytes.
        Me.Response = whole
        ' Everything up to the end of this response leaves the buffer, including any bytes before
        ' the start marker; whatever follows it waits for the next call.
        ReceivedBytesBuffer = received.GetRange(start + length, received.Count - start - length).ToArray()

        ' A response that fails the checksum has already been removed from the buffer, but it is
        ' not added to ReceivedResponses or ReceivedPayload.
        If CRCEseguiCheck AndAlso Not ChecksumMatches(whole) Then
            Fail("Checksum error", "CRC")
            Return ControlFlowInfo.ResponseError
        End If

        ReceivedResponses.Add(whole)
        ReceivedPayload.Add(payload)
        ProtocolloMessage = "Response received"
        ProtocolloErrorCode = ""
        Return ControlFlowInfo.ResponseComplete
    End Function

    Private Function ChecksumMatches(ByVal whole As Byte()) As Boolean
        ' Checksum positions that fall outside the response count as a mismatch rather than
        ' raising an index error.
        If CRCByteIndex + CRCNumByte > whole.Length OrElse CRCByteStartIndex + CRCByteLength > whole.Length Then
            Return False
        End If
        Dim sum As Long = 0
        For index As Integer = CRCByteStartIndex To CRCByteStartIndex + CRCByteLength - 1
            sum += whole(index)
        Next
        ' The comparison walks the checksum bytes from the last to the first, taking the low byte
        ' of the sum each time, so the first byte is the most significant and bits above
        ' CRCNumByte bytes are ignored. For example, in AA FF FF 01 FE the sum of bytes 1 and 2 is
        ' 1FE: byte 4 is FE, then after the shift byte 3 is 01.
        For index As Integer = CRCNumByte - 1 To 0 Step -1
            If whole(CRCByteIndex + index) <> (sum And &HFF) Then Return False
            sum >>= 8
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns the first match at or after start, or -1 when the marker is longer than the rest of
    ''' data. An empty marker matches at start.
    ''' </summary>
    Private Shared Function IndexOfBytes(ByVal data As Byte(), ByVal marker As Byte(), ByVal start As Integer) As Integer
        For index As Integer = start To data.Length - marker.Length
            Dim found As Boolean = True
            For offset As Integer = 0 To marker.Length - 1
                If data(index + offset) <> marker(offset) Then
                    found = False
                    Exit For
                End If
            Next
            If found Then Return index
        Next
        Return -1
    End Function

#End Region

End Class

End Namespace
