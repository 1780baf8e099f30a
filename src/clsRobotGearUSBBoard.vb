' Drives a serial relay board by writing command bytes to one shared SerialPort. initialisePort
' builds and opens that port from global settings. DetectBoard scans the machine's port names and
' probes each one with a board-type query until a port answers. Each command method reopens the
' port through ConnectSerialPort, writes, reads a reply where one is expected, and closes the port
' again, so the port is open only during a call. initialisePort must have created the port before
' any other call.
Imports System.IO.Ports
Public Class clsRobotGearUSBBoard
    Public Enum Channels
        _All = 0
        _1 = 1
        _2 = 2
        _3 = 3
        _4 = 4
        _5 = 5
        _6 = 6
        _7 = 7
        _8 = 8
    End Enum
    'Output card
    Private Enum OutPut_On
        ''' <summary>
        ''' Each on code is 100 plus the channel number, with 100 meaning all channels; the off
        ''' codes below follow the same pattern starting at 110.
        ''' </summary>
        AllOn = 100 ' "d", &H64
        Channel1 = 101 ' "e", &H65
        Channel2 = 102 ' "f", &H66
        Channel3 = 103 ' "g", &H67
        Channel4 = 104 ' "h", &H68
        Channel5 = 105 ' "i", &H69
        Channel6 = 106 ' "j", &H6A
        Channel7 = 107 ' "k", &H6B
        Channel8 = 108 ' "l", &H6C
    End Enum
    
    Private Enum OutPut_Off
        AllOff = 110 ' "n", &H6E
        Channel1 = 111 ' "o", &H6F
        Channel2 = 112 ' "p", &H70
        Channel3 = 113 ' "q", &H71
        Channel4 = 114 ' "r", &H72
        Channel5 = 115 ' "s", &H73
        Channel6 = 116 ' "t", &H74
        Channel7 = 117 ' "u", &H75
        Channel8 = 118 ' "v", &H76
    End Enum
    Private Enum Input_
        Channel1 = 17 ' &H11
        Channel2 = 18 ' &H12
        Channel3 = 19 ' &H13
        Channel4 = 17
        Channel5 = 17
        Channel6 = 17
        Channel7 = 17
        Channel8 = 17
    End Enum
    Public Enum Status
        _On
        _Off
    End Enum
    ''' <summary>
    ''' Every method shares this one field, so only one port is in use at a time, and DetectBoard
    ''' rebuilds it for each candidate port.
    ''' </summary>
    Private Shared WithEvents commPort As SerialPort
    Friend Shared Sub initialisePort()
        commPort = New SerialPort()
        ' The 200 ms limit makes ReadByte in ReadInputChannel fail with a timeout instead of
        ' blocking when no board answers.
        commPort.ReadTimeout = 200
        commPort.WriteTimeout = 200
        commPort.PortName = g_strSerialPortName
        commPort.BaudRate = g_strSerialBaudRate
        commPort.DataBits = g_strSerialDatabit
        ' A value that matches no case leaves the SerialPort's default for that setting; the same
        ' holds for handshake and parity below.
        Select Case g_strSerialStopBit
            Case "1"
                commPort.StopBits = StopBits.One
            Case "2"
                commPort.StopBits = StopBits.Two
        End Select

        Select Case g_strSerialHandshake
            Case "None"
                commPort.Handshake = System.IO.Ports.Handshake.None
            Case "XOnXOff"
                commPort.Handshake = System.IO.Ports.Handshake.XOnXOff
            Case "Hardware"
                ' A "Hardware" setting maps to RTS/CTS flow control.
                commPort.Handshake = System.IO.Ports.Handshake.RequestToSend
        End Select

        Select Case g_strParity
            Case "None"
                commPort.Parity = System.IO.Ports.Parity.None
            Case "Odd"
                commPort.Parity = System.IO.Ports.Parity.Odd
            Case "Even"
                commPort.Parity = System.IO.Ports.Parity.Even
            Case "Mark"
                commPort.Parity = System.IO.Ports.Parity.Mark
            Case "Space"
                commPort.Parity = System.IO.Ports.Parity.Space
        End Select
        ' On a busy or missing port, opening throws; DetectBoard catches that and moves on to the
        ' next port.
        commPort.Open()
    End Sub
    ''' <summary>
    ''' The field still refers to the disposed port afterwards, so initialisePort must run again
    ''' before any further command.
    ''' </summary>
    Friend Shared Sub Dispose()
        commPort.Close()
        commPort.Dispose()
    End Sub
    ''' <summary>
    ''' Reopens the port that the previous command closed, and reports any failure to open as False
    ''' instead of throwing.
    ''' </summary>
    Private Shared Function ConnectSerialPort() As Boolean
        Try
            If Not commPort.IsOpen Then
                commPort.Open()
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True, with a board name in strBoardType, when some port answers the board-type query
    ''' with a nonzero code. With no ports at all, the loop does not run and the not-detected text
    ''' is returned. g_strSerialPortName is left at the last port tried, and the port is disposed on
    ''' every path.
    ''' </summary>
    Friend Shared Function DetectBoard(ByRef strBoardType As String) As Boolean
        Dim blnresult As Boolean = False
        Dim intBoardType As Integer = 0
        Dim Ports() As String = clsSerialPortConfigure.GetSerialPortNames()
        If Ports.Length = 1 Then
            g_strSerialPortName = Ports(0)
            If Not String.IsNullOrEmpty(g_strSerialPortName) Then
                Try
                    initialisePort()
                    intBoardType = GetBoardType()
                Catch ex As Exception
                    intBoardType = 0
                End Try
                Dispose()
            End If
        Else
            For I As Integer = 0 To Ports.Length - 1
                g_strSerialPortName = Ports(I)
                If Not String.IsNullOrEmpty(g_strSerialPortName) Then
                    ' A port that is busy or missing is passed over.
                    Try
                        initialisePort()
                        intBoardType = GetBoardType()
                    Catch ex As Exception
                        intBoardType = 0
                    End Try
                    Dispose()
                    ' Stops at the first port that answers, so that port's name stays in
                    ' g_strSerialPortName.
                    If intBoardType > 0 Then
                        Exit For
                    End If
                End If
            Next
        End If
        If intBoardType = 0 Then
            strBoardType = "No relay board detected..."
            blnresult = False
        Else
            ' For example, a reply character with code 13 gives "USB-OPTO-RLY816", and any other
            ' unlisted nonzero code is reported generically.
            Select Case intBoardType
                Case 12 : strBoardType = "USB-OPTO-RLY88"
                Case 13 : strBoardType = "USB-OPTO-RLY816"
                Case 15 : strBoardType = "USB-RLY16L"
                Case Else : strBoardType = "USB-Board"
            End Select
            blnresult = True
        End If
        Return blnresult
    End Function
    ''' <summary>
    ''' For example, channel _3 with blnIsOn True gives 103, and with False gives 113. A value
    ''' outside the enum falls through to the "Z" byte, which is the board-type query.
    ''' </summary>
    Private Shared Function GetCode(ByVal enChannel As Channels, ByVal blnIsOn As Boolean) As Byte()
        GetCode = New Byte() {Asc("Z")}
        If blnIsOn Then
            Select Case enChannel
                Case Channels._All : GetCode = New Byte() {CByte(OutPut_On.AllOn)}
                Case Channels._1 : GetCode = New Byte() {CByte(OutPut_On.Channel1)}
                Case Channels._2 : GetCode = New Byte() {CByte(OutPut_On.Channel2)}
                Case Channels._3 : GetCode = New Byte() {CByte(OutPut_On.Channel3)}
                Case Channels._4 : GetCode = New Byte() {CByte(OutPut_On.Channel4)}
                Case Channels._5 : GetCode = New Byte() {CByte(OutPut_On.Channel5)}
                Case Channels._6 : GetCode = New Byte() {CByte(OutPut_On.Channel6)}
                Case Channels._7 : GetCode = New Byte() {CByte(OutPut_On.Channel7)}
                Case Channels._8 : GetCode = New Byte() {CByte(OutPut_On.Channel8)}
            End Select
        Else
            Select Case enChannel
                Case Channels._All : GetCode = New Byte() {CByte(OutPut_Off.AllOff)}
                Case Channels._1 : GetCode = New Byte() {CByte(OutPut_Off.Channel1)}
                Case Channels._2 : GetCode = New Byte() {CByte(OutPut_Off.Channel2)}
                Case Channels._3 : GetCode = New Byte() {CByte(OutPut_Off.Channel3)}
                Case Channels._4 : GetCode = New Byte() {CByte(OutPut_Off.Channel4)}
                Case Channels._5 : GetCode = New Byte() {CByte(OutPut_Off.Channel5)}
                Case Channels._6 : GetCode = New Byte() {CByte(OutPut_Off.Channel6)}
                Case Channels._7 : GetCode = New Byte() {CByte(OutPut_Off.Channel7)}
                Case Channels._8 : GetCode = New Byte() {CByte(OutPut_Off.Channel8)}
            End Select
        End If
    End Function
    ''' <summary>
    ''' Sends "]" with a 100 ms wait on each side of the write, then returns the code of the first
    ''' character received. An empty reply makes Asc throw, which leaves the result at -1.
    ''' </summary>
    Friend Shared Function CheckPower() As Integer
        Dim bytCommand() As Byte = {Asc("]")}
        CheckPower = -1
        Dim strResult As String = ""
        Try
            If ConnectSerialPort() Then
                System.Threading.Thread.Sleep(100)
                commPort.Write(bytCommand, 0, 1)
                System.Threading.Thread.Sleep(100)
                strResult = commPort.ReadExisting

            End If
            commPort.Close()
            strResult = Asc(strResult)
            CheckPower = strResult
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Works like CheckPower but sends "Z", and the reply's character code is converted back to
    ''' Integer on return. No reply, or any other error, gives 0, which DetectBoard treats as no
    ''' board.
    ''' </summary>
    Friend Shared Function GetBoardType() As Integer
        Dim bytCommand() As Byte = {Asc("Z")}
        Dim strResult As String = ""
        Try
            If ConnectSerialPort() Then
                System.Threading.Thread.Sleep(100)
                commPort.Write(bytCommand, 0, 1)
                System.Threading.Thread.Sleep(100)
                strResult = commPort.ReadExisting
            End If
            commPort.Close()
            strResult = Asc(strResult)
        Catch ex As Exception
            strResult = "0"
        End Try
        Return strResult
    End Function
    ''' <summary>
    ''' The Int32 result is built from Boolean values, so success returns -1 (True) and failure
    ''' returns 0 (False), not 1. The message loop is pumped around the write instead of sleeping,
    ''' and no reply is read.
    ''' </summary>
    Public Shared Function Relays(ByVal enChannel As Channels, ByVal enStatus As Status) As Int32
        Dim bytCommand() As Byte = {Asc("Z")}
        Relays = False
        Try
            Select Case enStatus
                Case clsRobotGearUSBBoard.Status._On : bytCommand = GetCode(enChannel, True)
                Case clsRobotGearUSBBoard.Status._Off : bytCommand = GetCode(enChannel, False)
            End Select
            If ConnectSerialPort() Then
                Application.DoEvents()
                commPort.Write(bytCommand, 0, 1)
                Application.DoEvents()
                Relays = True
            End If
            commPort.Close()
        Catch ex As Exception
            Relays = False
        End Try
    End Function
    ''' <summary>
    ''' Sends "\" followed by intChannels as a single byte, with the same -1 or 0 result as the
    ''' other overload. A value outside 0 to 255 overflows the Byte assignment, which is caught and
    ''' reported as 0.
    ''' </summary>
    Public Shared Function Relays(ByVal intChannels As Integer) As Int32
        Dim bytCommand() As Byte = {0, 0}
        Relays = False
        Try
            bytCommand(0) = Asc("\")
            bytCommand(1) = intChannels
            If ConnectSerialPort() Then
                Application.DoEvents()
                commPort.Write(bytCommand, 0, 2)
                Application.DoEvents()
                Relays = True
            End If
            commPort.Close()
        Catch ex As Exception
            Relays = False
        End Try
    End Function
    Private Shared Function GetInputCode(ByVal enChannel As Channels) As Byte()
        ' Channels 1 to 3 come from Input_, channels 4 to 8 are the literals 20 to 24, and _All is
        ' 25; the initial {0} is returned only for values outside the enum.
        GetInputCode = New Byte() {0}
        Select Case enChannel
            Case Channels._1 : GetInputCode = New Byte() {CByte(Input_.Channel1)}
            Case Channels._2 : GetInputCode = New Byte() {CByte(Input_.Channel2)}
            Case Channels._3 : GetInputCode = New Byte() {CByte(Input_.Channel3)}
            Case Channels._4 : GetInputCode = New Byte() {20}
            Case Channels._5 : GetInputCode = New Byte() {21}
            Case Channels._6 : GetInputCode = New Byte() {22}
            Case Channels._7 : GetInputCode = New Byte() {23}
            Case Channels._8 : GetInputCode = New Byte() {24}
            Case Channels._All : GetInputCode = New Byte() {25}
        End Select
    End Function
    ''' <summary>
    ''' Writes the query byte, then waits for one reply byte, which goes into bytResult. If no byte
    ''' arrives within the 200 ms ReadTimeout, ReadByte throws and the result is False. If the port
    ''' cannot be opened, the function returns its default False and bytResult is left unchanged.
    ''' </summary>
    Public Shared Function ReadInputChannel(ByVal enChannel As Channels, ByRef bytResult As Byte) As Boolean
        Dim bytCommand() As Byte = {0}
        Try
            If ConnectSerialPort() Then
                Application.DoEvents()
                bytCommand = GetInputCode(enChannel)
                commPort.Write(bytCommand, 0, 1)
                Application.DoEvents()
                bytResult = commPort.ReadByte
                ReadInputChannel = True
            End If
            commPort.Close()
        Catch ex As Exception
            ReadInputChannel = False
        End Try
    End Function
End Class
