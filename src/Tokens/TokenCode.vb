Namespace Tokens

    ''' <summary>
    ''' The command that TraceLog.TraceCommand prints.
    ''' </summary>
    Public Enum TokenCode As Integer
        None = 0
    End Enum

End Namespace
