Imports System.Net
Imports System.Net.Sockets

Namespace Nordatix.MiniFramework.Trasmission.Protocol.Trasmission

''' <summary>
''' The protocol over a TCP/IP link to IP and Port: the Socket handed in, or one made on Open.
''' TimeOutConnection starts at the read timeout.
''' </summary>
Public Class SocketTCP_IPClass
    Inherits TrasmissionProtocol

    Private ReadOnly remotePort As String
    Private ReadOnly remoteIP As IPAddress
    ''' <summary>
    ''' Nothing until Open creates it when no socket was handed in, and set back to Nothing by
    ''' Close.
    ''' </summary>
    Private link As Socket

    Public Sub New(ByVal Port As String, ByVal IP As IPAddress, ByVal ReadTimeOut As Integer, ByVal WriteTimeOut As Integer,
                   ByVal LowLevelTrasmissionObject As Socket)
        LinkType = TrasmissionType.TCP_IP
        TimeOutRx = ReadTimeOut
        TimeOutTx = WriteTimeOut
        TimeOutConnection = ReadTimeOut
        remotePort = Port
        remoteIP = IP
        link = LowLevelTrasmissionObject
    End Sub

    Public Overrides Function Open() As Boolean
        Try
            If link Is Nothing Then link = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            If Not link.Connected Then
                ' CInt(remotePort) throws for a non-numeric port, which the Catch turns into a
                ' failed Open; the wait is TimeOutConnection milliseconds.
                Dim attempt As IAsyncResult = link.BeginConnect(New IPEndPoint(remoteIP, CInt(remotePort)), Nothing, Nothing)
                If Not attempt.AsyncWaitHandle.WaitOne(TimeOutConnection) Then
                    ' On timeout the half-started socket is closed and dropped, so the next Open
                    ' starts from a new one.
                    Close()
                    Return Fail("Not connected within TimeOutConnection", "TIMEOUT")
                End If
                link.EndConnect(attempt)
            End If
            Result = True
            Return True
        Catch ex As Exception
            Close()
            Return Fail(ex.Message, ex.GetType().Name)
        End Try
    End Function

    Public Overrides Function Close() As Boolean
        If link IsNot Nothing Then link.Close()
        ' A handed-in socket is closed too, and later Opens create a fresh socket of their own.
        link = Nothing
        Return True
    End Function

    Protected Overrides Function IsOpen() As Boolean
        Return link IsNot Nothing AndAlso link.Connected
    End Function

    Protected Overrides Sub WriteLink(ByVal bytes As Byte())
        ' SendTimeout is set on every write so changes to TimeOutTx take effect.
        link.SendTimeout = TimeOutTx
        link.Send(bytes)
    End Sub

    Protected Overrides Function ReadLink(ByVal buffer As Byte(), ByVal timeout As Integer) As Integer
        ' Poll counts microseconds, so 500 ms becomes 500000; a negative timeout waits without
        ' limit. Poll also reports readable on a closed connection, where Receive returns 0 just
        ' like a timeout.
        If Not link.Poll(timeout * 1000, SelectMode.SelectRead) Then Return 0
        Return link.Receive(buffer)
    End Function

End Class

End Namespace
