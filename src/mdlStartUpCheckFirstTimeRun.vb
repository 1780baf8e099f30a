Imports System.Data.SqlClient
Imports System.Data
Imports System.IO

''' <summary>
''' Module-level fields are shared by every call, and each dialog step reuses frm and intResult.
''' </summary>
Module mdlStartUpCheckFirstTimeRun
    Dim frm As Form
    Dim intResult As DialogResult
    Private tempArr() As String = Nothing
    ''' <summary>
    ''' Set before each frmDatabaseConnectionLost is built, so a previous call's text never carries
    ''' over.
    ''' </summary>
    Private strText As String = ""

    ''' <summary>
    ''' Check to see if this is the first time run
    ''' </summary>
    ''' <param name="blnViewOnly">if true then only attempt to connect to database but do not request to create new, and if failure do not exit out, just return.  if false, the it will present option to re-enter db connection or allow user to create new database.  if failure, exit program</param>
    ''' <remarks></remarks>
    Public Sub CheckFirstTimeRun(ByVal blnViewOnly As Boolean)
        Try
            ' If the setting is Nothing, the whole check is skipped. "1" means the database is
            ' missing. Any other value is treated as a server that cannot be reached.
            If Not g_strFirstTimeRun Is Nothing Then
                If g_strFirstTimeRun.Equals("1") Then
                    strText = "Server / Database Not Found !!!" & vbCrLf & vbCrLf & _
                    "Please select one of the following options: "

                    frm = New frmDatabaseConnectionLost(strText, True)
                    intResult = frm.ShowDialog()
                    ' In this dialog, Yes means change the connection and OK means create the
                    ' database. Any other result counts as cancel.
                    If intResult = Windows.Forms.DialogResult.Yes Then
                        'change database connection
                        frm = New frmDatabaseConnection(gStrSoftwareVersion)
                        intResult = frm.ShowDialog()
                        If intResult = Windows.Forms.DialogResult.No Then
                            If blnViewOnly = False Then
                                MessageBox.Show("User aborted operation! Exiting Program!", "Connecting To Database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ' Kill ends the process at once, so nothing after this line in the
                                ' sub runs.
                                Process.GetCurrentProcess.Kill()
                            End If
                        ElseIf intResult = DialogResult.Yes Then
                            MessageBox.Show("Connection string saved. You must restart program to activate new setting", "Save Connection String", MessageBoxButtons.OK, _
                                            MessageBoxIcon.Information)
                            ' ShowDialog, unlike Application.Run, works when a message loop is
                            ' already running on this thread. The restart screen ends this process.
                            Call New frmRestartScreen().ShowDialog()
                            Exit Sub

                        End If
                    ElseIf intResult = Windows.Forms.DialogResult.OK Then
                        'create database based on user input
                        Dim strErrMessage As String = ""
                        Dim strConnection As String = ""
                        ' Only "single", in any case, uses the local-instance routines. Every
                        ' other version goes to the enterprise dialog.
                        If gStrSoftwareVersion.ToLower.Equals("single") Then
                            ' The database must exist before the tables, because the table
                            ' connection opens gStrDatabaseName directly.
                            If CreateDatabaseForSingle(strErrMessage) Then
                                If CreateTablesForSingle(strErrMessage, strConnection) Then
                                    ' Settings change only after both steps succeed. On either
                                    ' failure FirstRun stays "1", so the next start asks again.
                                    g_strConnectionString = strConnection
                                    clsAppConfigSettings.WriteSetting("ConnectionString", g_strConnectionString)
                                    ' Both the global and the stored setting are cleared, so
                                    ' neither this session nor the next start repeats the prompt.
                                    g_strFirstTimeRun = "0"
                                    clsAppConfigSettings.WriteSetting("FirstRun", "0")
                                    MsgBox("Database and Tables Created. You need to exit and restart application to apply new settings !", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Create New Database")
                                    Call New frmRestartScreen().ShowDialog()
                                Else
                                    MsgBox("Failed to create Tables !" & vbCrLf & strErrMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Create New Database")
                                End If
                            Else
                                MsgBox("Failed to create Database !" & vbCrLf & strErrMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Create New Database")
                            End If
                        Else

                            frm = New frmDatabaseEnterprise


                            intResult = frm.ShowDialog()
                            ' Only Yes counts as success. Any other result falls through with
                            ' FirstRun unchanged.
                            If intResult = DialogResult.Yes Then
                                g_strFirstTimeRun = "0"
                                clsAppConfigSettings.WriteSetting("FirstRun", "0")
                                MsgBox("Database and Tables Created. You need to exit and restart application to apply new settings !", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Create New Database")
                                Call New frmRestartScreen().ShowDialog()

                            End If


                        End If

                    Else
                        'user clicked cancel
                        If blnViewOnly = False Then
                            ' This also covers No and closing the dialog. In view-only mode it
                            ' returns with nothing changed.
                            MessageBox.Show("User aborted operation! Exiting Program!", "Connecting To Database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Process.GetCurrentProcess.Kill()
                        End If

                    End If

                Else
                    ' In view-only mode the caller carries on, even if the user declines.
                    If blnViewOnly = False Then
                        strText = "System can not connect to Database Server. Please check your connection. Check your cables. Make sure you are connected to the network. Do you want to re-configure Database Settings now?"
                    Else
                        strText = "Do you want to re-configure Database Settings now?"
                    End If
                    frm = New frmDatabaseConnectionLost(strText, False)
                    intResult = frm.ShowDialog()
                    If intResult = Windows.Forms.DialogResult.Yes Then
                        frm = New frmDatabaseConnection(gStrSoftwareVersion)
                        intResult = frm.ShowDialog()
                        If intResult = Windows.Forms.DialogResult.Yes Then
                            MessageBox.Show("Database Settings has been changed. You must restart program to apply", "Database Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            Dim objRestart As frmRestartScreen = New frmRestartScreen
                            objRestart.ShowDialog()

                            Exit Sub
                        Else
                            If blnViewOnly = False Then
                                MessageBox.Show("User aborted operation! Exiting Program!", "Connecting To Database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Process.GetCurrentProcess.Kill()
                            End If
                            Exit Sub
                        End If

                    Else
                        If blnViewOnly = False Then
                            MessageBox.Show("User aborted operation! Exiting Program!", "Connecting To Database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Process.GetCurrentProcess.Kill()
                        End If
                        Exit Sub
                    End If


                End If
            End If
        Catch ex As Exception
            ' Errors from any dialog, file or SQL step are shown. When blnViewOnly is False the
            ' program then exits, as on any other failure here.
            MessageBox.Show("First Time Run Check: " & ex.Message)
            If blnViewOnly = False Then
                Process.GetCurrentProcess.Kill()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Create a single user database based on the CreateDB SQL file.  Assumes standard CYROFEN instance / user
    ''' </summary>
    ''' <param name="ErrorMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDatabaseForSingle(ByRef ErrorMessage As String) As Boolean
        Dim blnResult As Boolean = True
        Dim strConnect As String
        Dim strText As String = ""
        ' This connects to master because the database does not exist yet. The database name comes
        ' from the script, not from this string.
        strConnect = "Data Source=" & Environment.MachineName & "\CYROFEN;Initial Catalog=master;Persist Security Info=True;User ID=sa;Password=" & g_strSAPassword

        Try
            strText = GetFileContents(gStrCreateDBFilePath)
            ' An empty script, which includes an unreadable file, returns False without setting
            ' ErrorMessage, so the caller shows no detail.
            If strText.Length > 0 Then

                ' GO is a client batch separator, not T-SQL. Removing it lets the script go in one
                ' command. Only GO standing alone on its line, in upper case, is removed.
                strText = Text.RegularExpressions.Regex.Replace(strText, "^\s*GO\s*$", vbCrLf, Text.RegularExpressions.RegexOptions.Multiline)
                ' The preset file and log paths written in the script are swapped for the
                ' configured locations.
                strText = strText.Replace(g_strPresetDBFilePath, gStrDBFilePath)
                strText = strText.Replace(g_strPresetDBLogPath, gStrDBLogPath)

                ' The whole script is a single batch. If a later statement fails, earlier ones may
                ' already have run when the exception is caught.
                SQLHelper.ExecuteNonQuery(strConnect, CommandType.Text, strText)
            Else
                blnResult = False
            End If
        Catch ex As Exception
            blnResult = False
            ErrorMessage = ex.Message
        End Try
        Return blnResult

    End Function

    ''' <summary>
    ''' Create a single user database based on the CreateDB SQL file.  Assumes admin connecting from separate machine and is using non standard instance.  Database name, user name, and password all specified by user.
    ''' </summary>
    ''' <param name="ErrorMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDatabaseForEnterprise(ByRef ErrorMessage As String, ByVal strServer As String, ByVal strDBName As String, ByVal strUser As String, ByVal strPass As String) As Boolean

        Dim blnResult As Boolean = True
        Dim strConnect As String


        ' Same steps as the single version, but with the server and login the user entered.
        strConnect = New SqlConnectionStringBuilder With {.DataSource = strServer, .InitialCatalog = "master", .PersistSecurityInfo = True, .UserID = strUser, .Password = strPass}.ConnectionString

        Dim strText As String = ""

        Try
            strText = GetFileContents(gStrCreateDBFilePath)
            If strText.Length > 0 Then
                strText = Text.RegularExpressions.Regex.Replace(strText, "^\s*GO\s*$", vbCrLf, Text.RegularExpressions.RegexOptions.Multiline)
                strText = strText.Replace(g_strPresetDBFilePath, gStrDBFilePath)
                strText = strText.Replace(g_strPresetDBLogPath, gStrDBLogPath)
                ' The script creates the configured database; the name the user entered takes its
                ' place, as the tables are then created in that database.
                strText = strText.Replace("[" & gStrDatabaseName & "]", "[" & strDBName & "]")

                SQLHelper.ExecuteNonQuery(strConnect, CommandType.Text, strText)
            Else
                blnResult = False
            End If
        Catch ex As Exception
            blnResult = False
            ErrorMessage = ex.Message
        End Try
        Return blnResult

    End Function
    ''' <summary>
    ''' Create a single user table based on the CreateTable SQL file.  Assumes standard CYROFEN instance / user.  Needs to be used after db has been created...
    ''' </summary>
    ''' <param name="ErrorMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateTablesForSingle(ByRef ErrorMessage As String, ByRef ConnectionString As String) As Boolean
        Dim blnResult As Boolean = True
        Dim strConnect As String
        Dim strText As String = ""
        ' Unlike database creation, this opens the new database itself, so it must already exist.
        strConnect = "Data Source=" & Environment.MachineName & "\CYROFEN;Initial Catalog=" & gStrDatabaseName & ";Persist Security Info=True;User ID=sa;Password=" & g_strSAPassword

        Try
            strText = GetFileContents(gStrCreateTableFilePath)
            If strText.Length > 0 Then
                ' The table script needs only GO removed; it contains no file paths.
                strText = Text.RegularExpressions.Regex.Replace(strText, "^\s*GO\s*$", vbCrLf, Text.RegularExpressions.RegexOptions.Multiline)

                SQLHelper.ExecuteNonQuery(strConnect, CommandType.Text, strText)
                ' ConnectionString is written only on success, so on failure the caller's value is
                ' left as it was.
                ConnectionString = strConnect
            Else
                blnResult = False
            End If
        Catch ex As Exception
            blnResult = False
            ErrorMessage = ex.Message
        End Try
        Return blnResult
    End Function
    ''' <summary>
    ''' Create a single user table based on the CreateTable SQL file.  Assumes admin connecting from separate machine and is using non standard instance.  Database name, user name, and password all specified by user.
    ''' </summary>
    ''' <param name="ErrorMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateTablesForEnterprise(ByRef ErrorMessage As String, ByRef ConnectionString As String, ByVal strServer As String, ByVal strDBName As String, ByVal strUser As String, ByVal strPass As String) As Boolean
        Dim blnResult As Boolean = True
        Dim strConnect As String
        Dim strText As String = ""
        strConnect = New SqlConnectionStringBuilder With {.DataSource = strServer, .InitialCatalog = strDBName, .PersistSecurityInfo = True, .UserID = strUser, .Password = strPass}.ConnectionString

        Try
            strText = GetFileContents(gStrCreateTableFilePath)
            If strText.Length > 0 Then
                strText = Text.RegularExpressions.Regex.Replace(strText, "^\s*GO\s*$", vbCrLf, Text.RegularExpressions.RegexOptions.Multiline)

                SQLHelper.ExecuteNonQuery(strConnect, CommandType.Text, strText)
                ' ConnectionString is written only on success, so on failure the caller's value is
                ' left as it was.
                ConnectionString = strConnect
            Else
                blnResult = False
            End If
        Catch ex As Exception
            blnResult = False
            ErrorMessage = ex.Message
        End Try
        Return blnResult
    End Function
    ''' <summary>
    ''' Retrieves the contents of a file based on where its located at (FullPath).  File contents returned as a single large string.  Mostly used by create database functions
    ''' </summary>
    ''' <param name="FullPath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFileContents(ByVal FullPath As String) As String
        ' On any read error a message is shown and "" is returned. Callers treat "" as failure.
        Dim strContents As String = ""
        Dim objReader As StreamReader

        Try
            objReader = New StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()

            Return strContents

        Catch Ex As Exception
            MessageBox.Show("mdlStartUpCheckFirstTimeRun (GetFileContents) - " & Ex.Message)
        End Try
        Return strContents
    End Function



End Module
