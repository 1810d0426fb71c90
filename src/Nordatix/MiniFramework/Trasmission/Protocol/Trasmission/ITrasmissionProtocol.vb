' Declares a byte-oriented message channel whose timeouts, framing bytes, checksum positions,
' outgoing message and received buffers are all read-write properties, together with methods to
' open, close, send and handle a response.
Namespace Nordatix.MiniFramework.Trasmission.Protocol.Trasmission
    Public Interface ITrasmissionProtocol

        Property TimeOutConnection As Integer
        Property TimeOutRx As Integer
        Property TimeOutTx As Integer
        Property STx As Byte
        Property ETx As Byte
        ''' <summary>
        ''' Receive markers are byte arrays, unlike the single-byte transmit markers, so they can
        ''' span several bytes.
        ''' </summary>
        Property SRx As Byte()
        Property ERx As Byte()
        Property Message_tx_length As Integer
        Property Message_rx_length As Integer
        Property ProtocolloMessage As String
        Property ProtocolloErrorCode As String
        Property Message As Byte()
        Property Response As Byte()
        Property Result As Boolean
        Property NoResponseAfterMessage As Boolean
        Property Debug As Boolean
        Property CRCByteIndex As Integer
        Property CRCNumByte As Integer
        Property CRCByteStartIndex As Integer
        Property CRCByteLength As Integer
        Property CRCEseguiCheck As Boolean
        Property EseguiCheckERx As Boolean
        Property ReceivedBytesBuffer As Byte()
        Property ReceivedResponses As List(Of Byte())
        Property ReceivedPayload As List(Of Byte())
        Property CloseConnectionAfterSend As Boolean
        ''' <summary>
        ''' Read-only, so each implementation reports its own transport kind.
        ''' </summary>
        ReadOnly Property TrasmissionTypeInfo As TrasmissionType

        ''' <summary>
        ''' Open, Close and Send each report their outcome as a Boolean.
        ''' </summary>
        Function Open() As Boolean
        Function Close() As Boolean
        Function Send() As Boolean
        Function GetResponse(response As Byte()) As ControlFlowInfo

    End Interface
End Namespace
