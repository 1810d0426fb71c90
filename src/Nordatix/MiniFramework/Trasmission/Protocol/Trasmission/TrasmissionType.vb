' Names the two transports a protocol implementation can report.
Namespace Nordatix.MiniFramework.Trasmission.Protocol.Trasmission
    Public Enum TrasmissionType As Integer
        RS232 = 0
        TCP_IP = 1
    End Enum
End Namespace
