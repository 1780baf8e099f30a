''' <summary>
''' The station's main window running its cycle against the device and SQL Server stand-ins.
''' </summary>
Public Class StationCycleTests

    ''' <summary>
    ''' Runs the main window as the program does, with its cycle, on a thread of its own; actTest
    ''' gets the window and the prompts shown so far, and the window is closed afterwards.
    ''' </summary>
    Friend Shared Sub RunStation(ByVal actTest As Action(Of frmKnockingBoxAuto_SerialNet, Func(Of String, Boolean)))
        ' Every text the prompt label takes is recorded, so a prompt that is shown and replaced
        ' between two polls is still seen.
        Dim lstPrompts As New List(Of String)
        Dim frm As frmKnockingBoxAuto_SerialNet = Nothing
        ' The window, its handler and its message loop live on the thread UiThread.Start provides;
        ' frm is assigned there and used by the test thread only after the first prompt.
        Dim tskWindow As Threading.Tasks.Task = UiThread.Start(Sub()
                                                                   frm = New frmKnockingBoxAuto_SerialNet
                                                                   ' The handler is added before Show so the cycle's
                                                                   ' first prompt is captured too.
                                                                   AddHandler frm.lblPrompt.TextChanged, Sub()
                                                                                                             SyncLock lstPrompts
                                                                                                                 lstPrompts.Add(frm.lblPrompt.Text)
                                                                                                             End SyncLock
                                                                                                         End Sub
                                                                   ' As Sub Main runs it.
                                                                   frm.Show()
                                                                   ' With no form argument the loop does not end by
                                                                   ' itself; the Wait in Finally expects it to end once
                                                                   ' the window closes.
                                                                   Application.Run()
                                                               End Sub)
        ' lstPrompts is written on the window's thread and read on the test thread, so both sides
        ' lock it.
        Dim blnPrompted As Func(Of String, Boolean) = Function(strPrompt)
                                                          SyncLock lstPrompts
                                                              Return lstPrompts.Contains(strPrompt)
                                                          End SyncLock
                                                      End Function
        Try
            ' actTest starts only after the cycle has shown its first prompt.
            WaitFor(Function() blnPrompted("Waiting for switch..."), "the cycle to start")
            actTest(frm, blnPrompted)
        Finally
            ' The window is closed only if the test left it open; a disposed window or an ended
            ' loop needs no close.
            If tskWindow.IsCompleted = False AndAlso frm IsNot Nothing AndAlso frm.IsDisposed = False Then
                frm.BeginInvoke(New Action(AddressOf frm.Close))
            End If
            ' The message loop must end within 30 seconds of the close.
            Assert.True(tskWindow.Wait(30000), "the window's message loop ends when it closes")
        End Try
    End Sub

    Private Shared Function KnockingBoxCount(ByVal strRFiD As String) As Integer
        ' Counts the KNOCKINGBOX rows whose tag is strRFiD, with the tag placed directly into the
        ' SQL text.
        Return CInt(Query("SELECT COUNT(*) FROM [KNOCKINGBOX] WHERE [fldKnockingBoxRFID] = '" & strRFiD & "'"))
    End Function

    Private Shared Function NewTag() As String
        ' Worked example: ticks of 638400000012345678 lose their first four digits, giving
        ' "AU00000012345678", 16 characters.
        Return "AU" & Now.Ticks.ToString().Substring(4)
    End Function

    <Fact>
    Public Sub AnimalWithATagIsSavedAndTheGateReopens()
        UseDatabase()
        SerialNET.License.LiftRefusalForTest()
        SetAdamInputs("7F")
        Dim strTag As String = NewTag()
        RunStation(Sub(frm, blnPrompted)
                       ' The history baseline leaves out the grid's new-row placeholder.
                       Dim intHistory As Integer = frm.dg.Rows.Cast(Of DataGridViewRow).Count(Function(dgr) Not dgr.IsNewRow)
                       ' "7E" clears bit 0, closing the entry switch, so the cycle closes the
                       ' gate.
                       SetAdamInputs("7E")
                       WaitFor(Function() blnPrompted("Gate Closed...Waiting for RFiD..."), "the gate to close")
                       ' Output bit 0, the gate, reads 0 while the gate is closed.
                       Assert.Equal(0, AdamOutputs() And 1)
                       ' The switch is opened again ("7F") before the tag is sent.
                       SetAdamInputs("7F")
                       ' The tag ends with a carriage return, as a reader line does.
                       SendTag(strTag & vbCr)
                       WaitFor(Function() KnockingBoxCount(strTag) = 1, "the tag to be saved")
                       WaitFor(Function() blnPrompted("Data Saved Into Buffer ..."), "the saved prompt")
                       WaitFor(Function() (AdamOutputs() And 1) = 1, "the gate to open")
                       ' The history label must grow by exactly one row.
                       WaitFor(Function() frm.lblMsg.Text = "RFiD History : " & (intHistory + 1), "the history to grow")
                   End Sub)
        ' The saved row's fldNLISException reads back as "False" for this tag, which has no NLIS
        ' exception row.
        Assert.Equal("False", Query("SELECT [fldNLISException] FROM [KNOCKINGBOX] WHERE [fldKnockingBoxRFID] = '" & strTag & "'"))
    End Sub

    <Fact>
    Public Sub TagWithATestingActionWarnsAndIsSavedWithIt()
        UseDatabase()
        SerialNET.License.LiftRefusalForTest()
        SetAdamInputs("7F")
        Dim strTag As String = NewTag()
        ' The exception's status "ST1" and program "PR1" match the testing row inserted next,
        ' whose action and instructions the station should show.
        clsDbNLISExceptions.Insert("Tested", "N" & strTag, strTag, "ST1", "PR1", Now)
        Query("INSERT INTO [NLISTesting] ([fldNLISTestingProgram], [fldNLISTestingstatusCode], [fldNLISTestingAction], [fldNLISTestingInstructions]) VALUES ('PR1', 'ST1', 'Hold', 'Take a blood sample')")
        Dim blnWarningShown As Boolean
        ' The check runs inside the answer, while the warning is still open, because output bit 1
        ' must be on then and is off again once the run ends.
        Answer("NLIS Testing", Sub(frmWarning)
                                   blnWarningShown = FindControl(Of Label)(frmWarning, Function(lbl) lbl.Text = "Hold") IsNot Nothing _
                                       AndAlso FindControl(Of Label)(frmWarning, Function(lbl) lbl.Text = "Take a blood sample") IsNot Nothing _
                                       AndAlso (AdamOutputs() And 2) = 2
                                   Click(frmWarning, "OK")
                               End Sub)
        RunStation(Sub(frm, blnPrompted)
                       SetAdamInputs("7E")
                       WaitFor(Function() blnPrompted("Gate Closed...Waiting for RFiD..."), "the gate to close")
                       SetAdamInputs("7F")
                       SendTag(strTag & vbCr)
                       WaitFor(Function() KnockingBoxCount(strTag) = 1, "the tag to be saved")
                   End Sub)
        Assert.True(blnWarningShown, "the warning showed the action and instructions with the warning output on")
        Assert.Equal(0, AdamOutputs() And 2)
        Assert.Equal("Hold", Query("SELECT [fldNLISTestingAction] FROM [KNOCKINGBOX] WHERE [fldKnockingBoxRFID] = '" & strTag & "'"))
        Assert.Equal("Take a blood sample", Query("SELECT [fldNLISTestingInstructions] FROM [KNOCKINGBOX] WHERE [fldKnockingBoxRFID] = '" & strTag & "'"))
    End Sub

    <Fact>
    Public Sub AnimalWithoutATagGetsTheNextSerialAfterTheTimeout()
        UseDatabase()
        SetAdamInputs("7F")
        ' The serial counter starts at 5000, so the serial made for an animal without a tag is
        ' 5001.
        clsDbCONFIG.Update("RFiDSerialNumber", "5000")
        ' A timeout of "1" keeps the wait for a tag short.
        g_strTimeOut = "1"
        RunStation(Sub(frm, blnPrompted)
                       SetAdamInputs("7E")
                       WaitFor(Function() blnPrompted("Gate Closed...Waiting for RFiD..."), "the gate to close")
                       ' No tag is sent, so the cycle must time out and use the next serial.
                       SetAdamInputs("7F")
                       WaitFor(Function() KnockingBoxCount("5001") = 1, "the generated serial to be saved")
                   End Sub)
        ' The counter must have advanced to the serial that was used.
        Assert.Equal("5001", clsDbCONFIG.GetValue("RFiDSerialNumber"))
    End Sub

    <Fact>
    Public Sub ShortReadsAreDroppedAndAKnownTagIsNotUsedAgain()
        UseDatabase()
        SerialNET.License.LiftRefusalForTest()
        SetAdamInputs("7F")
        ' The buffer is emptied so the known tag's count in it starts at 0.
        clsDbkbRFiDBuffer.Delete()
        Dim strKnown As String = NewTag()
        ' strKnown already has a KNOCKINGBOX row before the cycle sees it.
        clsDbKNOCKINGBOX.Insert(strKnown, "", 0, "", "", False, False, "", "", Now)
        Dim strTag As String = NewTag()
        RunStation(Sub(frm, blnPrompted)
                       SetAdamInputs("7E")
                       WaitFor(Function() blnPrompted("Gate Closed...Waiting for RFiD..."), "the gate to close")
                       SetAdamInputs("7F")
                       ' "AU12" is a short read: it is logged as an error and never buffered.
                       SendTag("AU12" & vbCr)
                       SendTag(strKnown & vbCr)
                       ' The known tag reaches the buffer but does not get a second KNOCKINGBOX
                       ' row.
                       WaitFor(Function() CInt(Query("SELECT COUNT(*) FROM [kbRFiDBuffer] WHERE [ScannedData] = '" & strKnown & "'")) = 1, "the known tag in the buffer")
                       SendTag(strTag & vbCr)
                       WaitFor(Function() KnockingBoxCount(strTag) = 1, "the new tag to be saved")
                   End Sub)
        ' The known tag still has exactly one row after the run.
        Assert.Equal(1, KnockingBoxCount(strKnown))
        Assert.Equal(0, CInt(Query("SELECT COUNT(*) FROM [kbRFiDBuffer] WHERE [ScannedData] = 'AU12'")))
        Assert.Contains("ERROR RFID TAG WAS NOT READ CORRECTLY PLEASE RESCAN", IO.File.ReadAllText("SynoLio.log"))
    End Sub

    <Fact>
    Public Sub GateButtonsDriveTheGateOutput()
        UseDatabase()
        SetAdamInputs("7F")
        RunStation(Sub(frm, blnPrompted)
                       ' BeginInvoke keeps the test thread free to poll while the button's handler
                       ' runs.
                       frm.BeginInvoke(New Action(AddressOf frm.btnOpenGate.PerformClick))
                       WaitFor(Function() blnPrompted("Gate Open"), "the open prompt")
                       ' Open Gate sets output bit 0, and Close Gate clears it again below.
                       Assert.Equal(1, AdamOutputs() And 1)
                       frm.BeginInvoke(New Action(AddressOf frm.btnCloseGate.PerformClick))
                       WaitFor(Function() blnPrompted("Gate Close"), "the close prompt")
                       Assert.Equal(0, AdamOutputs() And 1)
                   End Sub)
    End Sub

End Class
