Namespace Nordatix.MiniFramework.Windows.Forms.Controls

    ''' <summary>
    ''' Interface to implement on dataControls
    ''' </summary>
    Public Interface IFilterControl

        ''' <summary>
        ''' Gets whereclausole
        ''' </summary>
        ''' <returns>A string with the whereClausole</returns>
        Function GetSqlFilterClause() As String

        ''' <summary>
        ''' Get filters Dictionary for ORM Criteria expressions
        ''' </summary>
        ''' <returns>filter dictionary</returns>
        Function GetSqlFilterClauseDict() As Dictionary(Of String, Object)

    End Interface
End Namespace
