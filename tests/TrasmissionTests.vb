Imports System.IO.Ports
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Nordatix.MiniFramework.Trasmission.Protocol.Trasmission

Public Class TrasmissionTests
    Implements IClassFixture(Of EchoDevices)

    ''' <summary>
    ''' IClassFixture gives every test in this class the same EchoDevices, so the scripts start
    ''' once.
    ''' </summary>
    Private ReadOnly devices As EchoDevices

    Public Sub New(ByVal devices As EchoDevices)
        Me.devices = devices
    End Sub

    ''' <summary>STX "HI" checksum ETX, the checksum being the sum of "HI" in one byte.</summary>
    Private Shared Sub Frame(ByVal link As TrasmissionProtocol, ByVal checksum As Byte)
        link.STx = 2
        link.ETx = 3
        link.SRx = {2}
        link.ERx = {3}
        link.EseguiCheckERx = True
        link.Message = {AscW("H"c), AscW("I"c), checksum}
        link.CRCEseguiCheck = True
        link.CRCByteStartIndex = 1
        link.CRCByteLength = 2
        link.CRCByteIndex = 3
        link.CRCNumByte = 1
    End Sub

    Private Shared Sub AssertEchoed(ByVal link As TrasmissionProtocol)
        Frame(link, &H91)
        Assert.True(link.Open(), link.ProtocolloMessage)
        Assert.True(link.Send(), link.ProtocolloMessage)
        ' The device echoes the frame unchanged, so the response is the 5 frame bytes, and the
        ' payload drops STx and ETx.
        Assert.Equal(New Byte() {2, &H48, &H49, &H91, 3}, link.Response)
        Assert.Equal(New Byte() {&H48, &H49, &H91}, link.ReceivedPayload.Single())
        Assert.Single(link.ReceivedResponses)
    End Sub

    <Fact>
    Public Sub TalksToTheEchoDeviceOverTcp()
        Dim link As TrasmissionProtocol = TrasmissionFactory.GetTrasmissionObject(New TrasmissionInfo(devices.TcpPort.ToString(), IPAddress.Loopback, 2000, 2000))
        Assert.Equal(TrasmissionType.TCP_IP, link.TrasmissionTypeInfo)
        AssertEchoed(link)
        ' 90 does not match the sum 91, so Send returns False with code CRC.
        Frame(link, &H90)
        Assert.False(link.Send())
        Assert.Equal("CRC", link.ProtocolloErrorCode)
        Assert.True(link.Close())
    End Sub

    <Fact>
    Public Sub TalksToTheEchoDeviceOverRs232WithTheHandedInPort()
        Using port As New SerialPort(devices.SerialPath, 9600, Parity.None, 8, StopBits.One)
            ' CloseConnectionAfterSend makes Send close the handed-in port, and Open opens the
            ' same port object again.
            Dim info As New TrasmissionInfo(devices.SerialPath, 9600, 8, Parity.None, StopBits.One, 2000, 2000, port) With {.CloseConnectionAfterSend = True}
            Dim link As TrasmissionProtocol = TrasmissionFactory.GetTrasmissionObject(info)
            Assert.Equal(TrasmissionType.RS232, link.TrasmissionTypeInfo)
            AssertEchoed(link)
            Assert.False(port.IsOpen)
            Assert.True(link.Open())
            Assert.True(port.IsOpen)
            link.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UsesTheHandedInSocketAndTimesOutWithoutAnswer()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            Dim socket As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            socket.Connect(listener.LocalEndpoint)
            Using peer As Socket = listener.AcceptSocket()
                ' The socket is handed in already connected. The peer never answers, so Send waits
                ' TimeOutRx (300 ms) and fails with TIMEOUT, yet the 5-byte frame still arrived.
                Dim link As TrasmissionProtocol = TrasmissionFactory.GetTrasmissionObject(New TrasmissionInfo("1", IPAddress.Loopback, 300, 300, socket))
                Frame(link, &H91)
                Assert.True(link.Open())
                Assert.False(link.Send())
                Assert.Equal("TIMEOUT", link.ProtocolloErrorCode)
                Dim received(9) As Byte
                Assert.Equal(5, peer.Receive(received))
                ' With NoResponseAfterMessage, Send returns True right after writing, without
                ' reading.
                link.NoResponseAfterMessage = True
                Assert.True(link.Send())
                link.Close()
            End Using
        Finally
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub GetResponseFindsTheResponseAndChecksTwoChecksumBytes()
        ' Type 9 is not one of the link types, and the object returned has no link: its Open and
        ' Send fail with a message.
        Dim info As New TrasmissionInfo("1", IPAddress.Loopback, 100, 100) With {.TrasmissionTypeInfo = CType(9, TrasmissionType)}
        Dim plain As TrasmissionProtocol = TrasmissionFactory.GetTrasmissionObject(info)
        Assert.False(plain.Open())
        Assert.False(plain.Send())
        Assert.NotEmpty(plain.ProtocolloMessage)

        plain.SRx = {&HAA}
        plain.Message_rx_length = 5
        plain.CRCEseguiCheck = True
        plain.CRCByteStartIndex = 1
        plain.CRCByteLength = 2
        plain.CRCByteIndex = 3
        plain.CRCNumByte = 2
        ' 00 AA FF FF gives 3 bytes from AA, fewer than 5. Adding 01 FE completes AA FF FF 01 FE,
        ' whose sum 1FE matches 01 FE.
        Assert.Equal(ControlFlowInfo.ContinueReading, plain.GetResponse({0, &HAA, &HFF, &HFF}))
        Assert.Equal(ControlFlowInfo.ResponseComplete, plain.GetResponse({1, &HFE}))
        Assert.Equal(New Byte() {&HFF, &HFF, 1, &HFE}, plain.ReceivedPayload.Single())
        ' The sum of 00 and 01 is 0001, but the checksum bytes are 00 02, so the response is
        ' refused.
        Assert.Equal(ControlFlowInfo.ResponseError, plain.GetResponse({&HAA, 0, 1, 0, 2}))
    End Sub

End Class
