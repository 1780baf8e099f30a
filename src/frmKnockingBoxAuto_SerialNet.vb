' Runs the whole cycle on the form's UI thread: a one-shot start timer calls MainCycle over and
' over until the form closes. Each cycle polls the switch input on m_objAdam4050, closes the gate,
' enables the serial reader and waits until the OnRead handler leaves a tag in m_strRFiDData or
' the timeout timer marks the cycle as a new serial number. The tag is then looked up in the
' exception and testing tables, a warning and dialog are shown when an action exists, a record is
' inserted, the gate reopens and the grid is refreshed. Thread.Sleep is paired with
' Application.DoEvents so timer ticks, button clicks and FormClosing run inside these loops.
' FormClosing sets m_blnExitMain, and every loop checks it to stop.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports SynoLio.ADAM4050
Imports SerialNET

Public Class frmKnockingBoxAuto_SerialNet

    ''' <summary>
    ''' Ends whichever wait loop MainCycle is in; set by the loops themselves and by the timeout
    ''' tick.
    ''' </summary>
    Private m_blnExit As Boolean
    ''' <summary>
    ''' Set True only by FormClosing and reset by the start tick; each loop in MainCycle and the
    ''' loop in m_tmrStart_Tick checks it.
    ''' </summary>
    Private m_blnExitMain As Boolean
    ''' <summary>
    ''' Interval is set in Load from g_strTimeOut seconds; it runs only between switch detection and
    ''' the arrival of a tag.
    ''' </summary>
    Private WithEvents m_tmrTimeout As New Timer
    ''' <summary>
    ''' Fires once, 100 ms after Load, so the blocking cycle starts after the form has been shown.
    ''' </summary>
    Private WithEvents m_tmrStart As New Timer
    Private m_blnRFiDDataBuffer As Boolean
    Private m_strSex As String = ""

    ''' <summary>
    ''' True when the timeout ended the tag wait; MainCycle then issues a number from
    ''' RFiDSerialNumber, and SaveKnockingBoxData skips the exception lookups.
    ''' </summary>
    Private m_blnNewSerial As Boolean

    ''' <summary>
    ''' Handoff from SerialRFIDTag_OnRead to the tag wait loop; the loop takes the value and clears
    ''' it, so each tag is used once and a later read overwrites an unread one.
    ''' </summary>
    Private m_strRFiDData As String = ""

    ''' <summary>
    ''' Replaced with a new instance whenever isDispose reports True.
    ''' </summary>
    Private m_objAdam4050 As New clsADAM4050

    Private license As New SerialNET.License
    Private WithEvents SerialRFIDTag As New SerialNET.Port

    ''' <summary>
    ''' One pass: wait for the switch, close the gate, wait for a tag or the timeout, save, reopen
    ''' the gate, refresh the grid. Any exception is logged and the application restarts.
    ''' </summary>
    Private Sub MainCycle()
        Try
            lblPrompt.Text = "Waiting for switch..."

            m_blnExit = False
            txtRFiD.Focus()

            ' The reader is enabled before the switch wait, so a tag read early can already be
            ' waiting in m_strRFiDData when the tag loop starts.
            Call OpenSerialPort()

            If m_objAdam4050.isDispose = True Then
                m_objAdam4050 = New ADAM4050.clsADAM4050
                Logging("clsAdam4050.isDispose - Object was disposed.")
            End If

            m_objAdam4050.InitialiseAdam4050()

            Threading.Thread.Sleep(g_strPollingTime)
            Application.DoEvents()

            ' Keeps polling while ReadIO returns True and ends on the first False reading. Each
            ' True reading closes and reinitialises the port, so with a 100 ms polling time one
            ' pass takes at least 200 ms.
            Do
                Try

                    If m_objAdam4050.isDispose = True Then
                        m_objAdam4050 = New ADAM4050.clsADAM4050
                        m_objAdam4050.InitialiseAdam4050()
                        Logging("clsAdam4050.isDispose - Object was disposed.")
                    End If

                    If m_objAdam4050.ReadIO(g_strSwitchPort) = True Then
                        m_blnExit = False
                        m_objAdam4050.ClosePort()
                        Threading.Thread.Sleep(g_strPollingTime)
                        Application.DoEvents()
                        m_objAdam4050.InitialiseAdam4050()
                        Threading.Thread.Sleep(g_strPollingTime)
                        Application.DoEvents()
                    Else
                        m_blnExit = True
                    End If

                Catch ex As Exception
                    ' A failed read resets the port and keeps waiting; it is never taken as the
                    ' switch.
                    m_objAdam4050.ClosePort()
                    Threading.Thread.Sleep(g_strPollingTime)
                    Application.DoEvents()
                    m_objAdam4050.InitialiseAdam4050()
                    Threading.Thread.Sleep(g_strPollingTime)
                    Application.DoEvents()
                    Logging("clsAdam4050.ReadIO - " & ex.Message)
                    m_blnExit = False
                End Try

                ' Closing the form ends the loop whatever the input reads.
                If m_blnExitMain = True Then
                    m_blnExit = True
                End If

            Loop Until m_blnExit = True

            If m_blnExitMain = True Then
                Exit Sub
            End If

            lblPrompt.Text = "Switch detected..."

            ' After the gate closes the unit's port is released, because the tag wait does not use
            ' it; ControlGate and ControlWarning reinitialise it before use.
            Call ControlGate(False)

            m_objAdam4050.ClosePort()

            ' The timeout counts only from switch detection. Its Tick is raised through the
            ' message loop, so it runs during the DoEvents below and ends this loop by setting
            ' m_blnExit.
            m_tmrTimeout.Enabled = True

            Dim strRFiD As String = ""
            m_blnExit = False
            Do
                strRFiD = ""
                ' Copy then clear, so the same tag is not picked up again in the next cycle.
                If String.IsNullOrEmpty(m_strRFiDData) = False Then
                    strRFiD = m_strRFiDData
                    m_strRFiDData = ""
                End If

                If String.IsNullOrEmpty(strRFiD) = False Then
                    ' Stopping the timer here keeps a late tick from marking this cycle as a new
                    ' serial number.
                    m_tmrTimeout.Enabled = False
                    m_blnNewSerial = False
                    m_blnExit = True
                Else
                    Threading.Thread.Sleep(g_strPollingTime)
                    Application.DoEvents()
                End If

                If m_blnExitMain = True Then
                    m_blnExit = True
                End If

            Loop Until m_blnExit = True

            Call CloseSerialPort()

            ' On timeout the stored counter is incremented and written back as the tag value; for
            ' example, a stored 1041 gives strRFiD "1042" and stores 1042.
            If m_blnNewSerial = True Then
                strRFiD = CType(clsDbCONFIG.GetValue("RFiDSerialNumber"), Double) + 1
                clsDbCONFIG.Update("RFiDSerialNumber", strRFiD)
            End If

            ' The form closed during the tag wait: nothing is saved, and the gate is left as it
            ' is.
            If m_blnExitMain = True Then
                Exit Sub
            End If

            Logging("1. RFiD - " & strRFiD)
            Call SaveKnockingBoxData(strRFiD)
            Logging("SaveKnockingBoxData - " & strRFiD)

            strRFiD = ""

            ' The port was released before the tag wait, so it is reopened to drive the gate and
            ' then released again.
            m_objAdam4050.InitialiseAdam4050()

            Threading.Thread.Sleep(g_strPollingTime)
            Application.DoEvents()

            Call ControlGate(True)

            m_objAdam4050.ClosePort()
            Threading.Thread.Sleep(g_strPollingTime)
            Application.DoEvents()

            Call Populate_dg()

        Catch ex As Exception
            Logging("MainCycle - " & ex.Message)
            ' Any unhandled error in the cycle restarts the whole application instead of resuming.
            Application.Restart()
        End Try
    End Sub

    ''' <summary>
    ''' Removes "&amp;nbsp;" and spaces, then turns every character below 32 or from 127 upward into
    ''' a space and removes those spaces too; for example "AB" &amp; vbTab &amp; "C&amp;nbsp;D"
    ''' becomes "ABCD".
    ''' </summary>
    Public Shared Function CleanString(ByVal strEdit As String) As String
        Dim strNew As System.Text.StringBuilder = New System.Text.StringBuilder(strEdit)
        strNew.Replace("&nbsp;", "")
        strNew.Replace(" ", "")
        ' General Characters
        Dim strChar As Char
        Dim intCount As Integer
        For intCount = 0 To strNew.Length - 1
            strChar = strNew.Chars(intCount)
            ' Characters to replace with space
            If strChar < ChrW(32) OrElse strChar >= ChrW(127) Then
                ' StringBuilder.Replace swaps every copy of the character at once without changing
                ' the length, so the index loop stays in range.
                strNew.Replace(strChar, " ")
            End If
        Next
        strNew.Replace(" ", "")
        Return strNew.ToString
    End Function

    ''' <summary>
    ''' Returns the earliest kbRFiDBuffer row scanned today, cleaned, and then calls
    ''' clsDbkbRFiDBuffer.Delete. Returns "" when no row matches or on any error.
    ''' </summary>
    Private Function GetDataFromBuffer() As String
        Dim strSQLDataBuffer As String
        Dim uniqueIdBuffer As Guid = New Guid

        Dim strReceivedData As String = ""
        Try
            strSQLDataBuffer = "SELECT TOP (1) RFiDBufferID, ScannedData FROM kbRFiDBuffer WHERE (ScannedDateTime BETWEEN CONVERT(DATETIME, @Date1, 102) AND CONVERT(DATETIME, @Date2, 102)) ORDER BY ScannedDateTime"

            Using conBuffer As New SqlConnection(g_strConnectionString)
                Dim cmdTemp As New SqlCommand(strSQLDataBuffer, conBuffer)
                conBuffer.Open()
                ' The range covers the local date from 00:00:00 to 23:59:59.
                cmdTemp.Parameters.AddWithValue("@Date1", Format(Now, "yyyy-MM-dd") & " 00:00:00")
                cmdTemp.Parameters.AddWithValue("@Date2", Format(Now, "yyyy-MM-dd") & " 23:59:59")

                Dim objBufferReader As SqlDataReader
                objBufferReader = cmdTemp.ExecuteReader()

                ' TOP (1) means this loop runs at most once; a row with a null RFiDBufferID leaves
                ' the result empty.
                While objBufferReader.Read()
                    If objBufferReader("RFiDBufferID") IsNot DBNull.Value Then
                        uniqueIdBuffer = CType(objBufferReader("RFiDBufferID"), Guid)
                        strReceivedData = objBufferReader("ScannedData")
                    End If
                End While

                objBufferReader.Close()
                conBuffer.Close()
            End Using

            Threading.Thread.Sleep(500)
            Application.DoEvents()

            ' Keeps only word characters, dots, @ and hyphens; for example " 982 000123" & vbCr
            ' becomes "982000123".
            strReceivedData = Regex.Replace(strReceivedData, "[^\w\.@-]", "").Trim()

            Call clsDbkbRFiDBuffer.Delete()
        Catch ex As Exception
            Logging("GetDataFromBuffer - " & ex.Message)
        End Try
        Return strReceivedData
    End Function

    ''' <summary>
    ''' Builds the reader settings from the configuration globals. The port number is the name with
    ''' "COM" removed ("COM3" gives 3). Errors are only logged, so the cycle goes on with the reader
    ''' not enabled.
    ''' </summary>
    Private Sub OpenSerialPort()
        Try
            SerialRFIDTag.ComPort = CInt(Replace(g_strTagPortName, "COM", ""))
            SerialRFIDTag.BaudRate = CInt(g_strTagBaud)
            SerialRFIDTag.ByteSize = CInt(g_strTagDatabits)

            'Set Parity
            Select Case g_strTagParity
                Case "None"
                    SerialRFIDTag.Parity = Parity.None
                Case "Odd"
                    SerialRFIDTag.Parity = Parity.Odd
                Case "Even"
                    SerialRFIDTag.Parity = Parity.Even
                Case "Mark"
                    SerialRFIDTag.Parity = Parity.Mark
                Case "Space"
                    SerialRFIDTag.Parity = Parity.Space
                ' Unrecognised parity names fall back to None.
                Case Else
                    SerialRFIDTag.Parity = Parity.None
            End Select

            'Set Stop Bits
            Select Case CInt(g_strTagStopBits)
                Case 1
                    SerialRFIDTag.StopBits = StopBits.One
                Case 2
                    SerialRFIDTag.StopBits = StopBits.Two
                ' Any stop-bit value other than 2 is treated as one stop bit.
                Case Else
                    SerialRFIDTag.StopBits = StopBits.One
            End Select

            SerialRFIDTag.StartTrigger = clsAppConfigSettings.ReadSetting("StartTrigger")
            ' The EndTrigger setting holds a character code, so "13" gives a carriage return.
            SerialRFIDTag.EndTrigger = Convert.ToChar(CInt(clsAppConfigSettings.ReadSetting("EndTrigger")))

            SerialRFIDTag.Enabled = True

        Catch ex As Exception
            Logging("OpenSerialPort - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Cleans each read the same way as GetDataFromBuffer. A read shorter than g_strRFIDLength is
    ''' only logged. A long enough read goes to the cycle only when CheckRFiD returns False, but it
    ''' is inserted into the buffer table either way.
    ''' </summary>
    Private Sub SerialRFIDTag_OnRead(ByVal strData As String) Handles SerialRFIDTag.OnRead
        Dim strNewData As String
        strNewData = Regex.Replace(strData, "[^\w\.@-]", "").Trim()
        Try
            If strNewData Is Nothing Then
                Logging("ERROR RFID TAG HAS NO DATA")
            Else
                If strNewData.Length >= CInt(g_strRFIDLength) Then
                    If clsDbKNOCKINGBOX.CheckRFiD(strNewData) = False Then
                        m_strRFiDData = strNewData
                    End If

                    Call clsDbkbRFiDBuffer.Insert(Now, strNewData, True)
                Else
                    Logging("ERROR RFID TAG WAS NOT READ CORRECTLY PLEASE RESCAN")
                End If
            End If
        Catch ex As Exception
            Logging("SerialRFIDTag_OnRead - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Called after the tag wait; OpenSerialPort enables the reader again at the start of the next
    ''' cycle.
    ''' </summary>
    Private Sub CloseSerialPort()
        Try
            SerialRFIDTag.Enabled = False
        Catch ex As Exception
            Logging("CloseSerialPort - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try, so a failure here goes to the Catch in SaveKnockingBoxData and that tag's record
    ''' is not inserted. The port stays open afterwards.
    ''' </summary>
    Private Sub ControlWarning(ByVal blnIsOn As Boolean)
        Dim intWarningPort As Integer = CInt(g_strWarningPort)
        Dim strMessage As String

        ' The cycle releases the unit's port while it waits for the tag, so it is initialised
        ' first.
        m_objAdam4050.InitialiseAdam4050()
        If blnIsOn = True Then
            m_objAdam4050.SendIO(intWarningPort, True)
            strMessage = "Warning On"
        Else
            m_objAdam4050.SendIO(intWarningPort, False)
            strMessage = "Warning Off"
        End If
        Call ShowPrompt(strMessage)
    End Sub

    ''' <summary>
    ''' Blocks the UI thread for g_strDisplayTime; the DoEvents call first lets the label paint
    ''' before the sleep.
    ''' </summary>
    Private Sub ShowPrompt(ByVal strMessage As String)
        lblPrompt.Text = strMessage
        Application.DoEvents()
        Threading.Thread.Sleep(g_strDisplayTime)
        Application.DoEvents()
        lblPrompt.Text = ""
        Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Errors are logged and swallowed, so a failed gate command does not stop the cycle.
    ''' </summary>
    Private Sub ControlGate(ByVal blnIsOpen As Boolean)
        Dim intGatePort As Integer = CInt(g_strGatePort)
        Try
            ' The buttons can come while the cycle has released the unit's port.
            m_objAdam4050.InitialiseAdam4050()
            If blnIsOpen = True Then
                m_objAdam4050.SendIO(intGatePort, True)
                lblPrompt.Text = "Gate Open..."
            Else
                m_objAdam4050.SendIO(intGatePort, False)
                lblPrompt.Text = "Gate Closed...Waiting for RFiD..."
            End If

        Catch ex As Exception
            Logging("ControlGate - " & ex.Message)
        End Try
    End Sub

    Private Sub frmKnockingBoxAuto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Set before anything else so the serial component has its license before
            ' OpenSerialPort runs.
            license.LicenseKey = "YOUR-SERIALNET-LICENSE-KEY"

            Me.Text = "Knocking Box     " & String.Format("Version - {0}", My.Application.Info.Version.ToString)

            lblRFiDPort.Text = "RFiD Reader : " & g_strTagPortName
            lblSensorPort.Text = "Adam Unit : " & g_strAdamPortName

            lblSerialTimer.Text = "Serial Timer : " & g_strTimeOut & " secs"
            lblPollingTimer.Text = "Polling Timer : " & g_strPollingTime & " msecs"

            lblIPAddress.Text = "IP Address : " & clsNetwork.GetMachineIPAddress()
            lblComputerName.Text = "Computer Name : " & Environment.MachineName

            ' Removes knocking box records through clsDbKNOCKINGBOX.Delete with the cut-off one
            ' day before now, before the grid is first filled.
            clsDbKNOCKINGBOX.Delete(Now.AddDays(-1))

            Call Populate_dg()

            ' The setting is in seconds; "10" gives 10000 ms.
            m_tmrTimeout.Interval = CInt(g_strTimeOut) * 1000
            m_tmrTimeout.Enabled = False

            m_tmrStart.Interval = 100
            m_tmrStart.Enabled = True

        Catch ex As Exception
            Logging("frmKnockingBoxAuto_Load - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stops both timers and sets m_blnExitMain, so the running cycle and the start loop end after
    ''' this handler returns. If disabling or disposing the reader throws, the process is killed.
    ''' </summary>
    Private Sub frmKnockingBoxAuto_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_tmrTimeout.Enabled = False
        m_tmrTimeout.Dispose()

        m_tmrStart.Enabled = False
        m_tmrStart.Dispose()

        m_blnExitMain = True

        Try
            If SerialRFIDTag.Enabled = True Then
                SerialRFIDTag.Enabled = False
            End If
            SerialRFIDTag.Dispose()
        Catch ex As Exception
            Process.GetCurrentProcess.Kill()
        End Try

    End Sub

    ''' <summary>
    ''' An empty tag saves nothing. A read tag is looked up in NLISExceptions and then NLISTesting.
    ''' A non-empty action turns the warning on, shows a modal dialog, turns the warning off and
    ''' inserts the record with the action. Otherwise a plain record is inserted; age is always 0,
    ''' and sex and blood sample are empty.
    ''' </summary>
    Private Sub SaveKnockingBoxData(ByVal strReceivedData As String)
        Try
            If String.IsNullOrEmpty(strReceivedData) = True Then Exit Sub

            Dim strError As String

            Dim strStatusCode As String = ""
            Dim strProgramCode As String = ""
            Dim strAction As String = ""
            Dim strInstruction As String = ""

            Cursor.Current = Cursors.WaitCursor
            ' A number issued on timeout skips both lookups, so it always takes the plain insert
            ' path.
            If m_blnNewSerial = False Then
                'Get Exception Data using RFiD
                strError = "SELECT fldNLISExceptionStatusCode, fldNLISExceptionProgramCode FROM NLISExceptions WHERE (fldNLISExceptionRFID = @fldNLISExceptionRFID)"
                Using con As New SqlConnection(g_strConnectionString)
                    Dim cmd As New SqlCommand(strError, con)
                    con.Open()
                    cmd.Parameters.AddWithValue("@fldNLISExceptionRFID", strReceivedData)

                    Dim objReader As SqlDataReader
                    objReader = cmd.ExecuteReader()

                    ' If several rows match, the last row read wins; with no match both codes stay
                    ' "" and the next query runs with empty codes.
                    While objReader.Read()
                        strStatusCode = objReader("fldNLISExceptionStatusCode")
                        strProgramCode = objReader("fldNLISExceptionProgramCode")
                    End While

                    objReader.Close()
                    con.Close()
                End Using

                'Get Action & Instructions
                strError = "SELECT fldNLISTestingAction, fldNLISTestingInstructions FROM NLISTesting WHERE (fldNLISTestingstatusCode = @fldNLISTestingstatusCode) AND (fldNLISTestingProgram = @fldNLISTestingProgram)"
                Using con As New SqlConnection(g_strConnectionString)
                    Dim cmd As New SqlCommand(strError, con)

                    con.Open()

                    cmd.Parameters.AddWithValue("@fldNLISTestingstatusCode", strStatusCode)
                    cmd.Parameters.AddWithValue("@fldNLISTestingProgram", strProgramCode)

                    Dim objReader As SqlDataReader
                    objReader = cmd.ExecuteReader()

                    While objReader.Read()
                        strAction = objReader("fldNLISTestingAction")
                        strInstruction = objReader("fldNLISTestingInstructions")
                    End While

                    objReader.Close()
                    con.Close()
                End Using
            End If

            Dim strNewRFiD As String = ""
            Dim strSex As String = ""
            Dim strAge As String = ""
            Dim strBloodSample As String = ""

            ' Spaces are removed before the insert so the stored tag matches the cleaned reader
            ' form.
            strNewRFiD = strReceivedData.Replace(" ", "")

            strAge = "0"

            If String.IsNullOrEmpty(strAction) = False Then
                ControlWarning(True)
                Dim frmError As New frmNLISException(strAction, strInstruction)
                frmError.ShowDialog()
                frmError.Dispose()
                ControlWarning(False)
                Call clsDbKNOCKINGBOX.Insert(strNewRFiD, strSex, CShort(strAge), strBloodSample, "", False, True, strAction, strInstruction, Now)
            Else
                Call clsDbKNOCKINGBOX.Insert(strNewRFiD, strSex, CShort(strAge), strBloodSample, "", False, False, "", "", Now)
            End If

            txtRFiD.Text = ""
            txtRFiD.BackColor = Color.White
            lblPrompt.Text = ""
            m_strSex = ""

            Call ShowPrompt("Data Saved Into Buffer ...")

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            Logging("SaveKnockingBoxData - " & ex.Message)
        End Try
    End Sub

    Private Sub m_tmrTimeout_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_tmrTimeout.Tick
        ' Disabled first so it fires at most once per cycle; MainCycle enables it again after the
        ' next switch.
        m_tmrTimeout.Enabled = False
        m_blnNewSerial = True
        m_blnExit = True
    End Sub

    ''' <summary>
    ''' Rebinds the grid to a fresh dataset and shows the row count of its first table.
    ''' </summary>
    Private Sub Populate_dg()
        Dim ds As DataSet = clsDbKNOCKINGBOX.GetDataSetDisplay()
        dg.DataSource = ds
        dg.DataBind()
        lblMsg.Text = "RFiD History : " & ds.Tables(0).Rows.Count
    End Sub

    ''' <summary>
    ''' Renames the display columns, makes them read-only and shows only the time of day; the column
    ''' keys must match what GetDataSetDisplay returns.
    ''' </summary>
    Private Sub dg_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles dg.InitializeLayout
        dg.DisplayLayout.BorderStyle = CType(11, Infragistics.Win.UIElementBorderStyle)

        Me.dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxRFID").Header.Caption = "RFiD tags"

        Me.dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxRFID").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

        dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxRFID").Width = 400

        dg.DisplayLayout.Bands(0).Columns("fldNLISTestingAction").PerformAutoResize()
        dg.DisplayLayout.Bands(0).Columns("fldNLISTestingAction").Header.Caption = "Action"
        dg.DisplayLayout.Bands(0).Columns("fldNLISTestingAction").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

        dg.DisplayLayout.Bands(0).Columns("fldNLISTestingInstructions").PerformAutoResize()
        dg.DisplayLayout.Bands(0).Columns("fldNLISTestingInstructions").Header.Caption = "Instruction"
        dg.DisplayLayout.Bands(0).Columns("fldNLISTestingInstructions").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

        dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxDateTime").PerformAutoResize()
        dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxDateTime").Header.Caption = "Time"
        dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxDateTime").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxDateTime").Format = "HH:mm:ss"
    End Sub

    Private Sub DatabaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseToolStripMenuItem.Click
        Dim frm As New frmDatabaseConnection(gStrSoftwareVersion)
        frm.ShowDialog()
        frm.Dispose()
        ' The application restarts so the new connection settings are used from startup.
        Application.Restart()
    End Sub

    Private Sub DisplayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayToolStripMenuItem.Click
        Dim strDisplay As String
        strDisplay = InputBox("Enter Display Time (in milli seconds)...", "Display Time", "1")
        If IsNumeric(strDisplay) = True Then
            ' Stored only when numeric; CType rounds decimals, so "2.5" is stored as 2.
            Call clsAppConfigSettings.WriteSetting("DisplayTime", CType(strDisplay, Integer).ToString())
        End If
    End Sub

    Private Sub PollingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PollingToolStripMenuItem.Click
        Dim strDisplay As String
        strDisplay = InputBox("Enter Polling Time (in seconds)...", "Polling Time", "100")
        If IsNumeric(strDisplay) = True Then
            Call clsAppConfigSettings.WriteSetting("PollingTime", CType(strDisplay, Integer).ToString())
        End If
    End Sub

    Private Sub TimeoutToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeoutToolStripMenuItem1.Click
        Dim strDisplay As String
        strDisplay = InputBox("Enter Timeout Time (in seconds)...", "Timeout Time", "10")
        If IsNumeric(strDisplay) = True Then
            Call clsAppConfigSettings.WriteSetting("TimeOut", CType(strDisplay, Integer).ToString())
        End If
    End Sub

    Private Sub EntrySwitchChannelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntrySwitchChannelToolStripMenuItem.Click
        Dim strDisplay As String
        strDisplay = InputBox("Enter Switch Input Port...", "Switch Input Port", "1")
        If IsNumeric(strDisplay) = True Then
            Call clsAppConfigSettings.WriteSetting("SwitchPort", CType(strDisplay, Integer).ToString())
        End If
    End Sub

    Private Sub StopperChannelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopperChannelToolStripMenuItem.Click
        Dim strDisplay As String
        strDisplay = InputBox("Enter Stopper Output Port...", "Stopper Output Port", "1")
        If IsNumeric(strDisplay) = True Then
            Call clsAppConfigSettings.WriteSetting("GatePort", CType(strDisplay, Integer).ToString())
        End If
    End Sub

    Private Sub WarningChannelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarningChannelToolStripMenuItem.Click
        Dim strDisplay As String
        strDisplay = InputBox("Enter Warning Output Port...", "Warning Output Port", "1")
        If IsNumeric(strDisplay) = True Then
            Call clsAppConfigSettings.WriteSetting("WarningPort", CType(strDisplay, Integer).ToString())
        End If
    End Sub

    Private Sub ComportNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComportNameToolStripMenuItem.Click
        Dim strDisplay As String
        strDisplay = clsAppConfigSettings.ReadSetting("TagPortName")
        strDisplay = InputBox("Enter RFiD Serial Port Name...", "RFiD Serial Port Name", strDisplay)
        If Not String.IsNullOrEmpty(strDisplay) Then
            Call clsAppConfigSettings.WriteSetting("TagPortName", strDisplay)
        End If
    End Sub

    Private Sub btnOpenGate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenGate.Click
        ControlGate(True)
        lblPrompt.Text = "Gate Open"
    End Sub

    Private Sub btnCloseGate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseGate.Click
        ControlGate(False)
        lblPrompt.Text = "Gate Close"
    End Sub

    Private Sub btnRestart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestart.Click
        Dim result As DialogResult = MessageBox.Show("You are about to restart the machine. Do you want to restart?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If result = Windows.Forms.DialogResult.Yes Then
            ' Reboots the Windows machine after 2 seconds.
            Process.Start("shutdown", "-r -t 02")
        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Disables itself first so the loop is entered only once. MainCycle pumps messages itself, so
    ''' FormClosing runs inside it and ends this loop.
    ''' </summary>
    Private Sub m_tmrStart_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_tmrStart.Tick
        m_tmrStart.Enabled = False
        m_blnExitMain = False

        Try
            Do
                Call MainCycle()
                Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop Until m_blnExitMain = True
            ' The window was closed while the cycle pumped its messages itself; this ends the
            ' message loop that Sub Main runs.
            Application.ExitThread()
        Catch ex As Exception
            Logging("m_tmrStart_Tick - " & ex.Message)
        End Try
    End Sub
End Class
