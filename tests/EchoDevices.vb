Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>Starts the echo device stand-ins of stubs/ (TCP and a serial pty) for a test class.</summary>
Public Class EchoDevices
    Implements IDisposable

    Public ReadOnly TcpPort As Integer
    ''' <summary>
    ''' A new path per instance, so fixtures that run at the same time do not share a pty.
    ''' </summary>
    Public ReadOnly SerialPath As String = Path.Combine(Path.GetTempPath(), "backend-echo-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly processes As New List(Of Process)

    Public Sub New()
        ' Port 0 lets the system pick a free port. The listener is stopped at once so that the TCP
        ' script can bind that port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        TcpPort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Start("echo-tcp.sh", TcpPort.ToString())
        Start("echo-serial.sh", SerialPath)
        ' Waits up to 10 seconds for both scripts: the serial script's path must exist, and the
        ' TCP port must accept a connection.
        Dim deadline As Date = Date.Now.AddSeconds(10)
        While Not File.Exists(SerialPath) OrElse Not Listening()
            If Date.Now > deadline Then Throw New TimeoutException("echo devices did not start")
            Threading.Thread.Sleep(50)
        End While
    End Sub

    Private Sub Start(ByVal script As String, ByVal argument As String)
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binaries' folder until a stubs folder holds the script. If no
        ' ancestor has one, folder becomes Nothing and Path.Combine throws.
        While Not File.Exists(Path.Combine(folder, "stubs", script))
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        End While
        processes.Add(Process.Start(New ProcessStartInfo("sh", Path.Combine(folder, "stubs", script) & " " & argument) With {.UseShellExecute = False}))
    End Sub

    Private Function Listening() As Boolean
        Try
            ' A connection that succeeds proves the script is listening; Using closes it straight
            ' away.
            Using client As New TcpClient("127.0.0.1", TcpPort)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each running As Process In processes
            ' The scripts are killed without waiting for them to exit.
            running.Kill()
        Next
    End Sub

End Class
