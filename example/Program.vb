Imports System.Net
Imports System.Text
Imports Nordatix.MiniFramework.Data
Imports Nordatix.MiniFramework.Trasmission.Protocol.Trasmission

''' <summary>
''' A caller of the library: two rows through MySql_db_class, then a framed message to the echo
''' device on 127.0.0.1. Arguments: [connection string] [echo device port].
''' </summary>
Module Program

    Function Main(ByVal args As String()) As Integer
        ' Used when no first argument is given or it is empty; a non-empty first argument replaces
        ' the whole string.
        Dim connection As String = "Server=127.0.0.1;Port=3306;Database=backend_test;Uid=backend;Pwd=backend;SslMode=None"
        If args.Length > 0 AndAlso args(0) <> "" Then connection = args(0)
        ' The port stays text and goes straight into TrasmissionInfo; 7000 is used when fewer than
        ' two arguments are given.
        Dim port As String = If(args.Length > 1, args(1), "7000")

        Using db As New MySql_db_class()
            db.SetConnString(connection)
            ' OrElse stops at the first query that returns False, so the insert and the select run
            ' only after the table was recreated. The select uses the one-argument overload, which
            ' runs it as a DataReader query.
            If Not db.Query("CREATE OR REPLACE TABLE example_people (id INT AUTO_INCREMENT PRIMARY KEY, name VARCHAR(40))", QueryType.NonQuery) OrElse
               Not db.Query("INSERT INTO example_people (name) VALUES ('Ada'), ('Linus')", QueryType.NonQuery) OrElse
               Not db.Query("SELECT id, name FROM example_people ORDER BY id") Then
                Console.Error.WriteLine("The database could not be used with: " & connection)
                Return 1
            End If
            ' NextRecord returns False once the reader is exhausted or has no rows, which ends the
            ' loop.
            While db.NextRecord()
                Console.WriteLine("row " & db.Fetch("id") & ": " & db.Fetch("name"))
            End While
        End Using

        Dim device As TrasmissionProtocol = TrasmissionFactory.GetTrasmissionObject(New TrasmissionInfo(port, IPAddress.Loopback, 2000, 2000))
        device.STx = 2
        device.ETx = 3
        device.SRx = {2}
        device.ERx = {3}
        device.EseguiCheckERx = True
        device.Message = Encoding.ASCII.GetBytes("hello device")
        ' Send runs only after Open succeeds; either failure prints ProtocolloMessage and exits
        ' with 1.
        If Not device.Open() OrElse Not device.Send() Then
            Console.Error.WriteLine("The echo device on port " & port & " did not answer: " & device.ProtocolloMessage)
            Return 1
        End If
        Console.WriteLine("echo: " & Encoding.ASCII.GetString(device.ReceivedPayload(0)))
        device.Close()
        Return 0
    End Function

End Module
