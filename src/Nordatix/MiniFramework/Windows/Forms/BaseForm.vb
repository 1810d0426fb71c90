Namespace Nordatix.MiniFramework.Windows.Forms

    ''' <summary>
    ''' The form that the edit forms of IDBObject.OpenForm derive from.
    ''' </summary>
    Public Class BaseForm
        Inherits System.Windows.Forms.Form
    End Class

End Namespace
