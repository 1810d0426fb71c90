Imports System.IO.Ports

Namespace Nordatix.MiniFramework.Trasmission.Protocol.Trasmission

''' <summary>
''' The protocol over an RS232 link: the SerialPort handed in, or one made from the settings.
''' </summary>
Public Class SerialPortClass
    Inherits TrasmissionProtocol

    ''' <summary>
    ''' Either the port handed to the constructor or one built from its settings; it is never
    ''' replaced, so Close followed by Open reuses it.
    ''' </summary>
    Private ReadOnly serial As SerialPort

    Public Sub New(ByVal Port As String, ByVal Baudrate As Integer, ByVal DataBits As Integer, ByVal ParitySettings As Parity,
                   ByVal StopBitsSettings As StopBits, ByVal ReadTimeOut As Integer, ByVal WriteTimeOut As Integer,
                   ByVal LowLevelTrasmissionObject As SerialPort)
        LinkType = TrasmissionType.RS232
        TimeOutRx = ReadTimeOut
        TimeOutTx = WriteTimeOut
        TimeOutConnection = ReadTimeOut
        serial = LowLevelTrasmissionObject
        ' A handed-in port is used as it is; Port, Baudrate, DataBits, ParitySettings and
        ' StopBitsSettings then have no effect.
        If serial Is Nothing Then
            serial = New SerialPort(Port, Baudrate, ParitySettings, DataBits, StopBitsSettings)
        End If
    End Sub

    Public Overrides Function Open() As Boolean
        Try
            ' Opens only a closed port, so a port already opened by its owner is accepted; on
            ' failure the result of Fail is returned.
            If Not serial.IsOpen Then serial.Open()
            Result = True
            Return True
        Catch ex As Exception
            Return Fail(ex.Message, ex.GetType().Name)
        End Try
    End Function

    Public Overrides Function Close() As Boolean
        If serial.IsOpen Then serial.Close()
        Return True
    End Function

    Protected Overrides Function IsOpen() As Boolean
        Return serial.IsOpen
    End Function

    Protected Overrides Sub WriteLink(ByVal bytes As Byte())
        ' The timeout is set on every write, so a change to TimeOutTx applies from the next write.
        serial.WriteTimeout = TimeOutTx
        serial.Write(bytes, 0, bytes.Length)
    End Sub

    Protected Overrides Function ReadLink(ByVal buffer As Byte(), ByVal timeout As Integer) As Integer
        ' ReadTimeout rejects 0, so 0 or any negative timeout becomes 1 ms; a timeout then returns
        ' 0 bytes instead of throwing.
        serial.ReadTimeout = Math.Max(timeout, 1)
        Try
            Return serial.Read(buffer, 0, buffer.Length)
        Catch ex As TimeoutException
            Return 0
        End Try
    End Function

End Class

End Namespace
