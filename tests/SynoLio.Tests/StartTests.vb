''' <summary>
''' The station's start, from Sub Main to the main window.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheStationAndTodaysHistory()
        UseDatabase()
        SetAdamInputs("7F")
        ' A tick suffix keeps each tag name unique across runs.
        Dim strOld As String = "OLD" & Now.Ticks
        ' One row dated two days back and one dated now are used to check what the window shows
        ' and what CheckRFiD reports.
        clsDbKNOCKINGBOX.Insert(strOld, "", 0, "", "", False, False, "", "", Now.AddDays(-2))
        clsDbKNOCKINGBOX.Insert("TODAY" & Now.Ticks, "", 0, "", "", False, False, "", "", Now)
        ' FirstRun "0" lets Main skip setup and go to the main window; the Finally writes "1".
        clsAppConfigSettings.WriteSetting("FirstRun", "0")
        Dim frmMain As frmKnockingBoxAuto_SerialNet = Nothing
        ' Main runs on a UI thread of its own, and the task ends when Main returns after the
        ' window closes.
        Dim tskMain As Threading.Tasks.Task = UiThread.Start(AddressOf Main)
        Try
            WaitFor(Function()
                        ' frmMain is assigned inside the poll so the code below can use the window
                        ' once the cycle waits for the switch.
                        frmMain = Application.OpenForms.OfType(Of frmKnockingBoxAuto_SerialNet).FirstOrDefault()
                        Return frmMain IsNot Nothing AndAlso frmMain.lblPrompt.Text = "Waiting for switch..."
                    End Function, "the main window and its cycle")
            ' The assertions run through Invoke because the controls belong to the window's
            ' thread.
            frmMain.Invoke(Sub()
                               Assert.Equal("Knocking Box     Version - 1.0.0.0", frmMain.Text)
                               Assert.Equal("RFiD Reader : COM3", frmMain.lblRFiDPort.Text)
                               Assert.Equal("Adam Unit : COM4", frmMain.lblSensorPort.Text)
                               Assert.Equal("Serial Timer : 10 secs", frmMain.lblSerialTimer.Text)
                               Assert.Equal("Polling Timer : 100 msecs", frmMain.lblPollingTimer.Text)
                               Assert.Equal("IP Address : 127.0.0.1", frmMain.lblIPAddress.Text)
                               Assert.Equal("Computer Name : " & Environment.MachineName, frmMain.lblComputerName.Text)
                               Dim intRows As Integer = CInt(Query("SELECT COUNT(*) FROM [KNOCKINGBOX]"))
                               ' The history label shows the count of every row in the table, read
                               ' through the same connection.
                               Assert.Equal("RFiD History : " & intRows, frmMain.lblMsg.Text)
                               Assert.Equal("RFiD tags", frmMain.dg.Columns("fldKnockingBoxRFID").HeaderText)
                               ' The time column shows only HH:mm:ss, with no date.
                               Assert.Matches("^\d\d:\d\d:\d\d$", CStr(frmMain.dg.Rows(0).Cells("fldKnockingBoxDateTime").FormattedValue))
                           End Sub)
            ' CheckRFiD returns False for the tag dated two days back, even though its row exists.
            Assert.False(clsDbKNOCKINGBOX.CheckRFiD(strOld))
        Finally
            If frmMain IsNot Nothing Then
                ' BeginInvoke queues the close on the window's thread without waiting for it.
                frmMain.BeginInvoke(New Action(AddressOf frmMain.Close))
            End If
            ' Main must return within 30 seconds of the close request.
            Assert.True(tskMain.Wait(30000), "Sub Main ends when the window closes")
            clsAppConfigSettings.WriteSetting("FirstRun", "1")
        End Try
    End Sub

End Class
