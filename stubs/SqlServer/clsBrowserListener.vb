' Stand-in for Microsoft SQL Server (instance CYROFEN): the SQL Server Browser lookup (MS-SQLR).
' Answers CLNT_UCAST_INST requests for the instance with the TCP port, on UDP 127.0.0.1 only.

''' <summary>
''' Answers SQL Server Browser instance lookups so that "host\CYROFEN" finds the TCP port.
''' </summary>
Public Class clsBrowserListener

    ''' <summary>Request: a single instance by name (CLNT_UCAST_INST).</summary>
    Private Const m_bytClntUcastInst As Byte = &H4

    ''' <summary>Response: SVR_RESP.</summary>
    Private Const m_bytSvrResp As Byte = &H5

    ''' <summary>UDP port listened on.</summary>
    Private m_intUdpPort As Integer

    ''' <summary>TCP port given in the answer.</summary>
    Private m_intTcpPort As Integer

    ''' <summary>The UDP socket.</summary>
    Private m_ucClient As UdpClient

    ''' <summary>
    ''' Makes a listener.
    ''' </summary>
    ''' <param name="intUdpPort">UDP port to listen on (1434)</param>
    ''' <param name="intTcpPort">TCP port of the TDS listener</param>
    Public Sub New(ByVal intUdpPort As Integer, ByVal intTcpPort As Integer)
        m_intUdpPort = intUdpPort
        m_intTcpPort = intTcpPort
    End Sub

    ''' <summary>
    ''' Binds the socket (so a failure shows at start-up) and starts answering on a background thread.
    ''' </summary>
    Public Sub Start()
        m_ucClient = New UdpClient(New IPEndPoint(IPAddress.Loopback, m_intUdpPort))
        Dim thrBrowser As New Thread(AddressOf Run)
        thrBrowser.IsBackground = True
        thrBrowser.Name = "browser"
        thrBrowser.Start()
    End Sub

    ''' <summary>
    ''' Receive loop: answers lookups for this instance, ignores everything else.
    ''' </summary>
    Private Sub Run()
        Do
            Try
                Dim ipeRemote As New IPEndPoint(IPAddress.Any, 0)
                Dim bytRequest() As Byte = m_ucClient.Receive(ipeRemote)
                If bytRequest.Length < 2 OrElse bytRequest(0) <> m_bytClntUcastInst Then
                    Console.WriteLine("browser: ignored a request of " & bytRequest.Length & " bytes from " & ipeRemote.ToString())
                    Continue Do
                End If

                ' The instance name follows the request byte, ended by NUL.
                Dim intEnd As Integer = Array.IndexOf(bytRequest, CByte(0), 1)
                If intEnd < 0 Then intEnd = bytRequest.Length
                Dim strInstance As String = Encoding.ASCII.GetString(bytRequest, 1, intEnd - 1)
                If Not String.Equals(strInstance, mdlMain.g_strInstanceName, StringComparison.OrdinalIgnoreCase) Then
                    Console.WriteLine("browser: no instance """ & strInstance & """ (asked by " & ipeRemote.ToString() & ")")
                    Continue Do
                End If

                Dim strAnswer As String = "ServerName;" & Environment.MachineName & _
                    ";InstanceName;" & mdlMain.g_strInstanceName & _
                    ";IsClustered;No;Version;" & mdlMain.g_strServerVersion & _
                    ";tcp;" & m_intTcpPort & ";;"
                Dim bytText() As Byte = Encoding.ASCII.GetBytes(strAnswer)
                Dim bytReply(bytText.Length + 2) As Byte
                bytReply(0) = m_bytSvrResp
                bytReply(1) = CByte(bytText.Length And &HFF)
                bytReply(2) = CByte((bytText.Length >> 8) And &HFF)
                Array.Copy(bytText, 0, bytReply, 3, bytText.Length)
                m_ucClient.Send(bytReply, bytReply.Length, ipeRemote)
                Console.WriteLine("browser: instance " & strInstance & " -> tcp " & m_intTcpPort & " (asked by " & ipeRemote.ToString() & ")")
            Catch exc As Exception
                Console.WriteLine("browser: " & exc.Message)
            End Try
        Loop
    End Sub

End Class
