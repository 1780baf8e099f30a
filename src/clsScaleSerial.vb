' Reads a scale over a serial port and passes each chunk of received text to listeners through the
' SerialData event. Initialise must run before Open. It turns the global header and terminator
' settings from comma-separated character codes into actual characters, and it copies the global
' port settings onto the SerialPort. Incoming data is read on the port's event thread, raised as
' SerialData, and then the buffers are cleared. Close and Dispose release the port.
Imports System.Threading
Imports System.IO.Ports

Public Class clsScaleSerial

    'Raise an event SerialData to the connected frms
    Public Event SerialData(ByVal strSerialData As String)

    'Declare the global variables to be used within this class here
    Private m_strScaleType As String

    Private WithEvents CommPort As New SerialPort

    Public Sub New(ByVal strScaleType As String)

        m_strScaleType = strScaleType

    End Sub

    Public Sub Close()

        If CommPort.IsOpen = True Then
            CommPort.DiscardInBuffer()
            CommPort.DiscardOutBuffer()
            CommPort.Close()
        End If

    End Sub

    Public Sub ClearBuffer()

        CommPort.DiscardInBuffer()
        CommPort.DiscardOutBuffer()

    End Sub

    Public Sub Initialise()

        Dim strAry() As String
        Dim strAry2() As String

        Dim intCounter As Integer

        Try
            'Initialise the Scale Header and terminator here

            Dim strTempHeader As String = g_strSerialScaleHeader
            ' The global is rewritten in place with the decoded characters. A second call to
            ' Initialise would therefore parse the decoded text, not the code list.
            g_strSerialScaleHeader = ""

            strAry = Split(strTempHeader, ",")

            For intCounter = 0 To strAry.Length - 1

                ' An empty setting means no header.
                If strAry(intCounter) = "" Then Continue For
                If String.IsNullOrEmpty(g_strSerialScaleHeader) = True Then
                    ' Each entry is a character code, so a setting of "2,3" gives Chr(2) & Chr(3).
                    g_strSerialScaleHeader = Chr(strAry(intCounter))
                Else
                    g_strSerialScaleHeader = g_strSerialScaleHeader & Chr(strAry(intCounter))
                End If

            Next

            ' A failure while decoding the header jumps to the Catch, so the terminator is left
            ' undecoded.
            Dim strTempTerminator As String = g_strSerialScaleTerminator
            g_strSerialScaleTerminator = ""

            strAry2 = Split(strTempTerminator, ",")

            For intCounter = 0 To strAry2.Length - 1

                If String.IsNullOrEmpty(g_strSerialScaleTerminator) = True Then
                    g_strSerialScaleTerminator = Chr(strAry2(intCounter))
                Else
                    g_strSerialScaleTerminator = g_strSerialScaleTerminator & Chr(strAry2(intCounter))
                End If

            Next

        Catch ex As Exception

        End Try

        Try

            ' Settings are applied in order inside one Try, so a bad value leaves every later
            ' setting at its previous value.
            CommPort.PortName = g_strSerialPortName
            CommPort.BaudRate = g_strSerialBaud
            CommPort.DataBits = g_strSerialDatabits

            Select Case LCase(g_strSerialParity)
                Case "none"
                    CommPort.Parity = IO.Ports.Parity.None
                Case "even"
                    CommPort.Parity = IO.Ports.Parity.Even
                Case "mark"
                    CommPort.Parity = IO.Ports.Parity.Mark
                Case "odd"
                    CommPort.Parity = IO.Ports.Parity.Odd
                Case "space"
                    CommPort.Parity = IO.Ports.Parity.Space
                ' Any unrecognised parity text falls back to None.
                Case Else
                    CommPort.Parity = IO.Ports.Parity.None
            End Select

            ' The number is converted to the StopBits enum value.
            CommPort.StopBits = CInt(g_strSerialStopBits)
            CommPort.ReadTimeout = CInt(g_strSerialTimeOut)
            CommPort.WriteTimeout = CInt(g_strSerialTimeOut)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reports failure as False rather than throwing, so callers must check the result.
    ''' </summary>
    Public Function Open() As Boolean

        Try
            CommPort.Open()
            Open = True
        Catch ex As Exception
            Open = False
        End Try

    End Function

    Private Sub CommPort_DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs) Handles CommPort.DataReceived

        Try

            Dim strData As String

            ' The 20 ms pause lets more bytes of a reading arrive, so one ReadExisting gets more
            ' of the message.
            Thread.Sleep(20)
            strData = CommPort.ReadExisting()

            RaiseEvent SerialData(strData)
            ' Anything that arrived while the SerialData handlers ran is discarded here.
            CommPort.DiscardInBuffer()
            CommPort.DiscardOutBuffer()

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Unlike Close, this skips discarding the buffers and releases the SerialPort itself.
    ''' </summary>
    Public Sub Dispose()

        If CommPort.IsOpen = True Then
            CommPort.Close()
        End If

        CommPort.Dispose()

    End Sub

End Class
