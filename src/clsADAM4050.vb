Namespace ADAM4050

    ''' <summary>
    ''' Driver for the ADAM-4050 digital I/O module on g_strAdamPortName, at the module's factory
    ''' defaults: address 01, 9600 baud, 8 data bits, no parity, one stop bit. Commands are ASCII
    ''' and end in a carriage return. No reply, or the module's refusal "?01", raises an exception.
    ''' </summary>
    Public Class clsADAM4050

        Private Const m_strAddress As String = "01"
        Private m_objPort As IO.Ports.SerialPort
        Private m_blnDispose As Boolean

        ''' <summary>
        ''' True after ClosePort has released the port, until InitialiseAdam4050 makes a new one.
        ''' </summary>
        Public ReadOnly Property isDispose() As Boolean
            Get
                Return m_blnDispose
            End Get
        End Property

        ''' <summary>
        ''' Opens the port, making a new one when there is none or the last one was released.
        ''' </summary>
        Public Sub InitialiseAdam4050()
            If m_objPort Is Nothing Then
                m_objPort = New IO.Ports.SerialPort(g_strAdamPortName, 9600, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
                m_objPort.ReadTimeout = 1000
                m_objPort.WriteTimeout = 1000
                m_blnDispose = False
            End If
            If m_objPort.IsOpen = False Then
                m_objPort.Open()
            End If
        End Sub

        ''' <summary>
        ''' Reads the I/O status with $016 and returns the input bit of intChannel, True when set.
        ''' The reply is "!" + the output byte + the input byte, in hex, + "00".
        ''' </summary>
        Public Function ReadIO(ByVal intChannel As Integer) As Boolean
            Dim strReply As String = SendCommand("$" & m_strAddress & "6")
            If strReply.StartsWith("!") = False OrElse strReply.Length < 5 Then
                Throw New ApplicationException("clsADAM4050.ReadIO: unexpected reply """ & strReply & """")
            End If
            Dim intInputs As Integer = Convert.ToInt32(strReply.Substring(3, 2), 16)
            Return ((intInputs >> intChannel) And 1) = 1
        End Function

        ''' <summary>
        ''' Sets output intChannel on (True) or off (False) with #011cDD; the module answers ">".
        ''' </summary>
        Public Sub SendIO(ByVal intChannel As Integer, ByVal blnValue As Boolean)
            Dim strReply As String = SendCommand("#" & m_strAddress & "1" & intChannel & IIf(blnValue, "01", "00"))
            If strReply.StartsWith(">") = False Then
                Throw New ApplicationException("clsADAM4050.SendIO: unexpected reply """ & strReply & """")
            End If
        End Sub

        ''' <summary>
        ''' Closes and disposes the port. isDispose is True from here on.
        ''' </summary>
        Public Sub ClosePort()
            If m_objPort IsNot Nothing Then
                If m_objPort.IsOpen = True Then
                    m_objPort.Close()
                End If
                m_objPort.Dispose()
                m_objPort = Nothing
            End If
            m_blnDispose = True
        End Sub

        ''' <summary>
        ''' Sends one command and returns the reply without its carriage return. A missing reply
        ''' throws a TimeoutException and a refusal an ApplicationException.
        ''' </summary>
        Private Function SendCommand(ByVal strCommand As String) As String
            If m_objPort Is Nothing OrElse m_objPort.IsOpen = False Then
                Throw New InvalidOperationException("clsADAM4050: the port " & g_strAdamPortName & " is not open")
            End If
            m_objPort.DiscardInBuffer()
            m_objPort.Write(strCommand & vbCr)
            Dim strReply As String = m_objPort.ReadTo(vbCr)
            If strReply.StartsWith("?") = True Then
                Throw New ApplicationException("clsADAM4050: the module refused """ & strCommand & """ with """ & strReply & """")
            End If
            Return strReply
        End Function

    End Class

End Namespace
