Imports Nordatix.MiniFramework.Windows.Forms.Controls

Public Class FilterControlEmptyTests

    <Fact>
    Public Sub GivesAnEmptyClauseAndANewEmptyDictionaryEachCall()
        ' The dictionary passed to the constructor shows up neither in the clause nor in the
        ' returned dictionary.
        Using control As New FilterControlEmpty(New Dictionary(Of String, Object) From {{"id", 1}})
            Assert.Equal("", control.GetSqlFilterClause())
            Dim first As Dictionary(Of String, Object) = control.GetSqlFilterClauseDict()
            Assert.Empty(first)
            ' Changing the returned dictionary does not affect the next call, which returns a new,
            ' empty instance.
            first.Add("x", 1)
            Assert.Empty(control.GetSqlFilterClauseDict())
        End Using
    End Sub

End Class
