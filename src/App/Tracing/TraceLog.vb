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
            Dim msg As String = CStr(FormatMessage(StringDecoder.cr("RQB4AGUAYwB1AHQAaQBuAGcAIABjAG8AbQBtAGEAbgBkACAAewAwAH0AIAB3AGkAdABoACAAdABlAHgAdAAgAD0AJwB7ADEAfQAnAA=="), dataSetCommand.ToString(), tableName))
            LogMessage(msg)
        End Sub

        Public Shared Sub TraceLine(ByVal message As String)
            WriteTraceLine(message)
        End Sub

        Public Shared Sub TraceException(ByVal ex As Exception)
            Dim msg As String = CStr(FormatWithArgs(ConcatStrings(StringDecoder.cr("RQBYAEMARQBQAFQASQBPAE4AOgAgAA=="), "{0}"), New Object() {GetExceptionMessage(ex)}))
            LogMessage(msg)
        End Sub

        Public Shared Sub LogText(ByVal message As String)
            LogMessage(ConcatStrings(StringDecoder.cr(""), message))
        End Sub

        Public Shared Sub TraceText(ByVal message As String)
            WriteTraceText(message)
        End Sub

        Public Shared Sub LogWithTimestamp(ByVal Message As String)
            WriteTraceLine(FormatMessage(StringDecoder.cr("WwB7ADAAfQBdACAALQAgAHsAMQB9AA=="), GetTimestamp(), Message))
        End Sub

#End Region

#Region " Private Methods "

		Friend Shared Function FormatMessage(ByVal format As Object, ByVal arg0 As Object, ByVal arg1 As Object) As Object
			Return String.Format(CStr(format), arg0, arg1)
		End Function

		Friend Shared Sub LogMessage(ByVal message As Object)
			LogWithTimestamp(CStr(message))
		End Sub

        Friend Shared Function TraceEnabled() As Boolean
			Return True
		End Function

		Friend Shared Function TraceDisabled() As Boolean
			Return False
		End Function

		Friend Shared Sub WriteTraceLine(ByVal message As Object)
			System.Diagnostics.Trace.WriteLine(message)
		End Sub

		Friend Shared Function GetExceptionMessage(ByVal ex As Object) As Object
			Return ex.Message
		End Function

		Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
			Return String.Concat(first, second)
		End Function

		Friend Shared Function FormatWithArgs(ByVal format As Object, ByVal args As Object) As Object
			Return String.Format(CStr(format), DirectCast(args, Object()))
		End Function

		Friend Shared Sub WriteTraceText(ByVal message As Object)
			System.Diagnostics.Trace.Write(message)
		End Sub

		Friend Shared Function GetTimestamp() As Date
			Return System.DateTime.Now
		End Function

#End Region

    End Class

End Namespace
#End Region
