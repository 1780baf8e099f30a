' Stand-in for the SerialNET serial port that SynoLio's main form reads RFiD tags with: Port with
' its settings, Enabled, the OnRead event and Dispose, and the Parity and StopBits enums. It works
' on System.IO.Ports.SerialPort and reads on a background thread of its own, because Mono never
' raises SerialPort.DataReceived.

Namespace SerialNET

    ''' <summary>
    ''' Parity bit of each character.
    ''' </summary>
    Public Enum Parity
        ''' <summary>No parity bit.</summary>
        None
        ''' <summary>Odd parity.</summary>
        Odd
        ''' <summary>Even parity.</summary>
        Even
        ''' <summary>Parity bit always 1.</summary>
        Mark
        ''' <summary>Parity bit always 0.</summary>
        Space
    End Enum

    ''' <summary>
    ''' Number of stop bits after each character.
    ''' </summary>
    Public Enum StopBits
        ''' <summary>One stop bit.</summary>
        One
        ''' <summary>Two stop bits.</summary>
        Two
    End Enum

    ''' <summary>
    ''' A serial port that raises OnRead with each message it receives. A message is the text up to
    ''' EndTrigger, without it; when StartTrigger is set, only the text after it. Enabled = True
    ''' opens port "COM" &amp; ComPort and starts reading; OnRead is raised on the port's own
    ''' background thread.
    ''' </summary>
    Public Class Port
        Implements IDisposable

        ''' <summary>How long one read waits for data, in ms, before it looks whether to stop.</summary>
        Private Const m_intReadTimeout As Integer = 100

        Private m_intComPort As Integer = 1
        Private m_intBaudRate As Integer = 9600
        Private m_intByteSize As Integer = 8
        Private m_objParity As Parity = Parity.None
        Private m_objStopBits As StopBits = StopBits.One
        Private m_strStartTrigger As String = ""
        Private m_chrEndTrigger As Char = Convert.ToChar(13)
        Private m_objSerialPort As SerialPort
        Private m_objReadThread As Thread
        Private m_blnStopReading As Boolean

        ''' <summary>
        ''' Raised with each message received, on the port's background reading thread. Enabled =
        ''' False waits for a handler that is running to return.
        ''' </summary>
        ''' <param name="strData">The message, without its start and end triggers.</param>
        Public Event OnRead(ByVal strData As String)

        ''' <summary>
        ''' Number of the port: 3 opens "COM3".
        ''' </summary>
        Public Property ComPort As Integer
            Get
                Return m_intComPort
            End Get
            Set(ByVal value As Integer)
                m_intComPort = value
            End Set
        End Property

        ''' <summary>
        ''' Speed in bits per second.
        ''' </summary>
        Public Property BaudRate As Integer
            Get
                Return m_intBaudRate
            End Get
            Set(ByVal value As Integer)
                m_intBaudRate = value
            End Set
        End Property

        ''' <summary>
        ''' Data bits per character.
        ''' </summary>
        Public Property ByteSize As Integer
            Get
                Return m_intByteSize
            End Get
            Set(ByVal value As Integer)
                m_intByteSize = value
            End Set
        End Property

        ''' <summary>
        ''' Parity bit of each character.
        ''' </summary>
        Public Property Parity As Parity
            Get
                Return m_objParity
            End Get
            Set(ByVal value As Parity)
                m_objParity = value
            End Set
        End Property

        ''' <summary>
        ''' Stop bits after each character.
        ''' </summary>
        Public Property StopBits As StopBits
            Get
                Return m_objStopBits
            End Get
            Set(ByVal value As StopBits)
                m_objStopBits = value
            End Set
        End Property

        ''' <summary>
        ''' Text that starts a message. When it is set, only the text after its last occurrence is
        ''' passed on, and a message without it is dropped. Empty or Nothing: the whole text.
        ''' </summary>
        Public Property StartTrigger As String
            Get
                Return m_strStartTrigger
            End Get
            Set(ByVal value As String)
                m_strStartTrigger = value
            End Set
        End Property

        ''' <summary>
        ''' Character that ends a message, for example a carriage return.
        ''' </summary>
        Public Property EndTrigger As Char
            Get
                Return m_chrEndTrigger
            End Get
            Set(ByVal value As Char)
                m_chrEndTrigger = value
            End Set
        End Property

        ''' <summary>
        ''' True from a successful Enabled = True until Enabled = False or Dispose, even if the port
        ''' failed meanwhile and reading stopped. Setting True checks the licence, opens the port with
        ''' the current settings and starts the reading thread; it throws when the licence is refused
        ''' or the port cannot be opened. Setting False stops the thread and closes the port.
        ''' </summary>
        Public Property Enabled As Boolean
            Get
                Return m_objReadThread IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    Call StartReading()
                Else
                    Call StopReading()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stops reading and releases the port.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Call StopReading()
        End Sub

        ''' <summary>
        ''' Opens the port and starts the reading thread, unless it is already running.
        ''' </summary>
        Private Sub StartReading()
            If m_objReadThread IsNot Nothing Then
                Return
            End If

            License.CheckLicence(Me)

            Dim objSerialPort As New SerialPort("COM" & m_intComPort, m_intBaudRate, ToPortParity(m_objParity), m_intByteSize, ToPortStopBits(m_objStopBits))
            objSerialPort.ReadTimeout = m_intReadTimeout
            Try
                objSerialPort.Open()
            Catch
                objSerialPort.Dispose()
                Throw
            End Try

            m_objSerialPort = objSerialPort
            Volatile.Write(m_blnStopReading, False)
            ' The triggers are taken now, so that the thread never reads a setting while it changes.
            Dim strStartTrigger As String = m_strStartTrigger
            Dim chrEndTrigger As Char = m_chrEndTrigger
            m_objReadThread = New Thread(Sub() ReadLoop(objSerialPort, strStartTrigger, chrEndTrigger))
            m_objReadThread.IsBackground = True
            m_objReadThread.Name = "SerialNET COM" & m_intComPort
            m_objReadThread.Start()
        End Sub

        ''' <summary>
        ''' Stops the reading thread, waiting for it unless it is the caller, and closes the port.
        ''' </summary>
        Private Sub StopReading()
            If m_objReadThread Is Nothing Then
                Return
            End If

            Volatile.Write(m_blnStopReading, True)
            If m_objReadThread IsNot Thread.CurrentThread Then
                m_objReadThread.Join()
            End If
            m_objReadThread = Nothing

            m_objSerialPort.Close()
            m_objSerialPort.Dispose()
            m_objSerialPort = Nothing
        End Sub

        ''' <summary>
        ''' Body of the reading thread: reads characters until told to stop or until the port
        ''' fails, and raises OnRead at each end trigger.
        ''' </summary>
        ''' <param name="objSerialPort">The open port.</param>
        ''' <param name="strStartTrigger">The start trigger, or empty.</param>
        ''' <param name="chrEndTrigger">The end trigger.</param>
        Private Sub ReadLoop(ByVal objSerialPort As SerialPort, ByVal strStartTrigger As String, ByVal chrEndTrigger As Char)
            Dim bytBuffer(255) As Byte
            Dim objMessage As New StringBuilder

            Do Until Volatile.Read(m_blnStopReading)
                Dim intCount As Integer
                Try
                    intCount = objSerialPort.Read(bytBuffer, 0, bytBuffer.Length)
                Catch ex As TimeoutException
                    intCount = 0
                Catch ex As Exception
                    ' The port was closed or lost; nothing more can be read from it.
                    Exit Do
                End Try

                For Each chrData As Char In objSerialPort.Encoding.GetChars(bytBuffer, 0, intCount)
                    If chrData = chrEndTrigger Then
                        Call RaiseMessage(objMessage.ToString(), strStartTrigger)
                        objMessage.Length = 0
                    Else
                        objMessage.Append(chrData)
                    End If
                Next
            Loop
        End Sub

        ''' <summary>
        ''' Raises OnRead with strMessage, cut to the text after strStartTrigger when that is set.
        ''' Empty messages, messages without the start trigger and messages after a stop are dropped.
        ''' An exception from a handler is written to the trace, so that reading goes on.
        ''' </summary>
        Private Sub RaiseMessage(ByVal strMessage As String, ByVal strStartTrigger As String)
            If Not String.IsNullOrEmpty(strStartTrigger) Then
                Dim intStart As Integer = strMessage.LastIndexOf(strStartTrigger, StringComparison.Ordinal)
                If intStart < 0 Then
                    Return
                End If
                strMessage = strMessage.Substring(intStart + strStartTrigger.Length)
            End If

            If strMessage.Length = 0 OrElse Volatile.Read(m_blnStopReading) Then
                Return
            End If

            Try
                RaiseEvent OnRead(strMessage)
            Catch ex As Exception
                Trace.WriteLine("SerialNET OnRead handler failed: " & ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' The System.IO.Ports value for objParity.
        ''' </summary>
        Private Shared Function ToPortParity(ByVal objParity As Parity) As System.IO.Ports.Parity
            Select Case objParity
                Case Parity.Odd
                    Return System.IO.Ports.Parity.Odd
                Case Parity.Even
                    Return System.IO.Ports.Parity.Even
                Case Parity.Mark
                    Return System.IO.Ports.Parity.Mark
                Case Parity.Space
                    Return System.IO.Ports.Parity.Space
                Case Else
                    Return System.IO.Ports.Parity.None
            End Select
        End Function

        ''' <summary>
        ''' The System.IO.Ports value for objStopBits.
        ''' </summary>
        Private Shared Function ToPortStopBits(ByVal objStopBits As StopBits) As System.IO.Ports.StopBits
            If objStopBits = StopBits.Two Then
                Return System.IO.Ports.StopBits.Two
            End If
            Return System.IO.Ports.StopBits.One
        End Function

    End Class

End Namespace
