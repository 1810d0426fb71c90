' Wraps a MySQL connection behind the IDataBase contract. Callers either set Server, DataBase,
' Uid, Password and Port and call the parameterless SetConnString, or pass the values to an
' overload; either way the private connection string is rebuilt, and OpenConnection later uses it
' to create and open a MySqlConnection. Every overload that takes a server and database clears the
' stored string first, so a failed check leaves it empty and OpenConnection then refuses to
' connect. State changes are forwarded through OnConnectionStateChange, errors go to the
' application trace log instead of being thrown, and Free or Dispose release the connection,
' reader, command and adapter.
Option Compare Text
Imports Nordatix.Util
Imports System.Data.Common
Imports System.ComponentModel
Imports Nordatix.MiniFramework
Imports MySql.Data.MySqlClient

Namespace Nordatix.MiniFramework.Data

    Partial Public Class MySql_db_class

        Implements IDataBase

        ''' <summary>
        ''' Set by Dispose so that repeated Dispose calls run Free only once.
        ''' </summary>
        Private _isDisposed As Boolean
        ''' <summary>
        ''' Empty until a SetConnString overload succeeds; OpenConnection reads only this value,
        ''' never the individual properties.
        ''' </summary>
        Private _connectionString As String
        Private _server As String
        Private _database As String
        Private _uid As String
        Private _password As String
        Private _option As String
        Private _port As String
        ''' <summary>
        ''' Replaced with a new instance on every OpenConnection call and released by Free.
        ''' </summary>
        Private _connection As MySqlConnection
        Private _command As MySqlCommand
        Private _dataReader As MySqlDataReader
        Private _dataAdapter As MySqlDataAdapter
        Private _queryText As String
        Public queryType As QueryType
        Private _scalarResult As String
        Public commandBehavior As System.Data.CommandBehavior
        Private _returnCode As Integer
        Private _affectedRowCount As Integer
        Private _debugMode As Boolean

        ''' <summary>
        ''' Re-raised from the connection's StateChange handler, with the MySqlConnection as sender.
        ''' </summary>
        Public Event OnConnectionStateChange As StateChangeEventHandler

#Region " Properties "

        Public Property Server() As String Implements IDataBase.Server
            Get
                Return _server
            End Get
            Set(ByVal value As String)
                _server = value
            End Set
        End Property

        Public Property DataBase() As String Implements IDataBase.DataBase
            Get
                Return _database
            End Get
            Set(ByVal value As String)
                _database = value
            End Set
        End Property

        Public Property Uid() As String Implements IDataBase.Uid
            Get
                Return _uid
            End Get
            Set(ByVal value As String)
                _uid = value
            End Set
        End Property

        Public Property Password() As String Implements IDataBase.Password
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
            End Set
        End Property

        Public Property [Option]() As String Implements IDataBase.Option
            Get
                Return _option
            End Get
            Set(ByVal value As String)
                _option = value
            End Set
        End Property

        Public Property Port() As String Implements IDataBase.Port
            Get
                Return _port
            End Get
            Set(ByVal value As String)
                _port = value
            End Set
        End Property

        Public Property QueryText() As String Implements IDataBase.QueryText
            Get
                Return _queryText
            End Get
            Set(ByVal value As String)
                _queryText = value
            End Set
        End Property

        ''' <summary>
        ''' Exposes _returnCode.
        ''' </summary>
        Public ReadOnly Property Row() As Integer
            Get
                Return _returnCode
            End Get
        End Property

        Public ReadOnly Property AffectedRow() As Integer Implements IDataBase.AffectedRow
            Get
                Return _affectedRowCount
            End Get
        End Property

        Public ReadOnly Property ScalarValue() As String Implements IDataBase.ScalarValue
            Get
                Return _scalarResult
            End Get
        End Property

        Public Property Debug() As Boolean Implements IDataBase.Debug
            Get
                Return _debugMode
            End Get
            Set(ByVal value As Boolean)
                _debugMode = value
            End Set
        End Property

#End Region

#Region " Costructor "

        ''' <summary>
        ''' Applies the defaults but does not build a connection string, so OpenConnection fails
        ''' until SetConnString is called.
        ''' </summary>
        Public Sub New()
            InitializeFields()
        End Sub

        ''' <summary>
        ''' By default INITIALIZE fields
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Sub InitializeFields()

            ' InitializeFields is overridable and runs from the base constructor, so an override
            ' executes before any derived constructor body.
            _connectionString = String.Empty

            Server = "localhost"

            Me.DataBase = StringDecoder.cr("dABlAHMAdAA=")

            Me.Uid = StringDecoder.cr("cgBvAG8AdAA=")

            Password = String.Empty

            Me.[Option] = String.Empty

            Port = String.Empty

        End Sub

#End Region

#Region " Dispose Or Free "

        ''' <summary>
        ''' Free does the actual release; the flag only makes Dispose idempotent, while Free itself
        ''' may still be called directly any number of times.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not Me._isDisposed Then
                _isDisposed = True
                Me.Free()
            End If
        End Sub

#End Region

#Region " SetConnString Method "

        ''' <summary>
        ''' Stores the given string as is, with no validation, and leaves Server, DataBase and the
        ''' other properties unchanged.
        ''' </summary>
        Public Sub SetConnString(ByVal constring As String) Implements IDataBase.SetConnString
            _connectionString = constring

        End Sub

        ''' <summary>
        ''' Full form of the overload: it stores every argument in its property, then builds the
        ''' string in the order database, server, optional port segment, user id and password.
        ''' </summary>
        Public Sub SetConnString(ByVal server As String,
                                 ByVal database As String,
                                 ByVal uid As String,
                                 ByVal password As String,
                                 ByVal [option] As String,
                                 ByVal port As String)

            Dim optionstring As String

            Me._connectionString = String.Empty

            Me.Server = server

            Me.DataBase = database

            Me.Uid = uid

            Me.Password = password

            Me.[Option] = [option]

            Me.Port = port

            optionstring = ""

            ' The port segment is added only for a non-empty Port; for example, Port "3306"
            ' inserts a piece ending in "3306" between the server and user pieces, while an empty
            ' or Nothing Port adds nothing.
            If Me.Port IsNot Nothing AndAlso Me.Port <> String.Empty Then
                optionstring = StringDecoder.cr("UABPAFIAVAA9AA==") & Me.Port & StringDecoder.cr("OwA=")
            End If

            ' With VB string equality, a Nothing value compares equal to "", so a null or empty
            ' Server, DataBase or Uid logs an error and returns, leaving _connectionString empty
            ' from the earlier reset.
            If Me.Server = "" OrElse Me.DataBase = "" OrElse Me.Uid = "" Then
                LogError(StringDecoder.cr("RgBBAFQAQQBMACAARQBSAFIATwBSADoAIABTAG8AbQBlACAAcAByAG8AcABlAHIAdABpAGUAcwAgAGkAcwAgAGUAbQBwAHQAeQAgAGYAbwByACAAYwBvAG4AbgBTAHQAcgBpAG4AZwA="))
                Return
            End If

            ' Password is concatenated as given, so an empty Password still produces the password
            ' piece followed by the closing separator.
            Me._connectionString = StringDecoder.cr("RASzIVRXRQPdBTQJppTzWE3L") & Me.DataBase & StringDecoder.cr("OwBEAGEAdABhACAAUwBvAHUAcgBjAGUAPQA=") & Me.Server & StringDecoder.cr("OwA=") & optionstring & StringDecoder.cr("VQCaIBAXxnRaHOfEEDG9CK==") & Me.Uid & StringDecoder.cr("OwBQAGEAcwBzAHcAbwByAGQAPQA=") & Me.Password & StringDecoder.cr("OwA=")

        End Sub

        ''' <summary>
        ''' Same as the six-argument form except that it never writes a port segment and leaves Port
        ''' untouched.
        ''' </summary>
        Public Sub SetConnString(ByVal server As String,
                             ByVal database As String,
                             ByVal uid As String,
                             ByVal password As String,
                             ByVal [option] As String)

            Me._connectionString = String.Empty

            Me.Server = server

            Me.DataBase = database

            Me.Uid = uid

            Me.Password = password

            Me.[Option] = [option]

            If Me.Server = "" OrElse Me.DataBase = "" OrElse Me.Uid = "" Then
                LogError(StringDecoder.cr("RgBBAFQAQQBMACAARQBSAFIATwBSADoAIABTAG8AbQBlACAAcAByAG8AcABlAHIAdABpAGUAcwAgAGkAcwAgAGUAbQBwAHQAeQAgAGYAbwByACAAYwBvAG4AbgBTAHQAcgBpAG4AZwA="))
                Return
            End If

            Me._connectionString = StringDecoder.cr("RASzIVRXRQPdBTQJppTzWE3L") & Me.DataBase & StringDecoder.cr("OwBEAGEAdABhACAAUwBvAHUAcgBjAGUAPQA=") & Me.Server & StringDecoder.cr("OwBVAHMAZQByACAASQBkAD0A") & Me.Uid & StringDecoder.cr("OwBQAGEAcwBzAHcAbwByAGQAPQA=") & Me.Password & StringDecoder.cr("OwA=")

        End Sub


        ''' <summary>
        ''' Option is forced to empty and the call is then delegated to the five-argument overload.
        ''' </summary>
        Public Sub SetConnString(ByVal server As String,
                                 ByVal database As String,
                                 ByVal uid As String,
                                 ByVal password As String)

            Me._connectionString = String.Empty

            Me.Server = server

            Me.DataBase = database

            Me.Uid = uid

            Me.Password = password

            Me.[Option] = String.Empty

            ' This value is overwritten by the call below, which clears the string and rebuilds
            ' it, leaving it empty if validation fails.
            Me._connectionString = StringDecoder.cr("RASzIVRXRQPdBTQJppTzWE3L") & Me.DataBase & StringDecoder.cr("OwBEAGEAdABhACAAUwBvAHUAcgBjAGUAPQA=") & Me.Server & StringDecoder.cr("OwBVAHMAZQByACAASQBkAD0A") & Me.Uid & StringDecoder.cr("OwBQAGEAcwBzAHcAbwByAGQAPQA=") & Me.Password & StringDecoder.cr("OwA=")

            SetConnString(Me.Server, Me.DataBase, Me.Uid, Me.Password, Me.[Option])

        End Sub

        ''' <summary>
        ''' Password is forced to empty, and the call chain runs through the four-argument and then
        ''' the five-argument overload, so the five-argument validation decides the final string.
        ''' </summary>
        Public Sub SetConnString(ByVal server As String,
                                 ByVal database As String,
                                 ByVal uid As String)

            Me._connectionString = String.Empty

            Me.Server = server

            Me.DataBase = database

            Me.Uid = uid

            Me.Password = String.Empty

            Me.[Option] = String.Empty

            Me._connectionString = StringDecoder.cr("RASzIVRXRQPdBTQJppTzWE3L") & Me.DataBase & StringDecoder.cr("OwBEAGEAdABhACAAUwBvAHUAcgBjAGUAPQA=") & Me.Server & StringDecoder.cr("OwBVAHMAZQByACAASQBkAD0A") & Me.Uid & StringDecoder.cr("OwBQAGEAcwBzAHcAbwByAGQAPQA7AA==")

            SetConnString(Me.Server, Me.DataBase, Me.Uid, Me.Password)

        End Sub

        ''' <summary>
        ''' Unlike the overloads above, this one does no validation and calls no other overload, so
        ''' the string is always built, with an empty user id and password.
        ''' </summary>
        Public Sub SetConnString(ByVal server As String,
                                ByVal database As String)

            Me._connectionString = String.Empty

            Me.Server = server

            Me.DataBase = database

            Me.Uid = String.Empty

            Me.Password = String.Empty

            Me.[Option] = String.Empty

            Me._connectionString = StringDecoder.cr("RASzIVRXRQPdBTQJppTzWE3L") & Me.DataBase & StringDecoder.cr("OwBEAGEAdABhACAAUwBvAHUAcgBjAGUAPQA=") & Me.Server & StringDecoder.cr("OwBVAHMAZQByACAASQBkAD0A") & Me.Uid & StringDecoder.cr("OwBQAGEAcwBzAHcAbwByAGQAPQA7AA==")

        End Sub

        ''' <summary>
        ''' Rebuilds the string from the current property values through the six-argument overload,
        ''' so properties set individually take effect only after this call.
        ''' </summary>
        Public Sub SetConnString() Implements IDataBase.SetConnString

            SetConnString(Me.Server,
                          Me.DataBase,
                          Me.Uid,
                          Me.Password,
                          Me.[Option],
                          Me.Port)

        End Sub

#End Region

#Region " Connection "

        ''' <summary>
        ''' Returns True only when Open succeeds; every failure is logged and reported as False
        ''' rather than thrown.
        ''' </summary>
        Private Function OpenConnection() As Boolean

            ' Stops before creating any connection object when no connection string has been
            ' built.
            If _connectionString Is Nothing OrElse _connectionString.Length < 1 Then
                LogError(StringDecoder.cr("RgBBAFQAQQBMACAARQBSAFIATwBSACAAQwBvAG4AbgBlAGMAdAAoACkAIABtAGUAdABoAG8AZAAjAA==") & Environment.NewLine & StringDecoder.cr("IABUAGgAZQAgAGMAbwBuAG4AcwB0AHIAaQBuAGcAIABpAHMAIABuAG8AdAAgAHMAZQB0ACEA"))

                Return False
            End If

            Try
                'open mysql connection
                _connection = New MySqlConnection(_connectionString)

                ' The handler is attached before Open, so the transition to Open is forwarded
                ' through OnConnectionStateChange as well.
                AddHandler _connection.StateChange, AddressOf connection_StateChange

                ' If Open throws, _connection still holds the new instance, so Free can dispose it
                ' later.
                _connection.Open()


                Return True

            Catch IOEx As InvalidOperationException

                ' Handles the InvalidOperationException raised by MySqlConnection, for example
                ' when Open is called on a connection object that is already open.
                LogException(StringDecoder.cr("RQBSAFIATwBSACAAQwBvAG4AbgBlAGMAdAAoACkAIABtAGUAdABoAG8AZAAjAA==") & Environment.NewLine & StringDecoder.cr("IABwAHIAbwBiAGEAYgBpAGwAeQAgAFQAaABlACAAYwBvAG4AbgBlAGMAdABpAG8AbgAgAGkAcwAgAGEAbAByAGUAYQBkAHkAIABvAHAAZQBuACAAbwByACAAYwBvAG4AbgBlAGMAdAAgAGEAcgBnAHUAbQBlAG4AdABzACAAYQByAGUAIAB3AHIAbwBuAGcAIQA="), IOEx)

                Return False

            Catch MySqlEx As MySqlException

                Dim messagge As String = ""

                ' Builds the log text from the server error's Message, Number and Source, each on
                ' its own line.
                messagge = StringDecoder.cr("RQBSAFIATwBSACAAIwA=") & Environment.NewLine & StringDecoder.cr("TQBlAHMAcwBhAGcAZQA6ACAA") & MySqlEx.Message & Environment.NewLine & StringDecoder.cr("TgB1AG0AYgBlAHIAOgAgAA==") & MySqlEx.Number & Environment.NewLine & StringDecoder.cr("UwBvAHUAcgBjAGUAOgAgAA==") & MySqlEx.Source & Environment.NewLine

                LogException(messagge, MySqlEx)

                Return False

            Catch Ex As Exception

                LogException(StringDecoder.cr("RQBSAFIATwBSACAAQwBvAG4AbgBlAGMAdAAoACkAIABtAGUAdABoAG8AZAAhAA=="), Ex)

            End Try

            ' Reached only after the generic catch, because the try block returns from every other
            ' path.
            Return False

        End Function

        Private Sub connection_StateChange(ByVal sender As Object, ByVal e As StateChangeEventArgs)
            RaiseEvent OnConnectionStateChange(sender, e)
        End Sub

        ''' <summary>
        ''' Writes to the shared application trace log; callers learn of the failure only through a
        ''' False return or an empty string.
        ''' </summary>
        Private Sub LogError(ByVal message As String)
            App.Tracing.TraceLog.LogText(message)
        End Sub

        ''' <summary>
        ''' Logs the caller's message first and then the exception details, as two separate trace
        ''' entries.
        ''' </summary>
        Private Sub LogException(ByVal message As String, ByVal ex As Exception)
            App.Tracing.TraceLog.LogText(message)
            App.Tracing.TraceLog.TraceException(ex)
        End Sub

#End Region

#Region " FREE "

        ''' <summary>
        ''' Does not set _connection or _command to Nothing, so the same instance can be released
        ''' again on a later call.
        ''' </summary>
        Public Sub Free() Implements IDataBase.Free

            Try

                If _connection IsNot Nothing Then

                    ' Close is skipped when the connection is already closed, connecting or
                    ' executing; Dispose below runs in every case.
                    If _connection.State = ConnectionState.Broken OrElse _
                        _connection.State = ConnectionState.Open Then

                        _connection.Close()
                    End If

                    _connection.Dispose()

                End If

                If _dataReader IsNot Nothing Then
                    ' Checking IsClosed avoids closing a reader twice across repeated Free calls.
                    If Not _dataReader.IsClosed Then
                        _dataReader.Close()
                    End If
                End If

                If _command IsNot Nothing Then
                    ' The command object itself is kept, with its text and parameters cleared,
                    ' while the data adapter reference is dropped entirely.
                    _command.CommandText = ""
                    _command.Parameters.Clear()
                End If

                If _dataAdapter IsNot Nothing Then
                    _dataAdapter = Nothing
                End If

            Catch ex As Exception
                ' A failure at any step is logged and stops the remaining steps, and Free never
                ' throws to its caller.
                LogException(StringDecoder.cr("RQBSAFIATwBSACAARgByAGUAZQAoACkAIABtAGUAdABoAG8AZAAhAA=="), ex)
            End Try

        End Sub

#End Region

    End Class

End Namespace
