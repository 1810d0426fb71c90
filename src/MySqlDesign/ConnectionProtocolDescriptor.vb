' Exposes the ConnectionProtocol setting of a MySqlConnectionStringBuilder as a
' PropertyDescriptor, so property-grid style tools can read, write, reset and decide whether to
' persist it. Each override converts the component argument to the builder and works on its
' ConnectionProtocol, with Sockets treated as the default value.
Imports System.ComponentModel


Namespace MySqlDesign
    Friend Class ConnectionProtocolDescriptor
        Inherits PropertyDescriptor

        Public Sub New(ByVal name As String, ByVal attr() As Attribute)
            MyBase.New(name, attr)
        End Sub

#Region "PropertyDescriptor"

        Public Overrides Function GetValue(ByVal c As Object) As Object
            ' The implicit conversion expects the component to be a MySqlConnectionStringBuilder,
            ' as ComponentType declares; any other object fails to convert.
            Dim csb As MySql.Data.MySqlClient.MySqlConnectionStringBuilder = c
            Return csb.ConnectionProtocol
        End Function

        Public Overrides Sub SetValue(ByVal c As Object, ByVal e As Object)
            Dim csb As MySql.Data.MySqlClient.MySqlConnectionStringBuilder = c
            ' The value is assigned without an explicit conversion, so it must convert to
            ' MySqlConnectionProtocol.
            csb.ConnectionProtocol = e
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal c As Object) As Boolean
            Dim csb As MySql.Data.MySqlClient.MySqlConnectionStringBuilder = c
            ' Sockets is the value ResetValue restores, so only other protocols count as changed
            ' and get persisted.
            Return csb.ConnectionProtocol <> MySql.Data.MySqlClient.MySqlConnectionProtocol.Sockets
        End Function

        Public Overrides Sub ResetValue(ByVal c As Object)
            Dim csb As MySql.Data.MySqlClient.MySqlConnectionStringBuilder = c
            csb.ConnectionProtocol = MySql.Data.MySqlClient.MySqlConnectionProtocol.Sockets
        End Sub

        Public Overrides Function CanResetValue(ByVal c As Object) As Boolean
            ' Reset is always offered because it just restores Sockets.
            Return True
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(MySql.Data.MySqlClient.MySqlConnectionStringBuilder)
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(MySql.Data.MySqlClient.MySqlConnectionProtocol)
            End Get
        End Property

#End Region

    End Class

End Namespace
