Imports System.Net
Imports System.Net.Sockets
Imports App.Timing
Imports SocketStreams

Public Class NativeStandInTests

    <Fact>
    Public Sub HighResTimerTimesASleep()
        Dim timer As New HighResTimer()
        timer.Start()
        Threading.Thread.Sleep(50)
        timer.Stop()
        ' Only a lower bound is checked, because Sleep can overrun.
        Assert.InRange(timer.GetElapsedSeconds(), 0.05, Double.MaxValue)
    End Sub

    <Fact>
    Public Sub SocketStreamConnectsAndCarriesBytesBothWays()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            Using stream As New SocketStream(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                ' The listener's backlog lets the connect finish before AcceptSocket runs.
                Assert.True(stream.Poll(listener.LocalEndpoint, 5))
                Using peer As Socket = listener.AcceptSocket()
                    stream.Write({1, 2, 3}, 0, 3)
                    Dim received(2) As Byte
                    Assert.Equal(3, peer.Receive(received))
                    Assert.Equal(New Byte() {1, 2, 3}, received)
                    peer.Send({9})
                    Dim back(0) As Byte
                    Assert.Equal(1, stream.Read(back, 0, 1))
                    Assert.Equal(9, back(0))
                End Using
            End Using
        Finally
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub SocketStreamRefusesAnotherFamilyAndSeeking()
        Using stream As New SocketStream(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            ' An IPv6 endpoint on an IPv4 stream gives False rather than an exception.
            Assert.False(stream.Poll(New IPEndPoint(IPAddress.IPv6Loopback, 9), 1))
            ' Seek and setting Position both throw NotSupportedException.
            Assert.Throws(Of NotSupportedException)(Function() stream.Seek(0, IO.SeekOrigin.Begin))
            Assert.Throws(Of NotSupportedException)(Sub() stream.Position = 1)
        End Using
    End Sub

End Class
