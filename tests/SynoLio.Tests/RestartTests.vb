''' <summary>
''' Uses of the program that restart it. Application.Restart starts this same test command again,
''' so these run in the test command's second pass (trait Category Restart, no application
''' domains), and the run that a restart starts only records its command line and passes.
''' </summary>
<Trait("Category", "Restart")>
Public Class RestartTests

    ''' <summary>
    ''' The restarted process inherits this environment variable, which carries the path of the file
    ''' it records into.
    ''' </summary>
    Private Const m_strMarkVariable As String = "SYNOLIO_RESTART_MARK"

    ''' <summary>
    ''' False in the test command's own run. A run that a restart started records its command
    ''' line and ends there.
    ''' </summary>
    Private Shared Function IsRestarted() As Boolean
        ' Without the variable, this is the test command's own run and the test goes on.
        Dim strMark As String = Environment.GetEnvironmentVariable(m_strMarkVariable)
        If String.IsNullOrEmpty(strMark) Then
            Return False
        End If
        ' The full command line is recorded so ObserveRestart can compare it with this run's.
        IO.File.WriteAllText(strMark, Environment.CommandLine)
        ' The restarted run ends here with exit code 0, before any test body runs.
        Environment.Exit(0)
        Return True
    End Function

    ''' <summary>Runs actRestart, which must restart the program, and returns the new command line.</summary>
    Private Shared Function ObserveRestart(ByVal actRestart As Action) As String
        ' Ticks make the path unique per call, so a file from an earlier restart is not read.
        Dim strMark As String = IO.Path.Combine(IO.Path.GetTempPath(), "synolio-restart-" & Now.Ticks)
        Environment.SetEnvironmentVariable(m_strMarkVariable, strMark)
        Try
            actRestart()
            ' The file must also be non-empty, because it can exist before WriteAllText has
            ' finished; up to 60 seconds are allowed for the new process to start.
            WaitFor(Function() IO.File.Exists(strMark) AndAlso IO.File.ReadAllText(strMark) <> "", "the restarted program", 60)
        Finally
            ' Cleared in Finally so processes started later by this run do not find the mark and
            ' exit.
            Environment.SetEnvironmentVariable(m_strMarkVariable, Nothing)
        End Try
        Return IO.File.ReadAllText(strMark)
    End Function

    <Fact>
    Public Sub FailedCycleIsLoggedAndRestartsTheProgram()
        If IsRestarted() Then Return
        UseDatabase()
        ' The log's present length marks where this test's entries begin, so only lines written
        ' during the test are checked.
        Dim lngLogStart As Long = New IO.FileInfo("SynoLio.log").Length
        ' The ADAM unit is pointed at COM9, the port this test uses to make the cycle fail.
        g_strAdamPortName = "COM9"
        Dim strCommand As String = ObserveRestart(Sub()
                                                      UiThread.Run(Sub()
                                                                       Dim frm As New frmKnockingBoxAuto_SerialNet
                                                                       frm.Show()
                                                                       ' Application.Run with no form keeps the message
                                                                       ' loop going until the failed cycle restarts the
                                                                       ' program.
                                                                       Application.Run()
                                                                   End Sub)
                                                  End Sub)
        ' The restart must launch the program with the same command line as this run.
        Assert.Equal(Environment.CommandLine, strCommand)
        Dim strLogged As String = IO.File.ReadAllText("SynoLio.log").Substring(CInt(lngLogStart))
        ' (?m) lets ^ match at every line, so any new line starting with a "yyyy-MM-dd HH:mm:ss"
        ' time and "MainCycle - " passes.
        Assert.Matches("(?m)^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d MainCycle - ", strLogged)
    End Sub

    <Fact>
    Public Sub DatabaseMenuSavesTheConnectionAndRestarts()
        If IsRestarted() Then Return
        UseDatabase()
        SetAdamInputs("7F")
        Dim strSaved As String = clsAppConfigSettings.ReadSetting("ConnectionString")
        ' Appending a timeout option gives a string that differs from the saved one yet still
        ' connects, so Save can be shown to have written it.
        Dim strChanged As String = strSaved & ";Connect Timeout=20"
        Try
            ' Armed before the menu is clicked, because the connection dialog opens on the
            ' window's thread.
            Answer("Database Connection (single)", Sub(frmConnection)
                                                       FindControl(Of TextBox)(frmConnection, Function(txt) True).Text = strChanged
                                                       Click(frmConnection, "Save")
                                                   End Sub)
            Dim strCommand As String = ObserveRestart(Sub()
                                                          StationCycleTests.RunStation(
                                                              Sub(frm, blnPrompted)
                                                                  ' BeginInvoke, because saving closes the window for
                                                                  ' the restart and Invoke would wait on it.
                                                                  frm.BeginInvoke(New Action(AddressOf frm.DatabaseToolStripMenuItem.PerformClick))
                                                                  WaitFor(Function() frm.IsDisposed, "the restart to close the window")
                                                              End Sub)
                                                      End Sub)
            Assert.Equal(Environment.CommandLine, strCommand)
            ' The new connection string must be in the config file once the program has restarted.
            Assert.Equal(strChanged, clsAppConfigSettings.ReadSetting("ConnectionString"))
        Finally
            ' The original connection string goes back even when the test fails.
            clsAppConfigSettings.WriteSetting("ConnectionString", strSaved)
        End Try
    End Sub

    <Fact>
    Public Sub FirstStartCreatesTheDatabaseThenRestartsIntoTheMainWindow()
        If IsRestarted() Then Return
        LoadSettings()
        ' A copy of the program in a folder of its own, as first installed, run with this folder's
        ' device lines; its dialogs are answered with the keyboard.
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "synolio-first-" & Now.Ticks)
        IO.Directory.CreateDirectory(strDir)
        ' The program, its libraries and the SQL scripts setup runs are copied into the new
        ' folder.
        For Each strFile As String In {"SynoLio.exe", "Infragistics.dll", "SerialNET.dll", "CreateDB.sql", "CreateTable.sql"}
            IO.File.Copy(strFile, IO.Path.Combine(strDir, strFile))
        Next
        ' The copy's config is this folder's with FirstRun changed from "0" to "1", so the copy
        ' starts in first-run setup.
        IO.File.WriteAllText(IO.Path.Combine(strDir, "SynoLio.exe.config"),
                             IO.File.ReadAllText("SynoLio.exe.config").Replace("key=""FirstRun"" value=""0""", "key=""FirstRun"" value=""1"""))
        ' Removing the database makes setup create it anew.
        DropDatabase()
        SetAdamInputs("7F")
        Process.Start("mono", IO.Path.Combine(strDir, "SynoLio.exe"))
        Try
            ' search --sync blocks until a window with exactly this title exists and prints its
            ' id.
            Dim strDialog As String = RunCommand("xdotool", "search --sync --name ""^Connecting To Database$""").Trim()
            ' Tab moves the focus, and space presses the focused button.
            RunCommand("xdotool", "key --window " & strDialog & " Tab space")
            Dim strMessage As String = RunCommand("xdotool", "search --sync --name ""^Create New Database$""").Trim()
            ' Return presses the message box's default button.
            RunCommand("xdotool", "key --window " & strMessage & " Return")
            ' After the restart, a window titled from "Knocking Box" on must appear within 60
            ' seconds.
            WaitFor(Function() RunCommand("xdotool", "search --name ""^Knocking Box""").Trim() <> "", "the main window after the restart", 60)

            Dim strSettings As String = IO.File.ReadAllText(IO.Path.Combine(strDir, "SynoLio.exe.config"))
            ' Setup must have set FirstRun back to "0" in the copy's config.
            Assert.Contains("key=""FirstRun"" value=""0""", strSettings)
            Dim strConnection As String = "Data Source=" & Environment.MachineName & "\CYROFEN;Initial Catalog=KnockingBox;Persist Security Info=True;User ID=sa;Password=YOUR_SA_PASSWORD"
            ' The connection string that setup writes is built from this machine's name.
            Assert.Contains("key=""ConnectionString"" value=""" & strConnection & """", strSettings)
            ' Pointing the shared connection string at the new database lets Query read it.
            g_strConnectionString = strConnection
            ' The newly created table starts empty.
            Assert.Equal(0, CInt(Query("SELECT COUNT(*) FROM [KNOCKINGBOX]")))
            ' The copy's own log must record the restart screen restarting the program.
            Assert.Contains("frmRestartScreen - restarting", IO.File.ReadAllText(IO.Path.Combine(strDir, "SynoLio.log")))
        Finally
            ' pkill -f matches the copy's full path in the command line, so only the copy is
            ' ended.
            RunCommand("pkill", "-f " & IO.Path.Combine(strDir, "SynoLio.exe"))
        End Try
    End Sub

End Class
