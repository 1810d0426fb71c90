Imports System.Data.Common

Namespace Nordatix.MiniFramework.Data

    ''' <summary>
    ''' The parameters of a stored procedure, added to the command as they are.
    ''' </summary>
    Public Class AdoNetBaseParamCollection
        Inherits System.Collections.ObjectModel.Collection(Of DbParameter)
    End Class

End Namespace
