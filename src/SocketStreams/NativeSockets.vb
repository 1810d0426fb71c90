Namespace SocketStreams
    ''' <summary>
    ''' The two ws2_32.dll entry points that SocketStream.Poll calls.
    ''' </summary>
    Friend NotInheritable Class NativeSockets

        Private Sub New()
        End Sub

        Friend Declare Function connect Lib "ws2_32.dll" (ByVal socketHandle As IntPtr, ByVal socketAddress As Byte(), ByVal socketAddressSize As Integer) As Integer

        Friend Declare Function WSAGetLastError Lib "ws2_32.dll" () As Integer

    End Class
End Namespace
