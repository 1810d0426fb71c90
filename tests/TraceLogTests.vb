Imports System.Diagnostics
Imports App.Tracing

Public Class TraceLogTests

    ''' <summary>
    ''' Trace listeners are process-wide, so the listener is removed in Finally even when the action
    ''' throws. Flush pushes the buffered text into the StringWriter before it is read.
    ''' </summary>
    Private Shared Function Captured(ByVal action As Action) As String
        Dim writer As New IO.StringWriter()
        Dim listener As New TextWriterTraceListener(writer)
        Trace.Listeners.Add(listener)
        Try
            action()
            Trace.Flush()
        Finally
            Trace.Listeners.Remove(listener)
        End Try
        Return writer.ToString()
    End Function

    <Fact>
    Public Sub TraceLineAndTraceTextReachTheListener()
        Assert.Equal("one" & Environment.NewLine, Captured(Sub() TraceLog.TraceLine("one")))
        ' TraceText adds no line ending, unlike TraceLine.
        Assert.Equal("two", Captured(Sub() TraceLog.TraceText("two")))
    End Sub

    <Fact>
    Public Sub TraceCommandAndTraceExceptionWriteALine()
        Dim command As String = Captured(Sub() TraceLog.TraceCommand(Tokens.TokenCode.None, "orders"))
        Assert.EndsWith(Environment.NewLine, command)
        ' Only the line ending is checked; a message containing braces still has to produce a
        ' whole line.
        Dim failure As String = Captured(Sub() TraceLog.TraceException(New InvalidOperationException("{boom}")))
        Assert.EndsWith(Environment.NewLine, failure)
    End Sub

End Class
