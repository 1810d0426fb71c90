' Filter that never restricts anything: it gives an empty SQL clause and an empty parameter
' dictionary, ignoring whatever dictionary it was built with.
Namespace Nordatix.MiniFramework.Windows.Forms.Controls
Public Class FilterControlEmpty
	Inherits FilterControlBase


	Public Sub New()
		MyBase.New(New Dictionary(Of String, Object))
	End Sub
	Public Sub New(SqlFilterClauseDict As Dictionary(Of String, Object))
		MyBase.New(SqlFilterClauseDict)
	End Sub

	Public Overrides Function GetSqlFilterClause() As String
		Return ""
	End Function

	Public Overrides Function GetSqlFilterClauseDict() As Dictionary(Of String, Object)
		' Returns a new dictionary on each call, not FilterDict, so callers adding entries never
		' change the stored one.
		Return New Dictionary(Of String, Object)
	End Function

End Class
End Namespace
