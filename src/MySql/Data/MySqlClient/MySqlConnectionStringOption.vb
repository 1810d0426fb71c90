' Declares three integer enumerations: the transport used to reach the server, named server error
' numbers, and the kind of driver.
Namespace MySql.Data.MySqlClient

#Region "Enumerations"

Public Enum MySqlConnectionProtocol As Integer
    ''' <summary>
    ''' Numbering starts at 1, so the following members are 2 to 4 and a zero value names no
    ''' protocol.
    ''' </summary>
    Sockets = 1
    NamedPipe
    UnixSocket
    SharedMemory
End Enum

Public Enum MySqlErrorCode As Integer
    DuplicateKey = 1022
    KeyNotFound = &H408
    UnableToConnectToHost = 1042
    DuplicateKeyName = 1061
    DuplicateKeyEntry = 1062
    HostNotPrivileged = 1130
    AnonymousUser = 1131
    PasswordNotAllowed = 1132
    PasswordNoMatch = 1133
    PacketTooLarge = 1153
End Enum

Public Enum MySqlDriverType As Integer
    Native
    Client
    Embedded
End Enum


#End Region

End Namespace
