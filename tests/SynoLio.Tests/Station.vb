''' <summary>
''' What the station tests share: the database on the SQL Server stand-in, the device files in
''' the working folder, and answering the program's dialogs as the operator would.
''' </summary>
Friend Module Station

    ''' <summary>
    ''' Loads the settings and makes sure the station's database exists, creating it the way the
    ''' first-run setup does when it is missing.
    ''' </summary>
    Friend Sub UseDatabase()
        LoadSettings()
        If CanOpenDatabase() = False Then
            Dim strError As String = ""
            Dim strConnection As String = ""
            Assert.True(CreateDatabaseForSingle(strError), strError)
            Assert.True(CreateTablesForSingle(strError, strConnection), strError)
            g_strConnectionString = strConnection
            clsAppConfigSettings.WriteSetting("ConnectionString", strConnection)
        End If
    End Sub

    ''' <summary>Removes the station's database, or the one named, from the SQL Server stand-in's data folder.</summary>
    Friend Sub DropDatabase(Optional ByVal strName As String = Nothing)
        SqlClient.SqlConnection.ClearAllPools()
        IO.File.Delete(IO.Path.Combine(Environment.GetEnvironmentVariable("SYNOLIO_SQLDATA"), If(strName, gStrDatabaseName) & ".db"))
    End Sub

    ''' <summary>Runs SQL on the station's database and returns the first value.</summary>
    Friend Function Query(ByVal strSQL As String) As Object
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using cmdToExecute As New SqlClient.SqlCommand(strSQL, scConnection)
                Return cmdToExecute.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Sets the ADAM-4050 stand-in's input byte (bit 0, the entry switch: 0 closed).</summary>
    Friend Sub SetAdamInputs(ByVal strHex As String)
        IO.File.WriteAllText("adam-inputs", strHex & vbLf)
    End Sub

    ''' <summary>The ADAM-4050 stand-in's output byte (bit 0 the gate, bit 1 the warning).</summary>
    Friend Function AdamOutputs() As Integer
        Return Convert.ToInt32(IO.File.ReadAllText("adam-outputs").Trim(), 16)
    End Function

    ''' <summary>Writes to the far end of the tag reader's line.</summary>
    Friend Sub SendTag(ByVal strText As String)
        Using fsTag As New IO.FileStream("tag", IO.FileMode.Open, IO.FileAccess.Write)
            Dim bytText() As Byte = Text.Encoding.ASCII.GetBytes(strText)
            fsTag.Write(bytText, 0, bytText.Length)
        End Using
    End Sub

    ''' <summary>Waits up to intSeconds for blnCondition, failing the test with strWhat.</summary>
    Friend Sub WaitFor(ByVal blnCondition As Func(Of Boolean), ByVal strWhat As String, Optional ByVal intSeconds As Integer = 20)
        Dim dtEnd As Date = Now.AddSeconds(intSeconds)
        Do Until blnCondition()
            If Now > dtEnd Then
                Throw New TimeoutException("Waited in vain for " & strWhat)
            End If
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' Answers the next window captioned strCaption, from another thread, as the operator would:
    ''' actAnswer runs on the window's own thread.
    ''' </summary>
    Friend Sub Answer(ByVal strCaption As String, ByVal actAnswer As Action(Of Form))
        Dim thrAnswer As New Threading.Thread(Sub()
                                                  Dim frmFound As Form = Nothing
                                                  Dim dtEnd As Date = Now.AddSeconds(30)
                                                  Do Until frmFound IsNot Nothing OrElse Now > dtEnd
                                                      Threading.Thread.Sleep(50)
                                                      frmFound = FindForm(strCaption)
                                                  Loop
                                                  ' A window that never shows leaves the test's own checks to fail.
                                                  If frmFound IsNot Nothing Then
                                                      Try
                                                          frmFound.Invoke(actAnswer, frmFound)
                                                      Catch ex As Exception
                                                          Console.WriteLine("Answering " & strCaption & ": " & ex.ToString())
                                                      End Try
                                                  End If
                                              End Sub)
        thrAnswer.IsBackground = True
        thrAnswer.Start()
    End Sub

    ''' <summary>Runs a command of this machine and returns what it printed.</summary>
    Friend Function RunCommand(ByVal strCommand As String, ByVal strArguments As String) As String
        Dim psiCommand As New ProcessStartInfo(strCommand, strArguments)
        psiCommand.UseShellExecute = False
        psiCommand.RedirectStandardOutput = True
        Using prcCommand As Process = Process.Start(psiCommand)
            Dim strOutput As String = prcCommand.StandardOutput.ReadToEnd()
            prcCommand.WaitForExit()
            Return strOutput
        End Using
    End Function

    Friend Function FindForm(ByVal strCaption As String) As Form
        For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToArray()
            ' Until its handle exists, Mono runs Invoke on the calling thread.
            If frmOpen.Text = strCaption AndAlso frmOpen.Visible AndAlso frmOpen.IsHandleCreated Then
                Return frmOpen
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Clicks the button on frm whose text, without mnemonics, is strText.</summary>
    Friend Sub Click(ByVal frm As Control, ByVal strText As String)
        FindControl(Of Button)(frm, Function(btn) btn.Text.Replace("&", "") = strText).PerformClick()
    End Sub

    Friend Function FindControl(Of T As Control)(ByVal ctlParent As Control, ByVal blnMatch As Func(Of T, Boolean)) As T
        For Each ctlChild As Control In ctlParent.Controls
            If TypeOf ctlChild Is T AndAlso blnMatch(DirectCast(ctlChild, T)) Then
                Return DirectCast(ctlChild, T)
            End If
            Dim ctlFound As T = FindControl(Of T)(ctlChild, blnMatch)
            If ctlFound IsNot Nothing Then
                Return ctlFound
            End If
        Next
        Return Nothing
    End Function

End Module
