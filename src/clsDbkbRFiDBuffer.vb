' Writes rows to the kbRFiDBuffer table through parameterised ADO.NET commands. Insert and Update
' each come in three connection styles: one opens its own connection from
' mdlStart.g_strConnectionString, one uses a connection the caller has already opened, and one
' also enlists the caller's SqlTransaction. Insert overloads either generate the RFiDBufferID key
' and return it or take the key from the caller. Update overloads either overwrite all three data
' columns or build the SET list from SqlParameters the caller supplies, and Delete empties the
' whole table. Every method wraps failures in ApplicationException with the original as
' InnerException, except ThreadAbortException, which passes through unchanged.
Imports System.Data.SqlClient
Imports System.Threading

Partial Friend NotInheritable Class clsDbkbRFiDBuffer
    ''' <summary>
    ''' Inserts a record into the "kbRFiDBuffer" table.
    ''' </summary>
    ''' <param name="dtScannedDateTime"><para>DataType: DateTime</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedDateTime</para><para>Indexed: False</para><para>Nullable: True</para><para>Default Value: (getdate())</para></param>
    ''' <param name="strScannedData"><para>DataType: nvarchar (MAX)</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedData</para><para>Indexed: False</para><para>Nullable: True</para></param>
    ''' <param name="blnScannedIsRFiD"><para>DataType: bit</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedIsRFiD</para><para>Indexed: False</para><para>Nullable: True</para></param>
    ''' <returns>System.Guid</returns>
    Friend Shared Function Insert(ByVal dtScannedDateTime As DateTime?, ByVal strScannedData As String, ByVal blnScannedIsRFiD As Boolean?) As Guid
        Dim strSQL As String
        ' Holds the key this overload makes up itself, so the caller learns the new row's identity
        ' from the return value without a second query.
        Dim guidRFiDBufferID As Guid

        Try
            ' All four columns are listed, so column defaults such as getdate() for
            ' ScannedDateTime never apply here: passing Nothing for the date stores NULL, not the
            ' current time.
            strSQL = ("INSERT INTO [kbRFiDBuffer] " _
                    + ("([RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) " _
                    + "VALUES (@RFiDBufferID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"))
            ' The key is created in code rather than by the server so it can be bound as a
            ' parameter and returned. If the insert fails, the Catch rethrows and the value is
            ' never returned.
            guidRFiDBufferID = Guid.NewGuid()

            ' A new connection is opened on each call. SqlClient pools physical connections per
            ' connection string, so repeated calls normally reuse a pooled one instead of logging
            ' in again.
            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The key parameter always carries a value, since the argument here is a
                    ' non-nullable Guid generated just above.
                    scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID

                    ' Each nullable argument is turned into DBNull.Value explicitly. A parameter
                    ' whose Value is Nothing counts as not supplied, and the server would reject
                    ' the statement instead of storing NULL.
                    If (Not dtScannedDateTime.HasValue) Then
                        scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        ' SqlDbType.DateTime covers only years 1753 to 9999 and rounds to steps of
                        ' about 3 ms. For example, 12:00:00.001 is stored as 12:00:00.000, and
                        ' DateTime.MinValue fails and surfaces as the wrapped
                        ' ApplicationException.
                        scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                    End If

                    ' Only Nothing is tested here; any other string is sent as text exactly as
                    ' given.
                    If (strScannedData Is Nothing) Then
                        scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        ' No Size is set, so SqlClient sizes the parameter from the string's
                        ' length, which fits the nvarchar(MAX) column whatever the length.
                        scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                    End If

                    ' Same Nothing-to-DBNull mapping as the date. A True or False value is sent as
                    ' bit 1 or 0.
                    If (Not blnScannedIsRFiD.HasValue) Then
                        scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                    End If

                    ' The rows-affected count is ignored; a single-row INSERT either adds its row
                    ' or throws.
                    scCommand.ExecuteNonQuery()
                End Using

                ' Close runs only on success. If anything above throws, End Using still disposes
                ' the connection, which also closes it.
                scConnection.Close()
            End Using

        Catch ex As ThreadAbortException
            ' This handler sits before the general one so a thread abort keeps its own type
            ' instead of becoming an ApplicationException. A bare Throw keeps the original stack
            ' trace.
            Throw
        Catch ex As Exception
            ' The message names the method and table and appends the original message. Callers
            ' that want the SqlException itself, for example to read its error number, must look
            ' at InnerException.
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Insert: Error inserting record to table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try

        ' Reached only after ExecuteNonQuery succeeded, so the returned key names a row that was
        ' written.
        Return guidRFiDBufferID
    End Function


    ''' <summary>
    ''' Inserts a record into the "kbRFiDBuffer" table.
    ''' </summary>
    ''' <param name="guidRFiDBufferID"><para>DataType: uniqueidentifier</para><para>Required: True</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: RFiDBufferID</para><para>Indexed: True</para><para>Nullable: False</para><para>Default Value: (newid())</para></param>
    ''' <param name="dtScannedDateTime"><para>DataType: DateTime</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedDateTime</para><para>Indexed: False</para><para>Nullable: True</para><para>Default Value: (getdate())</para></param>
    ''' <param name="strScannedData"><para>DataType: nvarchar (MAX)</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedData</para><para>Indexed: False</para><para>Nullable: True</para></param>
    ''' <param name="blnScannedIsRFiD"><para>DataType: bit</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedIsRFiD</para><para>Indexed: False</para><para>Nullable: True</para></param>
    Friend Shared Sub Insert(ByVal guidRFiDBufferID As Guid, ByVal dtScannedDateTime As DateTime?, ByVal strScannedData As String, ByVal blnScannedIsRFiD As Boolean?)
        Dim strSQL As String

        Try
            strSQL = ("INSERT INTO [kbRFiDBuffer] " _
                    + ("([RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) " _
                    + "VALUES (@RFiDBufferID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"))

            ' Same own-connection pattern as the generated-key Insert above; the only difference
            ' is where the key comes from.
            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The caller's key is written exactly as given and nothing is returned. If the
                    ' column rejects a key that is already present, the server error arrives
                    ' wrapped in ApplicationException.
                    scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID

                    If (Not dtScannedDateTime.HasValue) Then
                        scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                    End If

                    If (strScannedData Is Nothing) Then
                        scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                    End If

                    If (Not blnScannedIsRFiD.HasValue) Then
                        scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                    End If

                    ' Runs outside any transaction, so the row is committed as soon as this
                    ' returns.
                    scCommand.ExecuteNonQuery()
                End Using

                scConnection.Close()
            End Using

        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            ' The message prefix is the same for every Insert overload, so the stack trace, not
            ' the text, tells which overload failed.
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Insert: Error inserting record to table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try
    End Sub


    ''' <summary>
    ''' Inserts a record into the "kbRFiDBuffer" table.
    ''' </summary>
    ''' <param name="scConnection">The connection</param>
    ''' <param name="dtScannedDateTime"><para>DataType: DateTime</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedDateTime</para><para>Indexed: False</para><para>Nullable: True</para><para>Default Value: (getdate())</para></param>
    ''' <param name="strScannedData"><para>DataType: nvarchar (MAX)</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedData</para><para>Indexed: False</para><para>Nullable: True</para></param>
    ''' <param name="blnScannedIsRFiD"><para>DataType: bit</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedIsRFiD</para><para>Indexed: False</para><para>Nullable: True</para></param>
    ''' <returns>System.Guid</returns>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal dtScannedDateTime As DateTime?, ByVal strScannedData As String, ByVal blnScannedIsRFiD As Boolean?) As Guid
        Dim strSQL As String
        Dim guidRFiDBufferID As Guid

        Try
            strSQL = ("INSERT INTO [kbRFiDBuffer] " _
                    + ("([RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) " _
                    + "VALUES (@RFiDBufferID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"))
            ' Generated inside the Try but before the command is built, so a failure while binding
            ' or executing still leaves nothing returned.
            guidRFiDBufferID = Guid.NewGuid()

            ' The caller's connection must already be open, or ExecuteNonQuery throws and the
            ' error is wrapped. No transaction is attached, so SqlClient refuses to run this if
            ' the connection has a pending local transaction; use the overloads that take
            ' stTransaction in that case.
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID

                If (Not dtScannedDateTime.HasValue) Then
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If

                If (strScannedData Is Nothing) Then
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If

                If (Not blnScannedIsRFiD.HasValue) Then
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If

                ' Only the command is disposed. The caller's connection stays open after return
                ' and remains the caller's to close.
                scCommand.ExecuteNonQuery()
            End Using

        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Insert: Error inserting record to table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try

        ' The key is returned once the insert has executed on the caller's connection.
        Return guidRFiDBufferID
    End Function


    ''' <summary>
    ''' Inserts a record into the "kbRFiDBuffer" table.
    ''' </summary>
    ''' <param name="scConnection">The connection</param>
    ''' <param name="guidRFiDBufferID"><para>DataType: uniqueidentifier</para><para>Required: True</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: RFiDBufferID</para><para>Indexed: True</para><para>Nullable: False</para><para>Default Value: (newid())</para></param>
    ''' <param name="dtScannedDateTime"><para>DataType: DateTime</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedDateTime</para><para>Indexed: False</para><para>Nullable: True</para><para>Default Value: (getdate())</para></param>
    ''' <param name="strScannedData"><para>DataType: nvarchar (MAX)</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedData</para><para>Indexed: False</para><para>Nullable: True</para></param>
    ''' <param name="blnScannedIsRFiD"><para>DataType: bit</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedIsRFiD</para><para>Indexed: False</para><para>Nullable: True</para></param>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid, ByVal dtScannedDateTime As DateTime?, ByVal strScannedData As String, ByVal blnScannedIsRFiD As Boolean?)
        Dim strSQL As String

        Try
            strSQL = ("INSERT INTO [kbRFiDBuffer] " _
                    + ("([RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) " _
                    + "VALUES (@RFiDBufferID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"))

            ' Like the generated-key overload on a caller's connection, this needs an open
            ' connection with no pending transaction.
            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' The caller supplies the key, so several rows can be written on one connection
                ' with identities the caller chose beforehand.
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID

                If (Not dtScannedDateTime.HasValue) Then
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If

                If (strScannedData Is Nothing) Then
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If

                If (Not blnScannedIsRFiD.HasValue) Then
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If

                ' No Close follows, unlike the own-connection overloads, because this method does
                ' not own scConnection.
                scCommand.ExecuteNonQuery()
            End Using

        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Insert: Error inserting record to table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try
    End Sub


    ''' <summary>
    ''' Inserts a record into the "kbRFiDBuffer" table.
    ''' </summary>
    ''' <param name="scConnection">The connection</param>
    ''' <param name="stTransaction">The transaction</param>
    ''' <param name="dtScannedDateTime"><para>DataType: DateTime</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedDateTime</para><para>Indexed: False</para><para>Nullable: True</para><para>Default Value: (getdate())</para></param>
    ''' <param name="strScannedData"><para>DataType: nvarchar (MAX)</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedData</para><para>Indexed: False</para><para>Nullable: True</para></param>
    ''' <param name="blnScannedIsRFiD"><para>DataType: bit</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedIsRFiD</para><para>Indexed: False</para><para>Nullable: True</para></param>
    ''' <returns>System.Guid</returns>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal dtScannedDateTime As DateTime?, ByVal strScannedData As String, ByVal blnScannedIsRFiD As Boolean?) As Guid
        Dim strSQL As String
        Dim guidRFiDBufferID As Guid

        Try
            strSQL = ("INSERT INTO [kbRFiDBuffer] " _
                    + ("([RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) " _
                    + "VALUES (@RFiDBufferID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"))
            ' The key is returned even though the caller may still roll back. After a rollback the
            ' returned Guid names no row.
            guidRFiDBufferID = Guid.NewGuid()

            ' Passing stTransaction enlists the command in the caller's transaction. The row
            ' becomes permanent only when the caller commits and disappears on rollback.
            ' stTransaction must belong to scConnection, or SqlClient throws before executing.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID

                If (Not dtScannedDateTime.HasValue) Then
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If

                If (strScannedData Is Nothing) Then
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If

                If (Not blnScannedIsRFiD.HasValue) Then
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If

                ' Failures here do not roll anything back. The wrapped exception propagates, and
                ' the caller decides whether to roll back stTransaction.
                scCommand.ExecuteNonQuery()
            End Using

        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Insert: Error inserting record to table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try

        ' The value is known to the caller before commit, so related rows can reference it inside
        ' the same transaction.
        Return guidRFiDBufferID
    End Function


    ''' <summary>
    ''' Inserts a record into the "kbRFiDBuffer" table.
    ''' </summary>
    ''' <param name="scConnection">The connection</param>
    ''' <param name="stTransaction">The transaction</param>
    ''' <param name="guidRFiDBufferID"><para>DataType: uniqueidentifier</para><para>Required: True</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: RFiDBufferID</para><para>Indexed: True</para><para>Nullable: False</para><para>Default Value: (newid())</para></param>
    ''' <param name="dtScannedDateTime"><para>DataType: DateTime</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedDateTime</para><para>Indexed: False</para><para>Nullable: True</para><para>Default Value: (getdate())</para></param>
    ''' <param name="strScannedData"><para>DataType: nvarchar (MAX)</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedData</para><para>Indexed: False</para><para>Nullable: True</para></param>
    ''' <param name="blnScannedIsRFiD"><para>DataType: bit</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedIsRFiD</para><para>Indexed: False</para><para>Nullable: True</para></param>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidRFiDBufferID As Guid, ByVal dtScannedDateTime As DateTime?, ByVal strScannedData As String, ByVal blnScannedIsRFiD As Boolean?)
        Dim strSQL As String

        Try
            strSQL = ("INSERT INTO [kbRFiDBuffer] " _
                    + ("([RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) " _
                    + "VALUES (@RFiDBufferID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"))

            ' Combines a caller-chosen key with the caller's transaction; commit and rollback stay
            ' entirely with the caller.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' The key is bound as given; a duplicate rejected by the server fails inside the
                ' caller's transaction, which the caller must then roll back or handle.
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID

                If (Not dtScannedDateTime.HasValue) Then
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If

                If (strScannedData Is Nothing) Then
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If

                If (Not blnScannedIsRFiD.HasValue) Then
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If

                ' No connection or transaction cleanup happens here, on success or failure,
                ' because both belong to the caller.
                scCommand.ExecuteNonQuery()
            End Using

        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Insert: Error inserting record to table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try
    End Sub


    ''' <summary>
    ''' Updates a record in the "kbRFiDBuffer" table.
    ''' </summary>
    ''' <param name="guidRFiDBufferID"><para>DataType: uniqueidentifier</para><para>Required: True</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: RFiDBufferID</para><para>Indexed: True</para><para>Nullable: False</para><para>Default Value: (newid())</para></param>
    ''' <param name="dtScannedDateTime"><para>DataType: DateTime</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedDateTime</para><para>Indexed: False</para><para>Nullable: True</para><para>Default Value: (getdate())</para></param>
    ''' <param name="strScannedData"><para>DataType: nvarchar (MAX)</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedData</para><para>Indexed: False</para><para>Nullable: True</para></param>
    ''' <param name="blnScannedIsRFiD"><para>DataType: bit</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedIsRFiD</para><para>Indexed: False</para><para>Nullable: True</para></param>
    Friend Shared Sub Update(ByVal guidRFiDBufferID As Guid, ByVal dtScannedDateTime As DateTime?, ByVal strScannedData As String, ByVal blnScannedIsRFiD As Boolean?)
        Dim strSQL As String

        Try
            ' All three data columns are overwritten. A Nothing argument sets that column to NULL
            ' rather than leaving it unchanged, so to change one column either pass the current
            ' values for the others or use a ParamArray overload.
            strSQL = ("UPDATE [kbRFiDBuffer] " _
                    + ("SET [ScannedDateTime] = @ScannedDateTime, [ScannedData] = @ScannedData, [ScannedIsRFiD] = @ScannedIsRFiD " _
                    + "WHERE [RFiDBufferID] = @RFiDBufferID"))

            ' Opens and disposes its own connection, so the update commits on its own and cannot
            ' join a transaction the caller holds.
            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Rows are matched only by key. If no row has this key, the UPDATE affects
                    ' zero rows and no error is raised.
                    scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID

                    If (Not dtScannedDateTime.HasValue) Then
                        scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                    End If

                    If (strScannedData Is Nothing) Then
                        scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                    End If

                    If (Not blnScannedIsRFiD.HasValue) Then
                        scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                    End If

                    ' The affected-row count is discarded, so a caller cannot tell a missing key
                    ' from a successful update.
                    scCommand.ExecuteNonQuery()
                End Using

                scConnection.Close()
            End Using

        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Update: Error updating record in table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try
    End Sub


    ''' <summary>
    ''' Updates a record in the "kbRFiDBuffer" table.
    ''' </summary>
    ''' <param name="guidRFiDBufferID"><para>DataType: uniqueidentifier</para><para>Required: True</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: RFiDBufferID</para><para>Indexed: True</para><para>Nullable: False</para><para>Default Value: (newid())</para></param>
    ''' <param name="aspParams">Array of SqlParameters</param>
    Friend Shared Sub Update(ByVal guidRFiDBufferID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        ' Collects one "[Column] = @Column" fragment per supplied parameter. The order of
        ' fragments follows the order of aspParams.
        Dim lst As New List(Of String)
        Dim strSQL As String

        Try
            ' Each parameter name doubles as the column name, so only parameters named after real
            ' kbRFiDBuffer columns produce valid SQL. A parameter whose Value is Nothing is
            ' treated as not supplied; use DBNull.Value to write NULL.
            For Each p In aspParams
                If (Not p.ParameterName.StartsWith("@")) Then
                    ' This ApplicationException is thrown inside the Try, so the general Catch
                    ' below wraps it again. The caller sees the Update prefix, with this
                    ' validation error as InnerException.
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                End If
                ' TrimStart removes every leading '@'. For example, parameters @ScannedData and
                ' @ScannedIsRFiD yield "[ScannedData] = @ScannedData, [ScannedIsRFiD] =
                ' @ScannedIsRFiD".
                lst.Add("[" + p.ParameterName.TrimStart("@"c) + "] = " + p.ParameterName)
            Next
            ' When aspParams is empty, the text becomes "UPDATE [kbRFiDBuffer] SET  WHERE ...",
            ' which the server rejects; the syntax error then surfaces as the wrapped
            ' ApplicationException.
            strSQL = ("UPDATE [kbRFiDBuffer] " _
                    + ("SET " + (Join(lst.ToArray, ", ") + " WHERE [RFiDBufferID] = @RFiDBufferID")))

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The key parameter is added by this method, so callers pass only the data
                    ' columns they want to change.
                    scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                    ' AddRange makes the caller's SqlParameter objects members of this command's
                    ' collection. A parameter already held by another command's collection makes
                    ' AddRange throw, and that error is wrapped like the others.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Only the listed columns are written; every column left out keeps its stored
                    ' value.
                    scCommand.ExecuteNonQuery()
                End Using

                scConnection.Close()
            End Using

        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Update: Error updating record in table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try
    End Sub


    ''' <summary>
    ''' Updates a record in the "kbRFiDBuffer" table.
    ''' </summary>
    ''' <param name="scConnection">The connection</param>
    ''' <param name="guidRFiDBufferID"><para>DataType: uniqueidentifier</para><para>Required: True</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: RFiDBufferID</para><para>Indexed: True</para><para>Nullable: False</para><para>Default Value: (newid())</para></param>
    ''' <param name="dtScannedDateTime"><para>DataType: DateTime</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedDateTime</para><para>Indexed: False</para><para>Nullable: True</para><para>Default Value: (getdate())</para></param>
    ''' <param name="strScannedData"><para>DataType: nvarchar (MAX)</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedData</para><para>Indexed: False</para><para>Nullable: True</para></param>
    ''' <param name="blnScannedIsRFiD"><para>DataType: bit</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedIsRFiD</para><para>Indexed: False</para><para>Nullable: True</para></param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid, ByVal dtScannedDateTime As DateTime?, ByVal strScannedData As String, ByVal blnScannedIsRFiD As Boolean?)
        ' Same full three-column overwrite as the own-connection Update, but on a connection the
        ' caller opened and keeps.
        Dim strSQL As String

        Try
            strSQL = ("UPDATE [kbRFiDBuffer] " _
                    + ("SET [ScannedDateTime] = @ScannedDateTime, [ScannedData] = @ScannedData, [ScannedIsRFiD] = @ScannedIsRFiD " _
                    + "WHERE [RFiDBufferID] = @RFiDBufferID"))

            ' No transaction is attached, so this cannot run on a connection that has a pending
            ' local transaction; use the transaction overload then.
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID

                If (Not dtScannedDateTime.HasValue) Then
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If

                If (strScannedData Is Nothing) Then
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If

                If (Not blnScannedIsRFiD.HasValue) Then
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If

                ' A missing key again means zero rows affected and no error.
                scCommand.ExecuteNonQuery()
            End Using

        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Update: Error updating record in table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try
    End Sub


    ''' <summary>
    ''' Updates a record in the "kbRFiDBuffer" table.
    ''' </summary>
    ''' <param name="scConnection">The connection</param>
    ''' <param name="guidRFiDBufferID"><para>DataType: uniqueidentifier</para><para>Required: True</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: RFiDBufferID</para><para>Indexed: True</para><para>Nullable: False</para><para>Default Value: (newid())</para></param>
    ''' <param name="aspParams">Array of SqlParameters</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        Dim lst As New List(Of String)
        Dim strSQL As String

        Try
            ' Builds the SET list exactly as the own-connection ParamArray overload does. The '@'
            ' check runs before any command exists, so a bad name fails without touching the
            ' database.
            For Each p In aspParams
                If (Not p.ParameterName.StartsWith("@")) Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                End If
                lst.Add("[" + p.ParameterName.TrimStart("@"c) + "] = " + p.ParameterName)
            Next
            ' Only the SET list varies. The WHERE clause always filters on the key bound just
            ' below.
            strSQL = ("UPDATE [kbRFiDBuffer] " _
                    + ("SET " + (Join(lst.ToArray, ", ") + " WHERE [RFiDBufferID] = @RFiDBufferID")))

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                ' The caller's parameters join this command after the key; their names must match
                ' the fragments built above, which holds because both come from the same
                ' ParameterName.
                scCommand.Parameters.AddRange(aspParams)

                scCommand.ExecuteNonQuery()
            End Using

        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Update: Error updating record in table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try
    End Sub


    ''' <summary>
    ''' Updates a record in the "kbRFiDBuffer" table.
    ''' </summary>
    ''' <param name="scConnection">The connection</param>
    ''' <param name="stTransaction">The transaction</param>
    ''' <param name="guidRFiDBufferID"><para>DataType: uniqueidentifier</para><para>Required: True</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: RFiDBufferID</para><para>Indexed: True</para><para>Nullable: False</para><para>Default Value: (newid())</para></param>
    ''' <param name="dtScannedDateTime"><para>DataType: DateTime</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedDateTime</para><para>Indexed: False</para><para>Nullable: True</para><para>Default Value: (getdate())</para></param>
    ''' <param name="strScannedData"><para>DataType: nvarchar (MAX)</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedData</para><para>Indexed: False</para><para>Nullable: True</para></param>
    ''' <param name="blnScannedIsRFiD"><para>DataType: bit</para><para>Required: False</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: ScannedIsRFiD</para><para>Indexed: False</para><para>Nullable: True</para></param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidRFiDBufferID As Guid, ByVal dtScannedDateTime As DateTime?, ByVal strScannedData As String, ByVal blnScannedIsRFiD As Boolean?)
        Dim strSQL As String

        Try
            strSQL = ("UPDATE [kbRFiDBuffer] " _
                    + ("SET [ScannedDateTime] = @ScannedDateTime, [ScannedData] = @ScannedData, [ScannedIsRFiD] = @ScannedIsRFiD " _
                    + "WHERE [RFiDBufferID] = @RFiDBufferID"))

            ' The command joins stTransaction, so the overwrite of all three columns is undone if
            ' the caller rolls back.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' Matching is by key alone. Inside the transaction, a row inserted earlier in the
                ' same transaction can be found and updated before commit.
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID

                If (Not dtScannedDateTime.HasValue) Then
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If

                If (strScannedData Is Nothing) Then
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If

                If (Not blnScannedIsRFiD.HasValue) Then
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If

                ' Errors propagate wrapped, leaving stTransaction open for the caller to roll
                ' back.
                scCommand.ExecuteNonQuery()
            End Using

        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Update: Error updating record in table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try
    End Sub


    ''' <summary>
    ''' Updates a record in the "kbRFiDBuffer" table.
    ''' </summary>
    ''' <param name="scConnection">The connection</param>
    ''' <param name="stTransaction">The transaction</param>
    ''' <param name="guidRFiDBufferID"><para>DataType: uniqueidentifier</para><para>Required: True</para><para></para><para>Table: kbRFiDBuffer</para><para>Column: RFiDBufferID</para><para>Indexed: True</para><para>Nullable: False</para><para>Default Value: (newid())</para></param>
    ''' <param name="aspParams">Array of SqlParameters</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidRFiDBufferID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        Dim lst As New List(Of String)
        Dim strSQL As String

        Try
            ' The loop stops at the first parameter without a leading '@'. Nothing has been sent
            ' yet at that point, so the transaction is untouched.
            For Each p In aspParams
                If (Not p.ParameterName.StartsWith("@")) Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                End If
                lst.Add("[" + p.ParameterName.TrimStart("@"c) + "] = " + p.ParameterName)
            Next
            ' Example: a single parameter @ScannedDateTime gives "UPDATE [kbRFiDBuffer] SET
            ' [ScannedDateTime] = @ScannedDateTime WHERE [RFiDBufferID] = @RFiDBufferID".
            strSQL = ("UPDATE [kbRFiDBuffer] " _
                    + ("SET " + (Join(lst.ToArray, ", ") + " WHERE [RFiDBufferID] = @RFiDBufferID")))

            ' Combines the partial SET list with the caller's transaction; commit or rollback
            ' decides whether the listed columns change.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                scCommand.Parameters.AddRange(aspParams)

                ' The statement changes at most the rows whose key matches; a missing key affects
                ' zero rows.
                scCommand.ExecuteNonQuery()
            End Using

        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Update: Error updating record in table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every record in the "kbRFiDBuffer" table.
    ''' </summary>
    Friend Shared Sub Delete()
        ' Takes no key. The statement has no WHERE clause and removes every row in kbRFiDBuffer.
        Try
            ' Runs on its own connection outside any caller transaction, so the delete commits
            ' immediately and a caller's rollback cannot undo it.
            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand("DELETE FROM [kbRFiDBuffer]", scConnection)
                    ' On an already empty table, zero rows are affected and the call still
                    ' succeeds.
                    scCommand.ExecuteNonQuery()
                End Using

                scConnection.Close()
            End Using

        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            ' Uses the same wrapping scheme as Insert and Update, with a Delete-specific message
            ' prefix.
            Throw New ApplicationException(("clsDbkbRFiDBuffer.Delete: Error deleting records from table ""kbRFiDBuffer"": " _
                            + ex.Message), ex)
        End Try
    End Sub

End Class
