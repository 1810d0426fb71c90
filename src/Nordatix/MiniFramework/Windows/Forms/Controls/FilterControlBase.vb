Imports System.ComponentModel

Namespace Nordatix.MiniFramework.Windows.Forms.Controls
Public MustInherit Class FilterControlBase
	Implements IFilterControl


	Public Sub New(_filterDict As Dictionary(Of String, Object))
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' Replaces the property's initial dictionary with the caller's own instance, not a copy;
		' passing Nothing leaves FilterDict Nothing.
		Me.FilterDict = _filterDict
		'Add any initialization after the InitializeComponent() call

	End Sub

	Public MustOverride Function GetSqlFilterClause() As String Implements IFilterControl.GetSqlFilterClause
	Public MustOverride Function GetSqlFilterClauseDict() As Dictionary(Of String, Object) Implements IFilterControl.GetSqlFilterClauseDict

	Public Property FilterDict As New Dictionary(Of String, Object)

End Class

End Namespace
