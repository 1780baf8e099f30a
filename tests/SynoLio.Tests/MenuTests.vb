''' <summary>
''' The main window's menus and buttons, answered as the operator would.
''' </summary>
Public Class MenuTests

    ''' <summary>Types strValue into the prompt captioned strCaption and presses OK.</summary>
    Private Shared Sub AnswerPrompt(ByVal strCaption As String, ByVal strValue As String)
        ' The prompt is found by its caption; the first TextBox in its control tree gets the
        ' value, then OK is pressed.
        Answer(strCaption, Sub(frmPrompt)
                               FindControl(Of TextBox)(frmPrompt, Function(txt) True).Text = strValue
                               Click(frmPrompt, "OK")
                           End Sub)
    End Sub

    <Fact>
    Public Sub SetupMenusSaveNumbersAndPortNamesOnly()
        UseDatabase()
        SetAdamInputs("7F")
        Dim astrKeys() As String = {"DisplayTime", "PollingTime", "TimeOut", "SwitchPort", "GatePort", "WarningPort", "TagPortName"}
        ' The seven settings these menus change are read first, so the Finally block can write
        ' them back into the shared config file.
        Dim astrSaved() As String = astrKeys.Select(Function(strKey) clsAppConfigSettings.ReadSetting(strKey)).ToArray()
        Try
            StationCycleTests.RunStation(
                Sub(frm, blnPrompted)
                    ' The answer is armed before the click because the click opens a prompt that
                    ' holds the window's thread; Invoke runs the click on that thread and returns
                    ' only once the prompt has been answered.
                    Dim actSet = Sub(itmMenu As ToolStripMenuItem, strCaption As String, strValue As String)
                                     AnswerPrompt(strCaption, strValue)
                                     frm.Invoke(New Action(AddressOf itmMenu.PerformClick))
                                 End Sub
                    actSet(frm.DisplayToolStripMenuItem, "Display Time", "300")
                    actSet(frm.PollingToolStripMenuItem, "Polling Time", "150")
                    actSet(frm.TimeoutToolStripMenuItem1, "Timeout Time", "12")
                    actSet(frm.EntrySwitchChannelToolStripMenuItem, "Switch Input Port", "2")
                    actSet(frm.StopperChannelToolStripMenuItem, "Stopper Output Port", "3")
                    actSet(frm.WarningChannelToolStripMenuItem, "Warning Output Port", "4")
                    actSet(frm.ComportNameToolStripMenuItem, "RFiD Serial Port Name", "COM7")
                    ' Each menu writes to the config file, so reading the keys back in order shows
                    ' the seven answers.
                    Assert.Equal({"300", "150", "12", "2", "3", "4", "COM7"}, astrKeys.Select(Function(strKey) clsAppConfigSettings.ReadSetting(strKey)).ToArray())

                    ' Text that isn't a number, and an empty port name, leave the settings alone.
                    actSet(frm.PollingToolStripMenuItem, "Polling Time", "fast")
                    actSet(frm.ComportNameToolStripMenuItem, "RFiD Serial Port Name", "")
                    ' "fast" fails as a number and the empty name is refused, so the earlier "150"
                    ' and "COM7" remain.
                    Assert.Equal("150", clsAppConfigSettings.ReadSetting("PollingTime"))
                    Assert.Equal("COM7", clsAppConfigSettings.ReadSetting("TagPortName"))
                End Sub)
        Finally
            ' The values are restored even when an assertion fails, since the config file is
            ' shared by every test.
            For intKey As Integer = 0 To astrKeys.Length - 1
                clsAppConfigSettings.WriteSetting(astrKeys(intKey), astrSaved(intKey))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub RestartButtonAsksThenRestartsTheMachine()
        UseDatabase()
        SetAdamInputs("7F")
        ' A log left over from an earlier run is removed so it cannot satisfy the check below.
        IO.File.Delete("shutdown.log")
        StationCycleTests.RunStation(
            Sub(frm, blnPrompted)
                ' An empty caption matches the confirmation box; answering No must not run the
                ' command.
                Answer("", Sub(frmAsk) Click(frmAsk, "No"))
                frm.Invoke(New Action(AddressOf frm.btnRestart.PerformClick))
                Assert.False(IO.File.Exists("shutdown.log"))
                Answer("", Sub(frmAsk) Click(frmAsk, "Yes"))
                frm.Invoke(New Action(AddressOf frm.btnRestart.PerformClick))
                ' After Yes, the command may run after the click returns, so the test polls for
                ' the file.
                WaitFor(Function() IO.File.Exists("shutdown.log"), "the restart command")
            End Sub)
        ' The recorded command line must end with a reboot ("-r") after a two second delay ("-t
        ' 02").
        Assert.EndsWith(" shutdown -r -t 02", IO.File.ReadAllText("shutdown.log").Trim())
    End Sub

    <Fact>
    Public Sub ExitStopsTheCycleAndReleasesTheReaderPort()
        UseDatabase()
        SerialNET.License.LiftRefusalForTest()
        SetAdamInputs("7F")
        ' readlink -f resolves COM3 in the working folder to the device path that an open port
        ' shows among the process's descriptors.
        Dim strReaderLine As String = RunCommand("readlink", "-f COM3").Trim()
        ' blnHeld lists /proc/<pid>/fd for this process and looks for that path, i.e. whether the
        ' port is still open.
        Dim blnHeld As Func(Of Boolean) = Function() RunCommand("ls", "-l /proc/" & Process.GetCurrentProcess().Id & "/fd").Contains(strReaderLine)
        StationCycleTests.RunStation(
            Sub(frm, blnPrompted)
                Assert.True(blnHeld(), "the reader's port is open while the station waits")
                ' BeginInvoke, not Invoke, so the test thread is not held while Exit closes and
                ' disposes the window.
                frm.BeginInvoke(New Action(AddressOf frm.ExitToolStripMenuItem.PerformClick))
                WaitFor(Function() frm.IsDisposed, "the window to close")
            End Sub)
        ' Checked after RunStation has seen the message loop end, so the port must be closed by
        ' then.
        Assert.False(blnHeld(), "the reader's port is released")
    End Sub

End Class
