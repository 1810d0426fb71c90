Namespace Nordatix.MiniFramework.Trasmission.Protocol.Trasmission
    ''' <summary>
    ''' What GetResponse tells its caller about the bytes received so far.
    ''' </summary>
    Public Enum ControlFlowInfo As Integer
        ContinueReading = 0
        ResponseComplete = 1
        ResponseError = 2
    End Enum
End Namespace
