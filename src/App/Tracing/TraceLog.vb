' Static helpers that write messages to System.Diagnostics.Trace, either as given or through
' LogWithTimestamp, which adds the current time in front; the private constructor stops the class
' being created.
#Region " Imports "
Imports System
Imports System.Diagnostics
Imports Tokens
#End Region

#Region " TraceLog "
Namespace App.Tracing
    Friend Class TraceLog

        'suppressing default constructor
        Private Sub New()

        End Sub


#Region " Public Methods "

        Public Shared Sub TraceCommand(ByVal dataSetCommand As TokenCode, ByVal tableName As String)
            ' The format from StringDecoder.cr takes the command as {0} and the table name as {1}.
            Dim msg As String = String.Format(StringDecoder.cr("RQB4AGUAYwB1AHQAaQBuAGcAIABjAG8AbQBtAGEAbgBkACAAewAwAH0AIAB3AGkAdABoACAAdABlAHgAdAAgAD0AJwB7ADEAfQAnAA=="), dataSetCommand.ToString(), tableName)
            LogWithTimestamp(msg)
        End Sub

        Public Shared Sub TraceLine(ByVal message As String)
            Trace.WriteLine(message)
        End Sub

        Public Shared Sub TraceException(ByVal ex As Exception)
            ' Only ex.Message is logged.
            Dim msg As String = String.Format(StringDecoder.cr("RQBYAEMARQBQAFQASQBPAE4AOgAgAA==") & "{0}", ex.Message)
            LogWithTimestamp(msg)
        End Sub

        Public Shared Sub LogText(ByVal message As String)
            LogWithTimestamp(StringDecoder.cr("") & message)
        End Sub

        Public Shared Sub TraceText(ByVal message As String)
            Trace.Write(message)
        End Sub

        Public Shared Sub LogWithTimestamp(ByVal Message As String)
            ' DateTime.Now fills {0} and the message fills {1}; TraceText uses Write, so no line
            ' break follows its text.
            Trace.WriteLine(String.Format(StringDecoder.cr("WwB7ADAAfQBdACAALQAgAHsAMQB9AA=="), DateTime.Now, Message))
        End Sub

#End Region

    End Class

End Namespace
#End Region
