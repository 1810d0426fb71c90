' Turns a TrasmissionInfo into a concrete TrasmissionProtocol: a SerialPortClass for RS232 or a
' SocketTCP_IPClass for TCP_IP. It passes along any SerialPort or Socket already held by the info,
' then copies the close-after-send flag onto the result.
#If Not WindowsCE Then
Imports System.IO.Ports
#End If
Imports System.Net.Sockets


Namespace Nordatix.MiniFramework.Trasmission.Protocol.Trasmission


Public Class TrasmissionFactory

    ''' <summary>
    ''' restituisce una istanza della classe TrasmissionProtocol in base al variabile TrasmissionInfo passata
    ''' </summary>
    Public Shared Function GetTrasmissionObject(ByVal TxInfo As TrasmissionInfo) As TrasmissionProtocol
        ' Default result: if the transmission type matches neither case, a plain
        ' TrasmissionProtocol is returned.
        Dim TrasmissionObj As TrasmissionProtocol = New TrasmissionProtocol()
        Dim LowLevelTrasmissionObj As SerialPort = Nothing
        Dim LowLevelTrasmissionSocket As System.Net.Sockets.Socket = Nothing

        Select Case TxInfo.TrasmissionTypeInfo

            Case TrasmissionType.RS232
                ' The info's getter prefers a stored Socket over a SerialPort. If it returns
                ' anything other than a SerialPort, the variable stays Nothing and the serial
                ' class gets no port.
                If TxInfo.LowLevelTrasmissionObject Is Nothing Then  'se cè lo converte altrimenti lo metto a nothing
                    LowLevelTrasmissionObj = Nothing
                ElseIf TypeOf TxInfo.LowLevelTrasmissionObject Is System.IO.Ports.SerialPort Then
                    LowLevelTrasmissionObj = DirectCast(TxInfo.LowLevelTrasmissionObject, System.IO.Ports.SerialPort)
                End If
                TrasmissionObj = New SerialPortClass(TxInfo.Port, TxInfo.Baudrate, TxInfo.DataBits, TxInfo.ParitySettings, _
                TxInfo.StopBitsSettings, TxInfo.ReadTimeOut, TxInfo.WriteTimeOut, LowLevelTrasmissionObj)
            Case TrasmissionType.TCP_IP
                ' Any non-Socket object, such as a SerialPort, leaves the socket Nothing.
                If TxInfo.LowLevelTrasmissionObject Is Nothing Then 'se cè lo converte altrimenti lo metto a nothing
                    LowLevelTrasmissionSocket = Nothing
                ElseIf TypeOf TxInfo.LowLevelTrasmissionObject Is System.Net.Sockets.Socket Then
                    LowLevelTrasmissionSocket = DirectCast(TxInfo.LowLevelTrasmissionObject, System.Net.Sockets.Socket)
                End If
                TrasmissionObj = New SocketTCP_IPClass(TxInfo.Port, TxInfo.IP, TxInfo.ReadTimeOut, TxInfo.WriteTimeOut, LowLevelTrasmissionSocket)

        End Select

        ' Set after the Select so that every branch, including the default object, receives the
        ' flag.
        TrasmissionObj.CloseConnectionAfterSend = TxInfo.CloseConnectionAfterSend

        Return TrasmissionObj

    End Function

End Class

End Namespace
