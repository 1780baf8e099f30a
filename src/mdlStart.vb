''' <summary>
''' The program's start and the globals every part of the station reads. Each setting global is
''' loaded from the appSettings key of the same name without its prefix.
''' </summary>
Module mdlStart

    Public g_strConnectionString As String
    Public g_strFirstTimeRun As String
    Public gStrSoftwareVersion As String
    Public gStrDatabaseName As String
    Public gStrCreateDBFilePath As String
    Public gStrCreateTableFilePath As String
    Public gStrDBFilePath As String
    Public gStrDBLogPath As String
    ''' <summary>The sa password of the single version's standard CYROFEN instance.</summary>
    Public g_strSAPassword As String

    Public g_strTagPortName As String
    Public g_strTagBaud As String
    Public g_strTagDatabits As String
    Public g_strTagParity As String
    Public g_strTagStopBits As String
    Public g_strRFIDLength As String

    Public g_strAdamPortName As String
    Public g_strSwitchPort As String
    Public g_strGatePort As String
    Public g_strWarningPort As String

    Public g_strPollingTime As String
    Public g_strDisplayTime As String
    Public g_strTimeOut As String

    ''' <summary>
    ''' The data and log file paths written in CreateDB.sql. The create routines swap them for
    ''' gStrDBFilePath and gStrDBLogPath.
    ''' </summary>
    Public Const g_strPresetDBFilePath As String = "C:\Program Files\Microsoft SQL Server\MSSQL\Data\KnockingBox.mdf"
    Public Const g_strPresetDBLogPath As String = "C:\Program Files\Microsoft SQL Server\MSSQL\Data\KnockingBox_log.ldf"

    ' Read only by clsRobotGearUSBBoard and clsScaleSerial; their callers set them.
    Public g_strSerialPortName As String
    Public g_strSerialBaudRate As String
    Public g_strSerialDatabit As String
    Public g_strSerialStopBit As String
    Public g_strSerialHandshake As String
    Public g_strParity As String
    Public g_strSerialScaleHeader As String
    Public g_strSerialScaleTerminator As String
    Public g_strSerialBaud As String
    Public g_strSerialDatabits As String
    Public g_strSerialParity As String
    Public g_strSerialStopBits As String
    Public g_strSerialTimeOut As String

    Private ReadOnly m_objLogLock As New Object

    ''' <summary>
    ''' Reads the settings, offers the first-run database setup when FirstRun is "1" or the
    ''' database cannot be opened, then runs the main window.
    ''' </summary>
    Public Sub Main()
        Call LoadSettings()

        If g_strFirstTimeRun = "1" OrElse CanOpenDatabase() = False Then
            Call CheckFirstTimeRun(False)
        End If

        ' The message loop runs without a main form: the window closes while its cycle pumps
        ' messages itself, and the cycle then ends the loop with Application.ExitThread.
        Dim frmMain As New frmKnockingBoxAuto_SerialNet
        frmMain.Show()
        Application.Run()
    End Sub

    ''' <summary>
    ''' Loads every setting global from the program's appSettings.
    ''' </summary>
    Public Sub LoadSettings()
        g_strConnectionString = clsAppConfigSettings.ReadSetting("ConnectionString")
        g_strFirstTimeRun = clsAppConfigSettings.ReadSetting("FirstRun")
        gStrSoftwareVersion = clsAppConfigSettings.ReadSetting("SoftwareVersion")
        gStrDatabaseName = clsAppConfigSettings.ReadSetting("DatabaseName")
        gStrCreateDBFilePath = clsAppConfigSettings.ReadSetting("CreateDBFilePath")
        gStrCreateTableFilePath = clsAppConfigSettings.ReadSetting("CreateTableFilePath")
        gStrDBFilePath = clsAppConfigSettings.ReadSetting("DBFilePath")
        gStrDBLogPath = clsAppConfigSettings.ReadSetting("DBLogPath")
        g_strSAPassword = clsAppConfigSettings.ReadSetting("SAPassword")

        g_strTagPortName = clsAppConfigSettings.ReadSetting("TagPortName")
        g_strTagBaud = clsAppConfigSettings.ReadSetting("TagBaud")
        g_strTagDatabits = clsAppConfigSettings.ReadSetting("TagDatabits")
        g_strTagParity = clsAppConfigSettings.ReadSetting("TagParity")
        g_strTagStopBits = clsAppConfigSettings.ReadSetting("TagStopBits")
        g_strRFIDLength = clsAppConfigSettings.ReadSetting("RFIDLength")

        g_strAdamPortName = clsAppConfigSettings.ReadSetting("AdamPortName")
        g_strSwitchPort = clsAppConfigSettings.ReadSetting("SwitchPort")
        g_strGatePort = clsAppConfigSettings.ReadSetting("GatePort")
        g_strWarningPort = clsAppConfigSettings.ReadSetting("WarningPort")

        g_strPollingTime = clsAppConfigSettings.ReadSetting("PollingTime")
        g_strDisplayTime = clsAppConfigSettings.ReadSetting("DisplayTime")
        g_strTimeOut = clsAppConfigSettings.ReadSetting("TimeOut")
    End Sub

    ''' <summary>
    ''' True when the database named by g_strConnectionString can be opened.
    ''' </summary>
    Friend Function CanOpenDatabase() As Boolean
        Try
            Using conCheck As New SqlClient.SqlConnection(g_strConnectionString)
                conCheck.Open()
            End Using
            Return True
        Catch ex As Exception
            Logging("CanOpenDatabase - " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends a time-stamped line to SynoLio.log beside the program.
    ''' </summary>
    Public Sub Logging(ByVal strMessage As String)
        Dim strLogPath As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(mdlStart).Assembly.Location), "SynoLio.log")
        Try
            SyncLock m_objLogLock
                IO.File.AppendAllText(strLogPath, Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & strMessage & Environment.NewLine)
            End SyncLock
        Catch ex As Exception
            Console.Error.WriteLine(strMessage)
        End Try
    End Sub

End Module
