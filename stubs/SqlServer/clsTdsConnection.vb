' Stand-in for Microsoft SQL Server (instance CYROFEN): one client connection speaking TDS 7.4
' (MS-TDS): PRELOGIN without encryption, LOGIN7, SQL batches and sp_executesql RPC requests. Each
' connection has its own SQLite connection to the catalog it logged in to.

''' <summary>
''' Serves one client connection on its own thread.
''' </summary>
Public Class clsTdsConnection

    ' packet types
    Private Const m_bytPacketSqlBatch As Byte = &H1
    Private Const m_bytPacketRpc As Byte = &H3
    Private Const m_bytPacketReply As Byte = &H4
    Private Const m_bytPacketAttention As Byte = &H6
    Private Const m_bytPacketLogin7 As Byte = &H10
    Private Const m_bytPacketPreLogin As Byte = &H12

    ' tokens
    Private Const m_bytTokenColMetadata As Byte = &H81
    Private Const m_bytTokenRow As Byte = &HD1
    Private Const m_bytTokenDone As Byte = &HFD
    Private Const m_bytTokenDoneProc As Byte = &HFE
    Private Const m_bytTokenDoneInProc As Byte = &HFF
    Private Const m_bytTokenError As Byte = &HAA
    Private Const m_bytTokenEnvChange As Byte = &HE3
    Private Const m_bytTokenLoginAck As Byte = &HAD
    Private Const m_bytTokenReturnStatus As Byte = &H79

    ' DONE status bits
    Private Const m_intDoneMore As Integer = &H1
    Private Const m_intDoneError As Integer = &H2
    Private Const m_intDoneCount As Integer = &H10
    Private Const m_intDoneAttention As Integer = &H20

    ' data types
    Private Const m_bytTypeGuid As Byte = &H24
    Private Const m_bytTypeIntN As Byte = &H26
    Private Const m_bytTypeBitN As Byte = &H68
    Private Const m_bytTypeDecimalN As Byte = &H6A
    Private Const m_bytTypeNumericN As Byte = &H6C
    Private Const m_bytTypeDateTimeN As Byte = &H6F
    Private Const m_bytTypeBigVarChar As Byte = &HA7
    Private Const m_bytTypeNVarChar As Byte = &HE7

    ''' <summary>Id of sp_executesql in an RPC request.</summary>
    Private Const m_intProcExecuteSql As Integer = 10

    ''' <summary>SQL_Latin1_General_CP1_CI_AS (LCID 0x0409, code page 1252).</summary>
    Private Shared ReadOnly m_bytCollation() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    ''' <summary>Day 0 of the datetime type.</summary>
    Private Shared ReadOnly m_dtBaseDate As New DateTime(1900, 1, 1)

    ''' <summary>Text forms of stored dates that are read back.</summary>
    Private Shared ReadOnly m_astrDateFormats() As String = {"yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", _
        "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.fff", "yyyy-MM-ddTHH:mm:ss"}

    ''' <summary>A result column: its name and TDS type.</summary>
    Private Class clsColumn
        ''' <summary>Column name ("" for a computed column).</summary>
        Public StrName As String
        ''' <summary>TDS type byte.</summary>
        Public BytType As Byte
        ''' <summary>Maximum length in bytes (TYPE_INFO).</summary>
        Public IntLength As Integer
        ''' <summary>Precision of a decimal.</summary>
        Public BytPrecision As Byte
        ''' <summary>Scale of a decimal.</summary>
        Public BytScale As Byte
    End Class

    ''' <summary>The client's TCP connection.</summary>
    Private m_tcClient As TcpClient
    ''' <summary>Its stream.</summary>
    Private m_nsStream As NetworkStream
    ''' <summary>Number of the connection, for the log.</summary>
    Private m_intConnectionNo As Integer
    ''' <summary>Packet size for replies: 4096 until the login agrees another.</summary>
    Private m_intPacketSize As Integer = 4096
    ''' <summary>Packet id of the next reply packet.</summary>
    Private m_bytPacketId As Byte = 1
    ''' <summary>Catalog logged in to ("" before login).</summary>
    Private m_strCatalog As String = ""
    ''' <summary>SQLite connection to the catalog's file.</summary>
    Private m_sqlConnection As SqliteConnection

    ''' <summary>
    ''' Takes an accepted client.
    ''' </summary>
    ''' <param name="tcClient">the accepted TCP client</param>
    ''' <param name="intConnectionNo">number of the connection, for the log</param>
    Public Sub New(ByVal tcClient As TcpClient, ByVal intConnectionNo As Integer)
        m_tcClient = tcClient
        m_intConnectionNo = intConnectionNo
    End Sub

    ''' <summary>Start of each log line of this connection.</summary>
    Private Function LogPrefix() As String
        Return "#" & m_intConnectionNo & " " & If(m_strCatalog = "", "-", m_strCatalog) & ": "
    End Function

    ''' <summary>
    ''' Serves requests until the client closes the connection.
    ''' </summary>
    Public Sub Run()
        Try
            m_tcClient.NoDelay = True
            m_nsStream = m_tcClient.GetStream()
            Console.WriteLine(LogPrefix() & "connected from " & m_tcClient.Client.RemoteEndPoint.ToString())
            Do
                Dim bytType As Byte
                Dim bytMessage() As Byte = ReadMessage(bytType)
                If bytMessage Is Nothing Then Exit Do
                Select Case bytType
                    Case m_bytPacketPreLogin
                        SendPreLoginReply()
                    Case m_bytPacketLogin7
                        If Not HandleLogin(bytMessage) Then Exit Do
                    Case m_bytPacketSqlBatch
                        HandleSqlBatch(bytMessage)
                    Case m_bytPacketRpc
                        HandleRpc(bytMessage)
                    Case m_bytPacketAttention
                        ' Requests are answered whole before the next is read; just acknowledge.
                        Dim msReply As New MemoryStream
                        Dim bwReply As New BinaryWriter(msReply)
                        WriteDone(bwReply, m_bytTokenDone, m_intDoneAttention, 0, 0)
                        SendMessage(msReply.ToArray())
                    Case Else
                        ' Requests of other types, such as bulk load or transaction manager
                        ' requests, get error 40000 here, while SQL Server accepts them.
                        Console.WriteLine(LogPrefix() & "request type 0x" & bytType.ToString("X2") & " is not supported")
                        Dim msReply As New MemoryStream
                        Dim bwReply As New BinaryWriter(msReply)
                        WriteError(bwReply, 40000, 11, "This server does not support request type 0x" & bytType.ToString("X2") & ".")
                        WriteDone(bwReply, m_bytTokenDone, m_intDoneError, 0, 0)
                        SendMessage(msReply.ToArray())
                End Select
            Loop
        Catch exc As IOException
            Console.WriteLine(LogPrefix() & "connection lost: " & exc.Message)
        Catch exc As Exception
            Console.WriteLine(LogPrefix() & "connection failed: " & exc.ToString())
        Finally
            Try
                If m_sqlConnection IsNot Nothing Then m_sqlConnection.Dispose()
                m_tcClient.Close()
            Catch exc As Exception
                Console.WriteLine(LogPrefix() & "close failed: " & exc.Message)
            End Try
            Console.WriteLine(LogPrefix() & "disconnected")
        End Try
    End Sub

#Region "Packets"

    ''' <summary>
    ''' Reads one message, joining its packets up to the one marked end-of-message. The header's
    ''' reset-connection bits are accepted and ignored.
    ''' </summary>
    ''' <param name="bytType">receives the packet type</param>
    ''' <returns>the message data, or Nothing when the client has closed the connection</returns>
    Private Function ReadMessage(ByRef bytType As Byte) As Byte()
        Dim msMessage As New MemoryStream
        Dim bytHeader(7) As Byte
        Do
            If Not ReadExactly(bytHeader, 8) Then Return Nothing
            bytType = bytHeader(0)
            Dim bytStatus As Byte = bytHeader(1)
            Dim intLength As Integer = (CInt(bytHeader(2)) << 8) Or CInt(bytHeader(3))
            If intLength < 8 Then Throw New IOException("bad packet length " & intLength)
            If intLength > 8 Then
                Dim bytData(intLength - 9) As Byte
                If Not ReadExactly(bytData, intLength - 8) Then Return Nothing
                msMessage.Write(bytData, 0, bytData.Length)
            End If
            If (bytStatus And 1) <> 0 Then Exit Do
        Loop
        Return msMessage.ToArray()
    End Function

    ''' <summary>
    ''' Reads exactly intCount bytes.
    ''' </summary>
    ''' <returns>False if the connection closed first</returns>
    Private Function ReadExactly(ByVal bytBuffer() As Byte, ByVal intCount As Integer) As Boolean
        Dim intDone As Integer = 0
        Do While intDone < intCount
            Dim intRead As Integer = m_nsStream.Read(bytBuffer, intDone, intCount - intDone)
            If intRead <= 0 Then Return False
            intDone += intRead
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Sends a reply message, cut into packets of the agreed packet size.
    ''' </summary>
    ''' <param name="bytPayload">the tokens of the reply</param>
    Private Sub SendMessage(ByVal bytPayload() As Byte)
        Dim intMaxData As Integer = m_intPacketSize - 8
        Dim intOffset As Integer = 0
        Do
            Dim intChunk As Integer = Math.Min(intMaxData, bytPayload.Length - intOffset)
            Dim blnLast As Boolean = intOffset + intChunk >= bytPayload.Length
            Dim intLength As Integer = intChunk + 8
            Dim bytPacket(intLength - 1) As Byte
            bytPacket(0) = m_bytPacketReply
            bytPacket(1) = If(blnLast, CByte(1), CByte(0))
            bytPacket(2) = CByte((intLength >> 8) And &HFF)
            bytPacket(3) = CByte(intLength And &HFF)
            bytPacket(6) = m_bytPacketId
            m_bytPacketId = CByte((CInt(m_bytPacketId) + 1) And &HFF)
            Array.Copy(bytPayload, intOffset, bytPacket, 8, intChunk)
            m_nsStream.Write(bytPacket, 0, bytPacket.Length)
            intOffset += intChunk
            If blnLast Then Exit Do
        Loop
        m_nsStream.Flush()
    End Sub

#End Region

#Region "Pre-login and login"

    ''' <summary>
    ''' PRELOGIN reply: VERSION, ENCRYPTION = NOT_SUP (so no TLS), INSTOPT, THREADID, MARS.
    ''' </summary>
    Private Sub SendPreLoginReply()
        Dim avVersion() As String = mdlMain.g_strServerVersion.Split("."c)
        Dim intBuild As Integer = CInt(avVersion(2))
        Dim abytOptions()() As Byte = { _
            New Byte() {CByte(avVersion(0)), CByte(avVersion(1)), CByte((intBuild >> 8) And &HFF), CByte(intBuild And &HFF), 0, 0}, _
            New Byte() {&H2}, _
            New Byte() {&H0}, _
            New Byte() {0, 0, 0, 0}, _
            New Byte() {&H0}}
        Dim msReply As New MemoryStream
        Dim intOffset As Integer = abytOptions.Length * 5 + 1
        For intOption As Integer = 0 To abytOptions.Length - 1
            msReply.WriteByte(CByte(intOption))
            msReply.WriteByte(CByte((intOffset >> 8) And &HFF))
            msReply.WriteByte(CByte(intOffset And &HFF))
            msReply.WriteByte(CByte((abytOptions(intOption).Length >> 8) And &HFF))
            msReply.WriteByte(CByte(abytOptions(intOption).Length And &HFF))
            intOffset += abytOptions(intOption).Length
        Next
        msReply.WriteByte(&HFF)
        For Each bytOption() As Byte In abytOptions
            msReply.Write(bytOption, 0, bytOption.Length)
        Next
        SendMessage(msReply.ToArray())
    End Sub

    ''' <summary>
    ''' LOGIN7: any user and password are accepted; the catalog (Database field, master if empty)
    ''' must exist, else the login is refused with error 4060 as SQL Server refuses it.
    ''' </summary>
    ''' <param name="bytLogin">the LOGIN7 message</param>
    ''' <returns>False if the login was refused (the connection is then closed)</returns>
    Private Function HandleLogin(ByVal bytLogin() As Byte) As Boolean
        Dim intRequestedSize As Integer = BitConverter.ToInt32(bytLogin, 8)
        Dim strUser As String = ReadLoginString(bytLogin, 40)
        Dim strDatabase As String = ReadLoginString(bytLogin, 68)
        ' SQL Server opens the login's default database when the Database field is empty, and that
        ' need not be master; this stub always falls back to master.
        If strDatabase = "" Then strDatabase = "master"

        Dim msReply As New MemoryStream
        Dim bwReply As New BinaryWriter(msReply)
        Dim strCatalog As String = mdlCatalogs.FindCatalog(strDatabase)
        If strCatalog Is Nothing Then
            Console.WriteLine(LogPrefix() & "login of " & strUser & " refused: no catalog " & strDatabase)
            WriteError(bwReply, 4060, 11, "Cannot open database """ & strDatabase & """ requested by the login. The login failed.")
            WriteDone(bwReply, m_bytTokenDone, m_intDoneError, 0, 0)
            SendMessage(msReply.ToArray())
            Return False
        End If

        Try
            m_sqlConnection = mdlCatalogs.OpenCatalog(strCatalog)
        Catch exc As Exception
            Console.WriteLine(LogPrefix() & "cannot open catalog " & strCatalog & ": " & exc.Message)
            WriteError(bwReply, 4060, 11, "Cannot open database """ & strDatabase & """ requested by the login. The login failed.")
            WriteDone(bwReply, m_bytTokenDone, m_intDoneError, 0, 0)
            SendMessage(msReply.ToArray())
            Return False
        End Try
        m_strCatalog = strCatalog

        Dim intPacketSize As Integer = If(intRequestedSize <= 0, 4096, Math.Max(512, Math.Min(32767, intRequestedSize)))
        WriteEnvChange(bwReply, 1, strCatalog, "master")
        ' SQL collation (type 7): new value 5 bytes, old value empty
        Dim bytCollationChange As New List(Of Byte)
        bytCollationChange.Add(7)
        bytCollationChange.Add(CByte(m_bytCollation.Length))
        bytCollationChange.AddRange(m_bytCollation)
        bytCollationChange.Add(0)
        bwReply.Write(m_bytTokenEnvChange)
        bwReply.Write(CUShort(bytCollationChange.Count))
        bwReply.Write(bytCollationChange.ToArray())
        WriteEnvChange(bwReply, 4, intPacketSize.ToString(CultureInfo.InvariantCulture), m_intPacketSize.ToString(CultureInfo.InvariantCulture))

        ' LOGINACK: SQL_TSQL interface, TDS 7.4 (bytes 74 00 00 04), program name and version
        Dim msAck As New MemoryStream
        Dim bwAck As New BinaryWriter(msAck)
        bwAck.Write(CByte(1))
        ' The TDS version sent back is always 7.4, whatever the client asked for in LOGIN7, while
        ' SQL Server answers with the version it agrees with the client.
        bwAck.Write(New Byte() {&H74, &H0, &H0, &H4})
        WriteBVarChar(bwAck, "Microsoft SQL Server")
        Dim avVersion() As String = mdlMain.g_strServerVersion.Split("."c)
        Dim intBuild As Integer = CInt(avVersion(2))
        bwAck.Write(New Byte() {CByte(avVersion(0)), CByte(avVersion(1)), CByte((intBuild >> 8) And &HFF), CByte(intBuild And &HFF)})
        bwReply.Write(m_bytTokenLoginAck)
        bwReply.Write(CUShort(msAck.Length))
        bwReply.Write(msAck.ToArray())

        WriteDone(bwReply, m_bytTokenDone, 0, 0, 0)
        SendMessage(msReply.ToArray())
        m_intPacketSize = intPacketSize
        Console.WriteLine(LogPrefix() & "login of " & strUser & " to " & strCatalog & ", packet size " & intPacketSize)
        Return True
    End Function

    ''' <summary>
    ''' Reads a string of LOGIN7 through its offset/length pair (length in characters).
    ''' </summary>
    Private Function ReadLoginString(ByVal bytLogin() As Byte, ByVal intPairPos As Integer) As String
        Dim intOffset As Integer = BitConverter.ToUInt16(bytLogin, intPairPos)
        Dim intChars As Integer = BitConverter.ToUInt16(bytLogin, intPairPos + 2)
        If intChars = 0 OrElse intOffset + intChars * 2 > bytLogin.Length Then Return ""
        Return Encoding.Unicode.GetString(bytLogin, intOffset, intChars * 2)
    End Function

#End Region

#Region "Requests"

    ''' <summary>
    ''' SQL batch: ALL_HEADERS, then the UTF-16 text.
    ''' </summary>
    Private Sub HandleSqlBatch(ByVal bytMessage() As Byte)
        Dim intHeaders As Integer = 0
        If bytMessage.Length >= 4 Then intHeaders = BitConverter.ToInt32(bytMessage, 0)
        If intHeaders < 4 OrElse intHeaders > bytMessage.Length Then intHeaders = 0
        Dim strSql As String = Encoding.Unicode.GetString(bytMessage, intHeaders, bytMessage.Length - intHeaders)
        ExecuteSql(strSql, New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase), False)
    End Sub

    ''' <summary>
    ''' RPC request for sp_executesql: @stmt, @params, then the named typed parameters.
    ''' </summary>
    Private Sub HandleRpc(ByVal bytMessage() As Byte)
        Dim strSql As String = Nothing
        Dim dicParams As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Try
            Using msRequest As New MemoryStream(bytMessage)
                Dim brRequest As New BinaryReader(msRequest)
                msRequest.Position = brRequest.ReadInt32() ' skip ALL_HEADERS
                Dim intNameLength As Integer = brRequest.ReadUInt16()
                Dim strProc As String
                If intNameLength = &HFFFF Then
                    Dim intProcId As Integer = brRequest.ReadUInt16()
                    strProc = If(intProcId = m_intProcExecuteSql, "sp_executesql", "procedure id " & intProcId)
                Else
                    strProc = Encoding.Unicode.GetString(brRequest.ReadBytes(intNameLength * 2))
                End If
                ' Only sp_executesql is served, by id or by name. Every other procedure gets error
                ' 2812 here, even one that SQL Server would run.
                If Not String.Equals(strProc, "sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                    Throw New clsSqlServerException(2812, "Could not find stored procedure '" & strProc & "'.")
                End If
                brRequest.ReadUInt16() ' option flags

                Dim intIndex As Integer = 0
                Do While msRequest.Position < msRequest.Length
                    Dim strName As String = Encoding.Unicode.GetString(brRequest.ReadBytes(brRequest.ReadByte() * 2))
                    brRequest.ReadByte() ' status flags
                    Dim objValue As Object = ReadParameterValue(brRequest)
                    If intIndex = 0 Then
                        strSql = If(TypeOf objValue Is String, CStr(objValue), Nothing)
                    ElseIf intIndex > 1 Then
                        dicParams(strName) = objValue
                    End If
                    intIndex += 1
                Loop
            End Using
            If strSql Is Nothing Then
                Throw New clsSqlServerException(8144, "Procedure or function sp_executesql has too many arguments specified.")
            End If
        Catch exc As Exception
            Console.WriteLine(LogPrefix() & "bad RPC request: " & exc.Message)
            Dim msReply As New MemoryStream
            Dim bwReply As New BinaryWriter(msReply)
            Dim clsServerExc As clsSqlServerException = TryCast(exc, clsSqlServerException)
            WriteError(bwReply, If(clsServerExc Is Nothing, 8000, clsServerExc.IntNumber), 16, exc.Message)
            WriteDone(bwReply, m_bytTokenDoneProc, m_intDoneError, 0, 0)
            SendMessage(msReply.ToArray())
            Return
        End Try
        ExecuteSql(strSql, dicParams, True)
    End Sub

    ''' <summary>
    ''' Reads one RPC parameter's TYPE_INFO and value, converted for SQLite: integers and bits as
    ''' Long, decimals as Double, dates as 'yyyy-MM-dd HH:mm:ss.fff', uniqueidentifiers as their
    ''' string form, strings as String, nulls as DBNull.
    ''' </summary>
    Private Function ReadParameterValue(ByVal brRequest As BinaryReader) As Object
        Dim bytType As Byte = brRequest.ReadByte()
        Select Case bytType
            Case m_bytTypeIntN
                brRequest.ReadByte()
                Select Case brRequest.ReadByte()
                    Case 0 : Return DBNull.Value
                    Case 1 : Return CLng(brRequest.ReadByte())
                    Case 2 : Return CLng(brRequest.ReadInt16())
                    Case 4 : Return CLng(brRequest.ReadInt32())
                    Case 8 : Return brRequest.ReadInt64()
                    Case Else : Throw New InvalidDataException("bad integer length")
                End Select
            Case m_bytTypeBitN
                brRequest.ReadByte()
                If brRequest.ReadByte() = 0 Then Return DBNull.Value
                Return If(brRequest.ReadByte() <> 0, 1L, 0L)
            Case m_bytTypeGuid
                brRequest.ReadByte()
                Dim intLength As Integer = brRequest.ReadByte()
                If intLength = 0 Then Return DBNull.Value
                Return New Guid(brRequest.ReadBytes(intLength)).ToString()
            Case m_bytTypeDateTimeN
                brRequest.ReadByte()
                Select Case brRequest.ReadByte()
                    Case 0 : Return DBNull.Value
                    Case 8
                        Dim intDays As Integer = brRequest.ReadInt32()
                        Dim lngTicks As Long = brRequest.ReadUInt32()
                        Return FormatStoredDate(m_dtBaseDate.AddDays(intDays).AddMilliseconds(Math.Round(lngTicks * 10.0 / 3.0)))
                    Case Else : Throw New InvalidDataException("bad datetime length")
                End Select
            Case m_bytTypeDecimalN, m_bytTypeNumericN
                brRequest.ReadByte()
                brRequest.ReadByte() ' precision
                Dim bytScale As Byte = brRequest.ReadByte()
                Dim intLength As Integer = brRequest.ReadByte()
                If intLength = 0 Then Return DBNull.Value
                Dim blnPositive As Boolean = brRequest.ReadByte() <> 0
                Dim bytMagnitude(15) As Byte
                Dim bytRead() As Byte = brRequest.ReadBytes(intLength - 1)
                Array.Copy(bytRead, bytMagnitude, Math.Min(16, bytRead.Length))
                If BitConverter.ToInt32(bytMagnitude, 12) <> 0 Then Throw New OverflowException("decimal value too large")
                Dim decValue As New Decimal(BitConverter.ToInt32(bytMagnitude, 0), BitConverter.ToInt32(bytMagnitude, 4), _
                                            BitConverter.ToInt32(bytMagnitude, 8), Not blnPositive, bytScale)
                Return CDbl(decValue)
            Case m_bytTypeNVarChar, m_bytTypeBigVarChar
                Dim intMaxLength As Integer = brRequest.ReadUInt16()
                brRequest.ReadBytes(5) ' collation
                Dim bytText() As Byte
                If intMaxLength = &HFFFF Then
                    bytText = ReadPartiallyLengthPrefixed(brRequest)
                    If bytText Is Nothing Then Return DBNull.Value
                Else
                    Dim intLength As Integer = brRequest.ReadUInt16()
                    If intLength = &HFFFF Then Return DBNull.Value
                    bytText = brRequest.ReadBytes(intLength)
                End If
                If bytType = m_bytTypeNVarChar Then
                    Return Encoding.Unicode.GetString(bytText)
                End If
                Return Encoding.GetEncoding(1252).GetString(bytText)
            Case Else
                ' Types without a case above, such as float, money, datetime2 or varbinary, are
                ' refused here, while SQL Server accepts them as parameters.
                Throw New clsSqlServerException(8000, "Parameter type 0x" & bytType.ToString("X2") & " is not supported by this server.")
        End Select
    End Function

    ''' <summary>
    ''' Reads a (max) value sent in chunks: total length (all ones for null), chunks, zero terminator.
    ''' </summary>
    ''' <returns>the bytes, or Nothing for null</returns>
    Private Function ReadPartiallyLengthPrefixed(ByVal brRequest As BinaryReader) As Byte()
        If brRequest.ReadUInt64() = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim msValue As New MemoryStream
        Do
            Dim intChunk As Integer = CInt(brRequest.ReadUInt32())
            If intChunk = 0 Then Exit Do
            Dim bytChunk() As Byte = brRequest.ReadBytes(intChunk)
            msValue.Write(bytChunk, 0, bytChunk.Length)
        Loop
        Return msValue.ToArray()
    End Function

#End Region

#Region "Running SQL"

    ''' <summary>
    ''' Runs a batch statement by statement and sends the results: COLMETADATA and ROWs for
    ''' queries, DONE (DONEINPROC inside sp_executesql) with the row count, and on the first failure
    ''' an ERROR token and a DONE with the error bit; later statements are not run.
    ''' </summary>
    ''' <param name="strSql">T-SQL text</param>
    ''' <param name="dicParams">named parameters (empty for a plain batch)</param>
    ''' <param name="blnRpc">True inside sp_executesql</param>
    Private Sub ExecuteSql(ByVal strSql As String, ByVal dicParams As Dictionary(Of String, Object), ByVal blnRpc As Boolean)
        Dim msReply As New MemoryStream
        Dim bwReply As New BinaryWriter(msReply)
        Dim blnFailed As Boolean = False
        Dim intStatements As Integer = 0
        Try
            If m_sqlConnection Is Nothing Then Throw New clsSqlServerException(18456, "Login failed.")
            Dim lstStatements As List(Of clsStatement) = clsSqlTranslator.Translate(strSql)
            intStatements = lstStatements.Count
            For intIndex As Integer = 0 To lstStatements.Count - 1
                Dim clsStmt As clsStatement = lstStatements(intIndex)
                Console.WriteLine(LogPrefix() & clsStmt.StrTSql)
                If clsStmt.StrCreateDatabase Is Nothing AndAlso clsStmt.StrSqlite <> clsStmt.StrTSql Then
                    Console.WriteLine(LogPrefix() & "  as SQLite: " & clsStmt.StrSqlite)
                End If
                Dim blnMore As Boolean = blnRpc OrElse intIndex < lstStatements.Count - 1
                RunStatement(clsStmt, dicParams, bwReply, If(blnRpc, m_bytTokenDoneInProc, m_bytTokenDone), blnMore)
            Next
        Catch exc As Exception
            ' The first error ends the whole batch here. In SQL Server many errors, such as a
            ' constraint violation, end only the current statement, and the statements after it
            ' still run.
            blnFailed = True
            Dim intNumber As Integer = 50000
            Dim strMessage As String = exc.Message
            If TypeOf exc Is clsSqlServerException Then
                intNumber = DirectCast(exc, clsSqlServerException).IntNumber
            ElseIf TypeOf exc Is SqliteException Then
                MapSqliteError(exc.Message, intNumber, strMessage)
            Else
                Console.WriteLine(LogPrefix() & exc.ToString())
            End If
            Console.WriteLine(LogPrefix() & "  error " & intNumber & ": " & strMessage)
            WriteError(bwReply, intNumber, 16, strMessage)
        End Try

        If blnRpc Then
            If Not blnFailed Then
                bwReply.Write(m_bytTokenReturnStatus)
                bwReply.Write(0)
            End If
            WriteDone(bwReply, m_bytTokenDoneProc, If(blnFailed, m_intDoneError, 0), 0, 0)
        ElseIf blnFailed OrElse intStatements = 0 Then
            WriteDone(bwReply, m_bytTokenDone, If(blnFailed, m_intDoneError, 0), 0, 0)
        End If
        SendMessage(msReply.ToArray())
    End Sub

    ''' <summary>
    ''' Runs one statement on SQLite and writes its result tokens.
    ''' </summary>
    ''' <param name="clsStmt">the translated statement</param>
    ''' <param name="dicParams">named parameters</param>
    ''' <param name="bwReply">where the tokens go</param>
    ''' <param name="bytDoneToken">DONE or DONEINPROC</param>
    ''' <param name="blnMore">True if more tokens follow this statement's DONE</param>
    Private Sub RunStatement(ByVal clsStmt As clsStatement, ByVal dicParams As Dictionary(Of String, Object), _
                             ByVal bwReply As BinaryWriter, ByVal bytDoneToken As Byte, ByVal blnMore As Boolean)
        Dim intMore As Integer = If(blnMore, m_intDoneMore, 0)
        If clsStmt.StrCreateDatabase IsNot Nothing Then
            mdlCatalogs.CreateCatalog(clsStmt.StrCreateDatabase)
            WriteDone(bwReply, bytDoneToken, intMore, 0, 0)
            Return
        End If

        Using sqlCommand As New SqliteCommand(clsStmt.StrSqlite, m_sqlConnection)
            Dim lstShown As New List(Of String)
            For Each strName As String In clsStmt.LstParams
                If Not dicParams.ContainsKey(strName) Then
                    Throw New clsSqlServerException(137, "Must declare the scalar variable """ & strName & """.")
                End If
                sqlCommand.Parameters.Add(New SqliteParameter(strName, dicParams(strName)))
                lstShown.Add(strName & "=" & ShowValue(dicParams(strName)))
            Next
            If lstShown.Count > 0 Then Console.WriteLine(LogPrefix() & "  with " & String.Join(", ", lstShown.ToArray()))

            Using sqlReader As SqliteDataReader = sqlCommand.ExecuteReader()
                If sqlReader.FieldCount = 0 Then
                    Dim intAffected As Integer = Math.Max(0, sqlReader.RecordsAffected)
                    Select Case clsStmt.StrKind
                        Case "INSERT" : WriteDone(bwReply, bytDoneToken, intMore Or m_intDoneCount, &HC3, intAffected)
                        Case "DELETE" : WriteDone(bwReply, bytDoneToken, intMore Or m_intDoneCount, &HC4, intAffected)
                        Case "UPDATE" : WriteDone(bwReply, bytDoneToken, intMore Or m_intDoneCount, &HC5, intAffected)
                        Case Else : WriteDone(bwReply, bytDoneToken, intMore, 0, 0)
                    End Select
                    If intAffected > 0 Then Console.WriteLine(LogPrefix() & "  " & intAffected & " row(s) affected")
                    Return
                End If

                ' Rows are read first, so a computed column's type can be judged from its values.
                Dim lstRows As New List(Of Object())
                Do While sqlReader.Read()
                    Dim objValues(sqlReader.FieldCount - 1) As Object
                    For intColumn As Integer = 0 To sqlReader.FieldCount - 1
                        Try
                            objValues(intColumn) = sqlReader.GetValue(intColumn)
                        Catch exc As Exception
                            Console.WriteLine(LogPrefix() & "  column " & sqlReader.GetName(intColumn) & " unreadable, sent as NULL: " & exc.Message)
                            objValues(intColumn) = DBNull.Value
                        End Try
                    Next
                    lstRows.Add(objValues)
                Loop

                Dim lstColumns As New List(Of clsColumn)
                For intColumn As Integer = 0 To sqlReader.FieldCount - 1
                    lstColumns.Add(DescribeColumn(sqlReader.GetName(intColumn), sqlReader.GetDataTypeName(intColumn), lstRows, intColumn))
                Next
                WriteColMetadata(bwReply, lstColumns)
                For Each objValues As Object() In lstRows
                    bwReply.Write(m_bytTokenRow)
                    For intColumn As Integer = 0 To lstColumns.Count - 1
                        WriteValue(bwReply, lstColumns(intColumn), objValues(intColumn))
                    Next
                Next
                WriteDone(bwReply, bytDoneToken, intMore Or m_intDoneCount, &HC1, lstRows.Count)
                Console.WriteLine(LogPrefix() & "  " & lstRows.Count & " row(s)")
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Turns a SQLite error into the SQL Server error number and message the program would see.
    ''' </summary>
    Private Shared Sub MapSqliteError(ByVal strSqliteMessage As String, ByRef intNumber As Integer, ByRef strMessage As String)
        ' Mono.Data.Sqlite puts "SQLite error" (or the like) on the first line, SQLite's text on the last.
        Dim astrLines() As String = strSqliteMessage.Split(New Char() {ChrW(13), ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
        Dim strText As String = If(astrLines.Length > 0, astrLines(astrLines.Length - 1).Trim(), strSqliteMessage)
        Dim mtMatch As Match
        mtMatch = Regex.Match(strText, "^no such table: (.+)$")
        If mtMatch.Success Then
            intNumber = 208 : strMessage = "Invalid object name '" & mtMatch.Groups(1).Value & "'." : Return
        End If
        mtMatch = Regex.Match(strText, "^no such column: (.+)$")
        If mtMatch.Success Then
            intNumber = 207 : strMessage = "Invalid column name '" & mtMatch.Groups(1).Value & "'." : Return
        End If
        mtMatch = Regex.Match(strText, "^table (\S+) already exists$")
        If mtMatch.Success Then
            intNumber = 2714 : strMessage = "There is already an object named '" & mtMatch.Groups(1).Value.Trim("["c, "]"c, """"c) & "' in the database." : Return
        End If
        mtMatch = Regex.Match(strText, "^NOT NULL constraint failed: ([^.]+)\.(.+)$")
        If mtMatch.Success Then
            intNumber = 515 : strMessage = "Cannot insert the value NULL into column '" & mtMatch.Groups(2).Value & "', table '" & _
                mtMatch.Groups(1).Value & "'; column does not allow nulls. INSERT fails." : Return
        End If
        If strText.StartsWith("UNIQUE constraint failed") Then
            intNumber = 2627 : strMessage = "Violation of PRIMARY KEY constraint. Cannot insert duplicate key (" & strText & ")." : Return
        End If
        If strText.Contains("syntax error") Then
            intNumber = 102 : strMessage = "Incorrect syntax (" & strText & ")." : Return
        End If
        intNumber = 50000 : strMessage = strText
    End Sub

    ''' <summary>
    ''' Types a result column from the table's declared T-SQL type (kept by SQLite as the column's
    ''' declared type). Computed columns: COUNT(*) is int, @@IDENTITY numeric(38,0), others are
    ''' judged from their values.
    ''' </summary>
    Private Shared Function DescribeColumn(ByVal strName As String, ByVal strDeclared As String, _
                                           ByVal lstRows As List(Of Object()), ByVal intColumn As Integer) As clsColumn
        Dim clsCol As New clsColumn
        clsCol.StrName = strName
        Dim strDecl As String = If(strDeclared, "").Trim().ToLowerInvariant()
        Dim strBase As String = strDecl
        If strBase.Contains("(") Then strBase = strBase.Substring(0, strBase.IndexOf("("c)).Trim()

        If strBase = "" Then
            ' a computed column: SQL Server gives it no name
            Dim strLowerName As String = strName.ToLowerInvariant()
            If strLowerName.Contains("(") Then clsCol.StrName = ""
            If strLowerName = "last_insert_rowid()" Then
                strBase = "numeric" : strDecl = "numeric(38, 0)"
            ElseIf strLowerName.StartsWith("count(") Then
                strBase = "int"
            Else
                strBase = "nvarchar"
                For Each objValues As Object() In lstRows
                    Dim objValue As Object = objValues(intColumn)
                    If TypeOf objValue Is Long Then
                        ' SQL Server types a computed column from its expression. Here the type
                        ' comes from the values read, so an empty result or an all-NULL column is
                        ' typed nvarchar, and one value outside the int range makes the whole
                        ' column bigint.
                        strBase = If(CLng(objValue) >= Integer.MinValue AndAlso CLng(objValue) <= Integer.MaxValue AndAlso strBase <> "bigint", "int", "bigint")
                    ElseIf TypeOf objValue Is String Then
                        strBase = "nvarchar" : Exit For
                    End If
                Next
            End If
        End If

        Select Case strBase
            Case "integer", "bigint" : clsCol.BytType = m_bytTypeIntN : clsCol.IntLength = 8
            Case "int" : clsCol.BytType = m_bytTypeIntN : clsCol.IntLength = 4
            Case "smallint" : clsCol.BytType = m_bytTypeIntN : clsCol.IntLength = 2
            Case "tinyint" : clsCol.BytType = m_bytTypeIntN : clsCol.IntLength = 1
            Case "bit" : clsCol.BytType = m_bytTypeBitN : clsCol.IntLength = 1
            Case "uniqueidentifier" : clsCol.BytType = m_bytTypeGuid : clsCol.IntLength = 16
            Case "datetime" : clsCol.BytType = m_bytTypeDateTimeN : clsCol.IntLength = 8
            Case "decimal", "numeric"
                clsCol.BytType = m_bytTypeNumericN
                clsCol.BytPrecision = 18
                clsCol.BytScale = 0
                Dim mtSize As Match = Regex.Match(strDecl, "\(\s*(\d+)\s*(?:,\s*(\d+)\s*)?\)")
                If mtSize.Success Then
                    clsCol.BytPrecision = CByte(Math.Min(38, CInt(mtSize.Groups(1).Value)))
                    If mtSize.Groups(2).Success Then clsCol.BytScale = CByte(Math.Min(CInt(clsCol.BytPrecision), CInt(mtSize.Groups(2).Value)))
                End If
                Select Case clsCol.BytPrecision
                    Case Is <= 9 : clsCol.IntLength = 5
                    Case Is <= 19 : clsCol.IntLength = 9
                    Case Is <= 28 : clsCol.IntLength = 13
                    Case Else : clsCol.IntLength = 17
                End Select
            ' Declared types with no case above, such as float, money, date or varbinary, are also
            ' sent as nvarchar text, while SQL Server sends each column in its own type.
            Case Else
                ' varchar, nvarchar, char, text ...: all sent as nvarchar(4000)
                clsCol.BytType = m_bytTypeNVarChar : clsCol.IntLength = 8000
        End Select
        Return clsCol
    End Function

    ''' <summary>
    ''' COLMETADATA: per column UserType, flags (nullable), TYPE_INFO and name.
    ''' </summary>
    Private Shared Sub WriteColMetadata(ByVal bwReply As BinaryWriter, ByVal lstColumns As List(Of clsColumn))
        bwReply.Write(m_bytTokenColMetadata)
        bwReply.Write(CUShort(lstColumns.Count))
        For Each clsCol As clsColumn In lstColumns
            bwReply.Write(0UI)
            ' Every column is marked nullable, whatever its declaration. SQL Server reports the
            ' column's real nullability.
            bwReply.Write(CUShort(1))
            bwReply.Write(clsCol.BytType)
            Select Case clsCol.BytType
                Case m_bytTypeNVarChar
                    bwReply.Write(CUShort(clsCol.IntLength))
                    bwReply.Write(m_bytCollation)
                Case m_bytTypeNumericN
                    bwReply.Write(CByte(clsCol.IntLength))
                    bwReply.Write(clsCol.BytPrecision)
                    bwReply.Write(clsCol.BytScale)
                Case Else
                    bwReply.Write(CByte(clsCol.IntLength))
            End Select
            WriteBVarChar(bwReply, clsCol.StrName)
        Next
    End Sub

    ''' <summary>
    ''' Writes one value of a ROW in its column's type; a value that cannot be converted goes as NULL.
    ''' </summary>
    Private Sub WriteValue(ByVal bwReply As BinaryWriter, ByVal clsCol As clsColumn, ByVal objValue As Object)
        Dim bytData() As Byte = Nothing
        If objValue IsNot Nothing AndAlso Not TypeOf objValue Is DBNull Then
            Try
                bytData = EncodeValue(clsCol, objValue)
            Catch exc As Exception
                Console.WriteLine(LogPrefix() & "  value of " & clsCol.StrName & " sent as NULL: " & exc.Message)
                bytData = Nothing
            End Try
        End If
        If clsCol.BytType = m_bytTypeNVarChar Then
            If bytData Is Nothing Then
                bwReply.Write(CUShort(&HFFFF))
            Else
                bwReply.Write(CUShort(bytData.Length))
                bwReply.Write(bytData)
            End If
        Else
            If bytData Is Nothing Then
                bwReply.Write(CByte(0))
            Else
                bwReply.Write(CByte(bytData.Length))
                bwReply.Write(bytData)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The bytes of a non-null value in a column's TDS type (without its length prefix).
    ''' </summary>
    Private Function EncodeValue(ByVal clsCol As clsColumn, ByVal objValue As Object) As Byte()
        Select Case clsCol.BytType
            Case m_bytTypeIntN
                Dim lngValue As Long = CLng(objValue)
                Select Case clsCol.IntLength
                    Case 1 : Return New Byte() {CByte(lngValue)}
                    Case 2 : Return BitConverter.GetBytes(CShort(lngValue))
                    Case 4 : Return BitConverter.GetBytes(CInt(lngValue))
                    Case Else : Return BitConverter.GetBytes(lngValue)
                End Select
            Case m_bytTypeBitN
                Return New Byte() {If(CBool(objValue), CByte(1), CByte(0))}
            Case m_bytTypeGuid
                If TypeOf objValue Is Guid Then Return DirectCast(objValue, Guid).ToByteArray()
                If TypeOf objValue Is Byte() AndAlso DirectCast(objValue, Byte()).Length = 16 Then Return DirectCast(objValue, Byte())
                Return New Guid(CStr(objValue)).ToByteArray()
            Case m_bytTypeDateTimeN
                Dim dtValue As DateTime
                If TypeOf objValue Is DateTime Then
                    dtValue = DirectCast(objValue, DateTime)
                Else
                    dtValue = DateTime.ParseExact(CStr(objValue).Trim(), m_astrDateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None)
                End If
                Dim intDays As Integer = CInt((dtValue.Date - m_dtBaseDate).TotalDays)
                Dim lngTicks As Long = CLng(Math.Round(dtValue.TimeOfDay.TotalMilliseconds * 0.3))
                If lngTicks >= 25920000L Then
                    intDays += 1
                    lngTicks = 0
                End If
                Dim bytData(7) As Byte
                Array.Copy(BitConverter.GetBytes(intDays), 0, bytData, 0, 4)
                Array.Copy(BitConverter.GetBytes(CUInt(lngTicks)), 0, bytData, 4, 4)
                Return bytData
            Case m_bytTypeNumericN
                Dim decValue As Decimal = Math.Round(Convert.ToDecimal(objValue, CultureInfo.InvariantCulture), clsCol.BytScale, MidpointRounding.AwayFromZero)
                Dim decMagnitude As Decimal = Decimal.Truncate(Math.Abs(decValue) * CDec(Math.Pow(10, clsCol.BytScale)))
                Dim intBits() As Integer = Decimal.GetBits(decMagnitude)
                Dim bytData(clsCol.IntLength - 1) As Byte
                bytData(0) = If(decValue < 0, CByte(0), CByte(1))
                Dim bytMagnitude(15) As Byte
                For intPart As Integer = 0 To 2
                    Array.Copy(BitConverter.GetBytes(intBits(intPart)), 0, bytMagnitude, intPart * 4, 4)
                Next
                Array.Copy(bytMagnitude, 0, bytData, 1, clsCol.IntLength - 1)
                Return bytData
            Case Else
                Dim strValue As String
                If TypeOf objValue Is DateTime Then
                    strValue = FormatStoredDate(DirectCast(objValue, DateTime))
                Else
                    strValue = Convert.ToString(objValue, CultureInfo.InvariantCulture)
                End If
                ' With IntLength 8000, text longer than 4000 characters is cut, while SQL Server
                ' sends the whole value of a longer or (max) column.
                If strValue.Length * 2 > clsCol.IntLength Then
                    Console.WriteLine(LogPrefix() & "  value of " & clsCol.StrName & " cut to " & (clsCol.IntLength \ 2) & " characters")
                    strValue = strValue.Substring(0, clsCol.IntLength \ 2)
                End If
                Return Encoding.Unicode.GetBytes(strValue)
        End Select
    End Function

    ''' <summary>
    ''' A date as stored in SQLite: 'yyyy-MM-dd HH:mm:ss.fff', so that text comparison orders dates.
    ''' </summary>
    Private Shared Function FormatStoredDate(ByVal dtValue As DateTime) As String
        Return dtValue.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A parameter value for the log.</summary>
    Private Shared Function ShowValue(ByVal objValue As Object) As String
        If objValue Is Nothing OrElse TypeOf objValue Is DBNull Then Return "NULL"
        If TypeOf objValue Is String Then Return "'" & CStr(objValue) & "'"
        Return Convert.ToString(objValue, CultureInfo.InvariantCulture)
    End Function

#End Region

#Region "Tokens"

    ''' <summary>
    ''' DONE, DONEPROC or DONEINPROC: status, current command, row count (8 bytes in TDS 7.2+).
    ''' </summary>
    Private Shared Sub WriteDone(ByVal bwReply As BinaryWriter, ByVal bytToken As Byte, ByVal intStatus As Integer, _
                                 ByVal intCurCmd As Integer, ByVal lngRowCount As Long)
        bwReply.Write(bytToken)
        bwReply.Write(CUShort(intStatus))
        bwReply.Write(CUShort(intCurCmd))
        bwReply.Write(lngRowCount)
    End Sub

    ''' <summary>
    ''' ERROR token: number, state, class, message, server name, procedure name, line.
    ''' </summary>
    Private Shared Sub WriteError(ByVal bwReply As BinaryWriter, ByVal intNumber As Integer, ByVal intClass As Integer, ByVal strMessage As String)
        Dim msError As New MemoryStream
        Dim bwError As New BinaryWriter(msError)
        bwError.Write(intNumber)
        bwError.Write(CByte(1))
        bwError.Write(CByte(intClass))
        bwError.Write(CUShort(strMessage.Length))
        bwError.Write(Encoding.Unicode.GetBytes(strMessage))
        WriteBVarChar(bwError, Environment.MachineName & "\" & mdlMain.g_strInstanceName)
        WriteBVarChar(bwError, "")
        ' The line number is always 1, and the state written above is always 1. SQL Server reports
        ' the line of the batch that failed.
        bwError.Write(1)
        bwReply.Write(m_bytTokenError)
        bwReply.Write(CUShort(msError.Length))
        bwReply.Write(msError.ToArray())
    End Sub

    ''' <summary>
    ''' ENVCHANGE with string values (database 1, packet size 4).
    ''' </summary>
    Private Shared Sub WriteEnvChange(ByVal bwReply As BinaryWriter, ByVal intType As Integer, ByVal strNew As String, ByVal strOld As String)
        Dim msChange As New MemoryStream
        Dim bwChange As New BinaryWriter(msChange)
        bwChange.Write(CByte(intType))
        WriteBVarChar(bwChange, strNew)
        WriteBVarChar(bwChange, strOld)
        bwReply.Write(m_bytTokenEnvChange)
        bwReply.Write(CUShort(msChange.Length))
        bwReply.Write(msChange.ToArray())
    End Sub

    ''' <summary>
    ''' B_VARCHAR: length in characters (one byte), then UTF-16.
    ''' </summary>
    Private Shared Sub WriteBVarChar(ByVal bwOut As BinaryWriter, ByVal strValue As String)
        bwOut.Write(CByte(strValue.Length))
        bwOut.Write(Encoding.Unicode.GetBytes(strValue))
    End Sub

#End Region

End Class
