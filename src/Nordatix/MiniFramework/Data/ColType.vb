Namespace Nordatix.MiniFramework.Data

    ''' <summary> Type of query to execute on database </summary>
    Public Enum QueryType As Integer
        ''' <summary> Open DataReader()</summary>
        DataReader = 0   'nothing

        ''' <summary> execute non query </summary>
        NonQuery = 1
    End Enum

    ''' <summary>Type of sql connection string</summary>
    Public Enum typeSQLConnection As Integer
        ''' <summary>
        ''' Numbers are set explicitly, so reordering these members never changes a member's
        ''' integer.
        ''' </summary>
        StandardSecurity = 0
        TrustedConnection = 1
        IPaddress = 2
    End Enum

End Namespace
