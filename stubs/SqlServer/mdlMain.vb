' Stand-in for Microsoft SQL Server (instance CYROFEN): start-up. Reads the command line, makes the
' data folder, and starts the TCP listener (TDS) and the UDP listener (SQL Server Browser lookup),
' both on 127.0.0.1 only.

''' <summary>
''' Entry point of the SQL Server stand-in.
''' </summary>
Module mdlMain

    ''' <summary>Name of the SQL Server instance this program stands in for.</summary>
    Public Const g_strInstanceName As String = "CYROFEN"

    ''' <summary>Version reported to clients (a SQL Server 2012 build, which speaks TDS 7.4).</summary>
    Public Const g_strServerVersion As String = "11.0.2100.60"

    ''' <summary>UDP port of the SQL Server Browser lookup.</summary>
    Private Const m_intBrowserPort As Integer = 1434

    ''' <summary>Number given to the next client connection, for the log.</summary>
    Private m_intNextConnectionNo As Integer = 0

    ''' <summary>
    ''' Runs the server: mono SqlServer.exe --port 14330 --data folder
    ''' </summary>
    ''' <param name="astrArgs">command line arguments</param>
    ''' <returns>exit code: 0 normal, 2 bad arguments, 1 failure</returns>
    Function Main(ByVal astrArgs() As String) As Integer
        Dim intPort As Integer = 0
        Dim strDataFolder As String = Nothing

        Dim intIndex As Integer = 0
        Do While intIndex < astrArgs.Length
            Dim strArg As String = astrArgs(intIndex)
            If strArg = "--port" AndAlso intIndex + 1 < astrArgs.Length Then
                Integer.TryParse(astrArgs(intIndex + 1), intPort)
                intIndex += 2
            ElseIf strArg = "--data" AndAlso intIndex + 1 < astrArgs.Length Then
                strDataFolder = astrArgs(intIndex + 1)
                intIndex += 2
            Else
                intPort = 0
                Exit Do
            End If
        Loop
        If intPort <= 0 OrElse intPort > 65535 OrElse String.IsNullOrEmpty(strDataFolder) Then
            Console.WriteLine("usage: mono SqlServer.exe --port <tcp port> --data <folder>")
            Return 2
        End If

        Try
            mdlCatalogs.Initialise(strDataFolder)

            Dim tlListener As New TcpListener(IPAddress.Loopback, intPort)
            tlListener.Start()

            Dim clsBrowser As New clsBrowserListener(m_intBrowserPort, intPort)
            clsBrowser.Start()

            Console.WriteLine("data folder " & mdlCatalogs.g_strDataFolder & ", TCP 127.0.0.1:" & intPort & _
                              ", browser UDP 127.0.0.1:" & m_intBrowserPort & ", instance " & g_strInstanceName)
            Console.WriteLine("listening")
            Console.Out.Flush()

            Do
                Dim tcClient As TcpClient = tlListener.AcceptTcpClient()
                Dim intConnectionNo As Integer = Interlocked.Increment(m_intNextConnectionNo)
                Dim clsConnection As New clsTdsConnection(tcClient, intConnectionNo)
                Dim thrClient As New Thread(AddressOf clsConnection.Run)
                thrClient.IsBackground = True
                thrClient.Name = "client " & intConnectionNo
                thrClient.Start()
            Loop
        Catch exc As Exception
            Console.WriteLine("server failed: " & exc.ToString())
            Return 1
        End Try
    End Function

End Module
