#If Not WindowsCE Then
Imports System.IO.Ports
#End If
Imports System.Net
Imports System.Net.Sockets


Namespace Nordatix.MiniFramework.Trasmission.Protocol.Trasmission


''' <summary>
''' Contiene i settaggi da usare come parametri del costruttore 
''' </summary>
Public Class TrasmissionInfo

    ''' <summary>
    ''' dice se devo stabilire una connessione tipo seriale o tcp ip
    ''' </summary>
    Public TrasmissionTypeInfo As TrasmissionType
    Public ReadTimeOut As Integer
    Public WriteTimeOut As Integer
    ''' <summary>
    ''' Passed unchanged as a string to both the serial and the TCP object.
    ''' </summary>
    Public Port As String
    Public CloseConnectionAfterSend As Boolean

    ''' <summary>
    ''' a porta seriale associata da usare, se non presente ne verrà creata una
    ''' </summary>
    Private LowLevelSerialTrasmissionObject As Object

    Public Baudrate As Integer
    Public DataBits As Integer
    Public ParitySettings As System.IO.Ports.Parity 'es.System.IO.Ports.Parity.None
    Public StopBitsSettings As System.IO.Ports.StopBits 'es.System.IO.Ports.StopBits.One

    ''' <summary>
    ''' a porta socket associata da usare, se non presente ne verrà creata una
    ''' </summary>
    Private LowLevelSocketTrasmissionObject As Object

    ''' <summary>
    ''' Only the TCP branch of the factory reads this.
    ''' </summary>
    Public IP As IPAddress

    ''' <summary>
    ''' per compilare con framework inferiore al 2, visto che non ha il tipo generico
    ''' </summary>
    Public Property LowLevelTrasmissionObject() As Object
        Get
            ' The socket wins when both fields are set. A SerialPort set after a Socket is
            ' therefore hidden, and the factory's RS232 branch then receives Nothing.
            If LowLevelSocketTrasmissionObject IsNot Nothing Then
                Return LowLevelSocketTrasmissionObject
            End If
            If LowLevelSerialTrasmissionObject IsNot Nothing Then
                Return LowLevelSerialTrasmissionObject
            End If
            Return Nothing
        End Get
        Set(ByVal value As Object)
            ' Each type goes to its own field without clearing the other one. Nothing or any other
            ' type clears both.
            If TypeOf value Is SerialPort Then
                LowLevelSerialTrasmissionObject = value
            ElseIf TypeOf value Is Socket Then
                LowLevelSocketTrasmissionObject = value
            Else
                LowLevelSocketTrasmissionObject = Nothing
                LowLevelSerialTrasmissionObject = Nothing
            End If
        End Set
    End Property


    ''' <summary>
    ''' costruttore per passare gli settaggi, il criterio che fa riferimento se costruire un oggetto TCP_IP o Seriale per trasmettere 
    ''' è nella proprieta  TrasmissionTypeInfo che dice che tipo di classe Trasmissione Usare ovvero RS232 o TC_IP
    ''' </summary>
    Public Sub New(ByVal _Port As String, ByVal _Baudrate As Integer, ByVal _DataBits As Integer, ByVal _ParitySettings As System.IO.Ports.Parity, _
    ByVal _StopBitsSettings As System.IO.Ports.StopBits, ByVal _ReadTimeOut As Integer, _
    ByVal _WriteTimeOut As Integer)
        ' Chains with no reuse object, so the factory passes Nothing as the serial port.
        Me.New(_Port, _Baudrate, _DataBits, _ParitySettings, _StopBitsSettings, _ReadTimeOut, _
    _WriteTimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' costruttore per passare gli settaggi, il criterio che fa riferimento se costruire un oggetto TCP_IP o Seriale per trasmettere 
    ''' è nella proprieta  TrasmissionTypeInfo che dice che tipo di classe Trasmissione Usare ovvero RS232 o TC_IP
    ''' </summary>
    ''' <param name="_LowLevelTrasmissionObject">si può passare nothing e verrà preso quello utilizzato dalla porta seriale se non presente ne viene creata una con i param passati</param>
    Public Sub New(ByVal _Port As String, ByVal _Baudrate As Integer, ByVal _DataBits As Integer, ByVal _ParitySettings As System.IO.Ports.Parity, _
    ByVal _StopBitsSettings As System.IO.Ports.StopBits, ByVal _ReadTimeOut As Integer, _
    ByVal _WriteTimeOut As Integer, _
   ByVal _LowLevelTrasmissionObject As SerialPort)
        ' The connection type is fixed by which constructor is used. IP stays Nothing for serial
        ' settings.
        Me.TrasmissionTypeInfo = TrasmissionType.RS232
        Me.ReadTimeOut = _ReadTimeOut
        Me.WriteTimeOut = _WriteTimeOut
        Me.Port = _Port
        ' Passing Nothing here clears both fields through the setter's Else branch.
        Me.LowLevelTrasmissionObject = _LowLevelTrasmissionObject
        Me.Baudrate = _Baudrate
        Me.DataBits = _DataBits
        Me.ParitySettings = _ParitySettings
        Me.StopBitsSettings = _StopBitsSettings
    End Sub

    Public Sub New(ByVal _Port As String, ByVal _IP As IPAddress, ByVal _ReadTimeOut As Integer, _
    ByVal _WriteTimeOut As Integer)
        Me.New(_Port, _IP, _ReadTimeOut, _WriteTimeOut, Nothing)
    End Sub

    ''' <param name="_LowLevelTrasmissionObject">si può passare nothing e verrà preso quello utilizzato dal socket se non presente ne viene creato uno con i param passati</param>
    Public Sub New(ByVal _Port As String, ByVal _IP As IPAddress, ByVal _ReadTimeOut As Integer, _
    ByVal _WriteTimeOut As Integer, _
   ByVal _LowLevelTrasmissionObject As Socket)
        ' Baudrate, DataBits, ParitySettings and StopBitsSettings keep their default zero values.
        ' The factory's TCP branch does not read them.
        Me.TrasmissionTypeInfo = TrasmissionType.TCP_IP
        Me.ReadTimeOut = _ReadTimeOut
        Me.WriteTimeOut = _WriteTimeOut
        Me.LowLevelTrasmissionObject = _LowLevelTrasmissionObject
        Port = _Port
        IP = _IP
    End Sub


End Class

End Namespace
