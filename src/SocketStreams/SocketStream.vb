' Wraps a Socket as a non-seekable Stream so that stream-based code can read and write over it.
' Read and Write pass straight through to Socket.Receive and Socket.Send, so the socket must
' already be connected before they are used. Poll makes that connection with a timeout: it
' switches the socket to non-blocking, calls the native connect with the endpoint's serialized
' address, then waits on Socket.Select. Blocking mode is restored only when the connect completes.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Namespace SocketStreams
    Friend NotInheritable Class SocketStream
        Inherits Stream

        Public Sub New(ByVal addressFamily As AddressFamily, ByVal socketType As SocketType, ByVal protocol As ProtocolType)
            _socket = New Socket(addressFamily, socketType, protocol)
        End Sub

        Private _socket As Socket
        Public Function GetSocket() As Socket
            Return Me._socket
        End Function

        Public Overrides ReadOnly Property CanRead() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Length and Position always report 0 instead of throwing, so callers cannot use them to
        ''' track progress.
        ''' </summary>
        Public Overrides ReadOnly Property Length() As Long
            Get
                Return 0
            End Get
        End Property

        Public Overrides Property Position() As Long
            Get
                Return 0
            End Get
            Set(ByVal Value As Long)
                ' The setter throws NotSupportedException, consistent with CanSeek returning
                ' False.
                Throw New NotSupportedException(StringDecoder.cr("UwBvAGMAawBlAHQAUwB0AHIAZQBhAG0AIABkAG8AZQBzACAAbgBvAHQAIABzAHUAcABwAG8AcgB0ACAAcwBlAGUAawA="))
            End Set
        End Property

        ''' <summary>
        ''' Empty because this class keeps no write buffer: Write hands bytes directly to the
        ''' socket.
        ''' </summary>
        Public Overrides Sub Flush()
        End Sub

        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            ' Returns how many bytes Receive actually delivered, which can be fewer than count.
            Return Me._socket.Receive(buffer, offset, count, SocketFlags.None)
        End Function

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException(StringDecoder.cr("UwBvAGMAawBlAHQAUwB0AHIAZQBhAG0AIABkAG8AZQBzACAAbgBvAHQAIABzAHUAcABwAG8AcgB0ACAAcwBlAGUAawA="))
        End Function

        ''' <summary>
        ''' Setting a length is silently ignored rather than rejected.
        ''' </summary>
        Public Overrides Sub SetLength(ByVal value As Long)
        End Sub

        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            Me._socket.Send(buffer, offset, count, SocketFlags.None)
        End Sub

        'Return true if Connected
        Public Function Poll(ByVal host As EndPoint, ByVal connectTimeout As Integer) As Boolean

            ' Request to connect with specified timeout. 
            Me._socket.Blocking = False
            ' The native connect takes a raw address buffer and length, so the SocketAddress bytes
            ' are copied into an array.
            Dim sockaddr As SocketAddress = host.Serialize()

            Dim addressBytes(sockaddr.Size - 1) As Byte
            For i As Integer = 0 To sockaddr.Size - 1
                addressBytes(i) = sockaddr.Item(i)
            Next

            NativeSockets.connect(Me._socket.Handle, addressBytes, sockaddr.Size)
            ' The error is read immediately after connect, before any other socket call can
            ' replace it.
            Dim lastError As Integer = NativeSockets.WSAGetLastError()

            ' WouldBlock: on a non-blocking socket the connect is still in progress,
            ' so wait for it here.
            If lastError = SocketError.WouldBlock Then
                'Use the select statement to determine if the 
                'socket state changed and up to the Timeout value.  
                'The Socket.Select takes time in microseconds.
                Dim write As New ArrayList
                write.Add(Me._socket)

                Dim err As New ArrayList
                err.Add(Me._socket)

                ' connectTimeout is in seconds and is converted to microseconds, so 5 becomes
                ' 5,000,000. Values above 2147 exceed the Integer range.
                Socket.Select(Nothing, write, err, connectTimeout * 1000 * 1000)

                ' Select removes sockets that are not ready. An empty write list therefore means
                ' the connect did not finish in time, and the socket stays non-blocking.
                If write.Count = 0 Then
                    Return False
                End If

                Me._socket.Blocking = True
                Return True
            End If

            ' Error occured while connecting. 
            If lastError = SocketError.AddressFamilyNotSupported Then
                ' Only this code returns False. Any other value of lastError is raised as a
                ' SocketException.
                Return False
            End If
            Throw New SocketException(lastError)
        End Function
    End Class

End Namespace
