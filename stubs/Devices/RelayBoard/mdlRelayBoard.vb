' Stands in for the Robot Electronics USB relay board (USB-OPTO-RLY88 style, eight relays and
' eight inputs) driven by clsRobotGearUSBBoard over its virtual serial line.

''' <summary>
''' Answers the board's single-byte commands at the far end of a pseudo-terminal line from its
''' own relay and input state. Inputs come from a file a tester edits; relay changes go to a
''' state file and a log.
''' </summary>
Module mdlRelayBoard

    ''' <summary>Module id sent for 'Z' (12 = USB-OPTO-RLY88).</summary>
    Private Const MODULE_ID As Byte = 12
    ''' <summary>Software version sent for 'Z'.</summary>
    Private Const SOFTWARE_VERSION As Byte = 1
    ''' <summary>Byte sent for ']' (relay power present).</summary>
    Private Const POWER_STATE As Byte = 1

    ''' <summary>Holds the input byte as two hex digits; read again on every input read.</summary>
    Private m_strInputsPath As String
    ''' <summary>Holds the current relay byte as two hex digits.</summary>
    Private m_strOutputsPath As String
    ''' <summary>One line appended per relay change.</summary>
    Private m_strOutputsLogPath As String
    ''' <summary>Relay states, bit n-1 = relay n.</summary>
    Private m_bytRelays As Byte = 0
    ''' <summary>Last input byte read successfully, bit n-1 = input n.</summary>
    Private m_bytInputs As Byte = 0
    ''' <summary>True after '\' until its state byte arrives.</summary>
    Private m_blnAwaitStateByte As Boolean = False
    Private m_objReader As FileStream
    Private m_objWriter As FileStream

    ''' <summary>
    ''' Arguments: the far end of the line, then the folder for the state files.
    ''' </summary>
    Function Main(ByVal strArgs() As String) As Integer
        Try
            If strArgs.Length < 2 Then
                Console.Error.WriteLine("usage: RelayBoard.exe LINE DIR")
                Return 2
            End If
            m_strInputsPath = Path.Combine(strArgs(1), "relay-inputs")
            m_strOutputsPath = Path.Combine(strArgs(1), "relay-outputs")
            m_strOutputsLogPath = Path.Combine(strArgs(1), "relay-outputs.log")

            If Not File.Exists(m_strInputsPath) Then
                File.WriteAllText(m_strInputsPath, m_bytInputs.ToString("X2") & vbLf)
            End If
            m_objReader = New FileStream(strArgs(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            m_objWriter = New FileStream(strArgs(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
            WriteRelays()
            Console.WriteLine("Relay board stand-in on " & strArgs(0))
            Run()
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("RelayBoard: " & ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Handles each byte that arrives as one command.
    ''' </summary>
    Private Sub Run()
        Dim bytBuffer(255) As Byte
        Dim intCount As Integer
        Do
            intCount = m_objReader.Read(bytBuffer, 0, bytBuffer.Length)
            If intCount <= 0 Then
                Threading.Thread.Sleep(50)
            End If
            For intIndex As Integer = 0 To intCount - 1
                Try
                    Handle(bytBuffer(intIndex))
                Catch ex As Exception
                    Console.Error.WriteLine("RelayBoard: " & ex.Message)
                End Try
            Next
        Loop
    End Sub

    ''' <summary>
    ''' Carries out one command byte; unknown bytes are ignored.
    ''' </summary>
    Private Sub Handle(ByVal bytCommand As Byte)
        If m_blnAwaitStateByte Then
            m_blnAwaitStateByte = False
            SetRelays(bytCommand)
            Return
        End If
        Select Case bytCommand
            Case &H5A ' Z
                Reply(New Byte() {MODULE_ID, SOFTWARE_VERSION})
            Case 100 ' d
                SetRelays(&HFF)
            Case 101 To 108 ' e..l
                SetRelays(m_bytRelays Or CByte(1 << (bytCommand - 101)))
            Case 110 ' n
                SetRelays(0)
            Case 111 To 118 ' o..v
                SetRelays(m_bytRelays And Not CByte(1 << (bytCommand - 111)))
            Case &H5C ' \
                m_blnAwaitStateByte = True
            Case &H5B ' [
                Reply(New Byte() {m_bytRelays})
            Case &H5D ' ]
                Reply(New Byte() {POWER_STATE})
            Case &H11 To &H18
                ReadInputs()
                Reply(New Byte() {CByte((m_bytInputs >> (bytCommand - &H11)) And 1)})
            Case &H19
                ReadInputs()
                Reply(New Byte() {m_bytInputs})
        End Select
    End Sub

    ''' <summary>
    ''' Re-reads the inputs file; a missing or unreadable file keeps the last value.
    ''' </summary>
    Private Sub ReadInputs()
        Try
            m_bytInputs = Convert.ToByte(File.ReadAllText(m_strInputsPath).Trim(), 16)
        Catch ex As Exception
            Console.Error.WriteLine("RelayBoard: inputs file: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets all relays at once and records each relay that changed.
    ''' </summary>
    Private Sub SetRelays(ByVal bytNew As Byte)
        Dim strLines As String = ""
        Dim strTime As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff")
        For intRelay As Integer = 1 To 8
            Dim bytMask As Byte = CByte(1 << (intRelay - 1))
            If (bytNew And bytMask) <> (m_bytRelays And bytMask) Then
                strLines &= strTime & " relay " & intRelay & IIf((bytNew And bytMask) <> 0, " on", " off") & vbLf
            End If
        Next
        If strLines = "" Then
            Return
        End If
        m_bytRelays = bytNew
        WriteRelays()
        Try
            File.AppendAllText(m_strOutputsLogPath, strLines)
        Catch ex As Exception
            Console.Error.WriteLine("RelayBoard: outputs log: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the current relay byte to the outputs file.
    ''' </summary>
    Private Sub WriteRelays()
        Try
            File.WriteAllText(m_strOutputsPath, m_bytRelays.ToString("X2") & vbLf)
        Catch ex As Exception
            Console.Error.WriteLine("RelayBoard: outputs file: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends reply bytes down the line.
    ''' </summary>
    Private Sub Reply(ByVal bytReply() As Byte)
        Try
            m_objWriter.Write(bytReply, 0, bytReply.Length)
            m_objWriter.Flush()
        Catch ex As Exception
            Console.Error.WriteLine("RelayBoard: reply: " & ex.Message)
        End Try
    End Sub

End Module
