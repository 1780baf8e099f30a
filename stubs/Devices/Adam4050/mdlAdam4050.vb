' Stands in for the ADAM-4050 digital I/O unit (address 01, ASCII protocol) on the AdamPortName
' line: the station's entry switch input and its gate and warning outputs.

''' <summary>
''' Answers the unit's ASCII commands at the far end of a pseudo-terminal line. Input bits come
''' from a file a tester edits; output changes go to a state file and a log.
''' </summary>
Module mdlAdam4050

    ''' <summary>Far end of the line (for example DIR/adam).</summary>
    Private m_strLinePath As String
    ''' <summary>Holds the input byte as two hex digits; read again on every $016.</summary>
    Private m_strInputsPath As String
    ''' <summary>Holds the current output byte as two hex digits.</summary>
    Private m_strOutputsPath As String
    ''' <summary>One line appended per output change.</summary>
    Private m_strOutputsLogPath As String
    ''' <summary>Current state of the eight outputs, bit n = channel n.</summary>
    Private m_bytOutputs As Byte = 0
    ''' <summary>Last input byte read successfully from the inputs file.</summary>
    Private m_bytInputs As Byte = &H7F
    Private m_objReader As FileStream
    Private m_objWriter As FileStream

    ''' <summary>
    ''' Arguments: the far end of the line, then the folder for the state files.
    ''' </summary>
    Function Main(ByVal strArgs() As String) As Integer
        Try
            If strArgs.Length < 2 Then
                Console.Error.WriteLine("usage: Adam4050.exe LINE DIR")
                Return 2
            End If
            m_strLinePath = strArgs(0)
            m_strInputsPath = Path.Combine(strArgs(1), "adam-inputs")
            m_strOutputsPath = Path.Combine(strArgs(1), "adam-outputs")
            m_strOutputsLogPath = Path.Combine(strArgs(1), "adam-outputs.log")

            If Not File.Exists(m_strInputsPath) Then
                File.WriteAllText(m_strInputsPath, m_bytInputs.ToString("X2") & vbLf)
            End If
            m_objReader = New FileStream(m_strLinePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            m_objWriter = New FileStream(m_strLinePath, FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
            WriteOutputs()
            Console.WriteLine("ADAM-4050 stand-in on " & m_strLinePath)
            Run()
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("Adam4050: " & ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Collects characters up to each CR and answers the command they make.
    ''' </summary>
    Private Sub Run()
        Dim bytBuffer(255) As Byte
        Dim intCount As Integer
        Dim objCommand As New StringBuilder()
        Do
            intCount = m_objReader.Read(bytBuffer, 0, bytBuffer.Length)
            If intCount <= 0 Then
                Threading.Thread.Sleep(50)
            End If
            For intIndex As Integer = 0 To intCount - 1
                If bytBuffer(intIndex) = 13 Then
                    Reply(Answer(objCommand.ToString()))
                    objCommand.Length = 0
                ElseIf bytBuffer(intIndex) <> 10 Then
                    objCommand.Append(ChrW(bytBuffer(intIndex)))
                End If
            Next
        Loop
    End Sub

    ''' <summary>
    ''' Returns the reply (without the CR) to one command.
    ''' </summary>
    Private Function Answer(ByVal strCommand As String) As String
        Dim intChannel As Integer
        Try
            If strCommand = "$016" Then
                ReadInputs()
                Return "!" & m_bytOutputs.ToString("X2") & m_bytInputs.ToString("X2") & "00"
            End If
            If strCommand.Length = 7 AndAlso strCommand.StartsWith("#011") Then
                intChannel = AscW(strCommand(4)) - AscW("0"c)
                If intChannel >= 0 AndAlso intChannel <= 7 Then
                    Select Case strCommand.Substring(5, 2)
                        Case "00"
                            SetOutput(intChannel, False)
                            Return ">"
                        Case "01"
                            SetOutput(intChannel, True)
                            Return ">"
                    End Select
                End If
            End If
        Catch ex As Exception
            Console.Error.WriteLine("Adam4050: " & ex.Message)
        End Try
        Return "?01"
    End Function

    ''' <summary>
    ''' Re-reads the inputs file; a missing or unreadable file keeps the last value.
    ''' </summary>
    Private Sub ReadInputs()
        Try
            m_bytInputs = Convert.ToByte(File.ReadAllText(m_strInputsPath).Trim(), 16)
        Catch ex As Exception
            Console.Error.WriteLine("Adam4050: inputs file: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets one output channel and records it when it changes.
    ''' </summary>
    Private Sub SetOutput(ByVal intChannel As Integer, ByVal blnOn As Boolean)
        Dim bytNew As Byte
        If blnOn Then
            bytNew = m_bytOutputs Or CByte(1 << intChannel)
        Else
            bytNew = m_bytOutputs And Not CByte(1 << intChannel)
        End If
        If bytNew = m_bytOutputs Then
            Return
        End If
        m_bytOutputs = bytNew
        WriteOutputs()
        Try
            File.AppendAllText(m_strOutputsLogPath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") &
                               " channel " & intChannel & IIf(blnOn, " on", " off") & vbLf)
        Catch ex As Exception
            Console.Error.WriteLine("Adam4050: outputs log: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the current output byte to the outputs file.
    ''' </summary>
    Private Sub WriteOutputs()
        Try
            File.WriteAllText(m_strOutputsPath, m_bytOutputs.ToString("X2") & vbLf)
        Catch ex As Exception
            Console.Error.WriteLine("Adam4050: outputs file: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends one reply followed by CR.
    ''' </summary>
    Private Sub Reply(ByVal strReply As String)
        Dim bytReply() As Byte = Encoding.ASCII.GetBytes(strReply & vbCr)
        Try
            m_objWriter.Write(bytReply, 0, bytReply.Length)
            m_objWriter.Flush()
        Catch ex As Exception
            Console.Error.WriteLine("Adam4050: reply: " & ex.Message)
        End Try
    End Sub

End Module
