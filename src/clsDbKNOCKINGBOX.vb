' Writes, checks, purges and lists rows of the KNOCKINGBOX table through SqlClient, and each
' shared method builds its own parameterised command. Five insert routines bind the eleven data
' columns either from typed arguments, mapping Nothing to database NULL, or straight from a
' DataRow. The three that leave fldKnockingBoxID to the server then run SELECT @@Identity on the
' same connection to read the new key back. Every method except one Insert overload creates its
' own connection from g_strConnectionString and disposes it before returning. All methods rethrow
' ThreadAbortException as is and wrap any other error in an ApplicationException that names the
' method and table.
Partial Friend NotInheritable Class clsDbKNOCKINGBOX

    ''' <summary>
    ''' Insert KNOCKINGBOX record in database
    ''' </summary>
    Friend Shared Function Insert(ByVal strfldKnockingBoxRFID As String, ByVal strfldKnockingBoxSex As String, ByVal shtfldKnockingBoxDentition As System.Nullable(Of Short), ByVal strfldKnockingBoxEarTag As String, ByVal strfldKnockingBoxNotes As String, ByVal blnfldKnockingBoxProcessed As Boolean, ByVal strfldNLISException As String, ByVal strfldNLISTestingAction As String, ByVal strfldNLISTestingInstructions As String, ByVal dtfldKnockingBoxDateTime As System.Nullable(Of Date), Optional ByVal decfldKnockingBoxLiveWgt As System.Nullable(Of Decimal) = Nothing) As Long

        ' Inserts one row, leaves the key to the server and returns the new key. Strings and
        ' nullable values that are Nothing are sent as DBNull, because SqlClient treats a
        ' parameter whose Value is Nothing as not supplied. An empty string is stored as an empty
        ' string, not as NULL. Leaving out the optional live weight stores NULL in
        ' fldKnockingBoxLiveWgt. The insert and the identity read share one connection, which is
        ' opened here and disposed in the Finally block.
        Try
            Dim strSQL As String = "INSERT INTO [KNOCKINGBOX] ([fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]) VALUES (@fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, @fldKnockingBoxEarTag, @fldKnockingBoxNotes, @fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, @fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt)"
            ' The connection is created outside the inner Try so that the Finally block can reach
            ' it. A malformed connection string throws here and is still wrapped by the outer
            ' Catch.
            Dim scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            Try
                scConnection.Open()
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
                    ' Each optional column repeats this pattern: a Nothing argument becomes
                    ' DBNull, and any other value, including an empty string, is sent unchanged.
                    If strfldKnockingBoxSex Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
                    End If
                    ' A Nullable(Of Short) with no value tests as Nothing. When it has a value,
                    ' the boxed Short itself becomes the parameter value, so 4 is sent as SmallInt
                    ' 4.
                    If shtfldKnockingBoxDentition Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
                    End If
                    If strfldKnockingBoxEarTag Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
                    End If
                    If strfldKnockingBoxNotes Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
                    End If
                    ' Processed has no NULL case: the Boolean is always sent, True as bit 1 and
                    ' False as bit 0.
                    cmdToExecute.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed
                    If strfldNLISException Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
                    End If
                    If strfldNLISTestingAction Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
                    End If
                    If strfldNLISTestingInstructions Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
                    End If
                    If dtfldKnockingBoxDateTime Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        ' The Date is sent as SQL datetime. A value before the year 1753 is
                        ' outside that type's range, so the execute fails and the error is wrapped
                        ' by the outer Catch.
                        cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
                    End If
                    ' The live weight is optional only in this overload. When the caller omits it,
                    ' it arrives as Nothing and is stored as NULL.
                    If decfldKnockingBoxLiveWgt Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
                    End If
                    ' Runs the insert. A constraint or conversion error raised by the server
                    ' throws here, so the identity read below is skipped and no key is returned.
                    cmdToExecute.ExecuteNonQuery()
                End Using
                ' @@Identity holds the last identity value generated on this connection, so this
                ' read must follow the insert on the same open connection. A separate connection
                ' would not see that value.
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                    ' ExecuteScalar returns the identity as a numeric object, and CLng turns it
                    ' into the Long result, so 1234 becomes 1234L. If the server returns NULL, the
                    ' conversion throws and the outer Catch wraps it.
                    Insert = CLng(cmdToExecute.ExecuteScalar())
                End Using
                scConnection.Close()
            Finally
                ' Runs whether Open, the insert or the identity read succeeded or threw, so a
                ' failure never leaves this connection undisposed.
                If Not (scConnection Is Nothing) Then
                    scConnection.Dispose()
                End If
            End Try

        Catch ex As System.Threading.ThreadAbortException
            ' A thread abort is passed on untouched, so it is not reported as a database error.
            Throw
        Catch ex As Exception
            ' Any other failure becomes an ApplicationException whose message carries the method,
            ' the table and the original message, and the original exception is kept as
            ' InnerException.
            Throw New System.ApplicationException("clsDbKNOCKINGBOX.Insert: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Insert KNOCKINGBOX record in database
    ''' </summary>
    Friend Shared Sub Insert(ByVal lngfldKnockingBoxID As Long, ByVal strfldKnockingBoxRFID As String, ByVal strfldKnockingBoxSex As String, ByVal shtfldKnockingBoxDentition As System.Nullable(Of Short), ByVal strfldKnockingBoxEarTag As String, ByVal strfldKnockingBoxNotes As String, ByVal blnfldKnockingBoxProcessed As Boolean, ByVal strfldNLISException As String, ByVal strfldNLISTestingAction As String, ByVal strfldNLISTestingInstructions As String, ByVal dtfldKnockingBoxDateTime As System.Nullable(Of Date), ByVal decfldKnockingBoxLiveWgt As System.Nullable(Of Decimal))

        ' Same insert, but the caller supplies fldKnockingBoxID, so nothing is read back and
        ' nothing is returned. The live weight is a required argument here, though Nothing still
        ' maps to NULL like every other optional column.
        Try
            Dim strSQL As String = "INSERT INTO [KNOCKINGBOX] ([fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]) VALUES (@fldKnockingBoxID, @fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, @fldKnockingBoxEarTag, @fldKnockingBoxNotes, @fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, @fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt)"
            Dim scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            Try
                scConnection.Open()
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    ' The key is always sent, bound as BigInt from the Long argument, so every
                    ' value of that type fits the parameter.
                    cmdToExecute.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
                    cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
                    If strfldKnockingBoxSex Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
                    End If
                    If shtfldKnockingBoxDentition Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
                    End If
                    If strfldKnockingBoxEarTag Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
                    End If
                    If strfldKnockingBoxNotes Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
                    End If
                    cmdToExecute.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed
                    If strfldNLISException Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
                    End If
                    If strfldNLISTestingAction Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
                    End If
                    If strfldNLISTestingInstructions Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
                    End If
                    If dtfldKnockingBoxDateTime Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
                    End If
                    If decfldKnockingBoxLiveWgt Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = System.DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
                    End If
                    cmdToExecute.ExecuteNonQuery()
                End Using
                ' Only one command runs, so the connection closes right after the insert. The
                ' Finally block still disposes it if the insert throws.
                scConnection.Close()
            Finally
                If Not (scConnection Is Nothing) Then
                    scConnection.Dispose()
                End If
            End Try

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            ' The message uses the same Insert label as the other Insert overloads, so only the
            ' stack trace tells them apart.
            Throw New System.ApplicationException("clsDbKNOCKINGBOX.Insert: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Insert KNOCKINGBOX record in database
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As DataRow)

        ' Inserts a DataRow's values and writes the server-generated key back into the row's
        ' fldKnockingBoxID column. The row's own fldKnockingBoxID value is not sent. The row must
        ' contain every column named below, or the indexer throws and the error is wrapped.
        Try
            Dim strSQL As String = "INSERT INTO [KNOCKINGBOX] ([fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]) VALUES (@fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, @fldKnockingBoxEarTag, @fldKnockingBoxNotes, @fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, @fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt)"
            Dim scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            Try
                scConnection.Open()
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Values are copied from the row without a Nothing check, because a DataRow
                    ' holds DBNull for empty fields and that is sent as NULL.
                    cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = drRow("fldKnockingBoxRFID")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = drRow("fldKnockingBoxSex")
                    ' The SqlDbType only tells SqlClient how to send the row's value. A value that
                    ' cannot convert, such as non-numeric text for Dentition, fails when the
                    ' command executes.
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = drRow("fldKnockingBoxDentition")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = drRow("fldKnockingBoxEarTag")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = drRow("fldKnockingBoxNotes")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = drRow("fldKnockingBoxProcessed")
                    cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = drRow("fldNLISException")
                    cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = drRow("fldNLISTestingAction")
                    cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = drRow("fldNLISTestingInstructions")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = drRow("fldKnockingBoxDateTime")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = drRow("fldKnockingBoxLiveWgt")
                    cmdToExecute.ExecuteNonQuery()
                End Using
                ' Reads the key on the same connection that ran the insert, for the same reason as
                ' in the first Insert.
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                    ' The identity arrives as an object and is stored into the row, and the row's
                    ' column type governs any conversion. This is an ordinary edit, so an
                    ' Unchanged row becomes Modified and an Added row stays Added.
                    drRow("fldKnockingBoxID") = cmdToExecute.ExecuteScalar()
                End Using
                scConnection.Close()
            Finally
                If Not (scConnection Is Nothing) Then
                    scConnection.Dispose()
                End If
            End Try

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbKNOCKINGBOX.InsertAutoKeys: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Insert KNOCKINGBOX record in database
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As DataRow)

        ' Inserts a DataRow together with its own fldKnockingBoxID. Nothing is read back, and the
        ' row is left unchanged. The row must hold every column named below, and any DBNull values
        ' in it are sent as NULL.
        Try
            Dim strSQL As String = "INSERT INTO [KNOCKINGBOX] ([fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]) VALUES (@fldKnockingBoxID, @fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, @fldKnockingBoxEarTag, @fldKnockingBoxNotes, @fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, @fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt)"
            Dim scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            Try
                scConnection.Open()
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    ' The key is taken from the row as is. A DBNull key is sent as NULL, and the
                    ' table definition decides whether the server accepts it.
                    cmdToExecute.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = drRow("fldKnockingBoxID")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = drRow("fldKnockingBoxRFID")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = drRow("fldKnockingBoxSex")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = drRow("fldKnockingBoxDentition")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = drRow("fldKnockingBoxEarTag")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = drRow("fldKnockingBoxNotes")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = drRow("fldKnockingBoxProcessed")
                    cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = drRow("fldNLISException")
                    cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = drRow("fldNLISTestingAction")
                    cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = drRow("fldNLISTestingInstructions")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = drRow("fldKnockingBoxDateTime")
                    cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = drRow("fldKnockingBoxLiveWgt")
                    cmdToExecute.ExecuteNonQuery()
                End Using
                ' Only one command runs here. The Finally block disposes the connection on both
                ' success and failure.
                scConnection.Close()
            Finally
                If Not (scConnection Is Nothing) Then
                    scConnection.Dispose()
                End If
            End Try

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            ' The message carries the Insert label, not InsertManualKeys.
            Throw New System.ApplicationException("clsDbKNOCKINGBOX.Insert: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Insert KNOCKINGBOX record in database
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal strfldKnockingBoxRFID As String, ByVal strfldKnockingBoxSex As String, ByVal shtfldKnockingBoxDentition As System.Nullable(Of Short), ByVal strfldKnockingBoxEarTag As String, ByVal strfldKnockingBoxNotes As String, ByVal blnfldKnockingBoxProcessed As Boolean, ByVal strfldNLISException As String, ByVal strfldNLISTestingAction As String, ByVal strfldNLISTestingInstructions As String, ByVal dtfldKnockingBoxDateTime As System.Nullable(Of Date), ByVal decfldKnockingBoxLiveWgt As System.Nullable(Of Decimal)) As Long

        ' Same insert as the first overload, but it runs on the caller's connection, which must
        ' already be open. This method neither opens, closes nor disposes that connection, so
        ' several inserts can share it. The live weight is a required argument here.
        Try
            Dim strSQL As String = "INSERT INTO [KNOCKINGBOX] ([fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]) VALUES (@fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, @fldKnockingBoxEarTag, @fldKnockingBoxNotes, @fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, @fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt)"
            ' Each Using block disposes only its command, and the connection stays with the
            ' caller.
            Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
                If strfldKnockingBoxSex Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
                End If
                If shtfldKnockingBoxDentition Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = System.DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
                End If
                If strfldKnockingBoxEarTag Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
                End If
                If strfldKnockingBoxNotes Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
                End If
                cmdToExecute.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed
                If strfldNLISException Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
                End If
                If strfldNLISTestingAction Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
                End If
                If strfldNLISTestingInstructions Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
                End If
                If dtfldKnockingBoxDateTime Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
                End If
                If decfldKnockingBoxLiveWgt Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = System.DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
                End If
                cmdToExecute.ExecuteNonQuery()
            End Using
            ' Runs on the caller's connection right after the insert, so @@Identity gives the last
            ' identity value generated on that connection by the insert just made.
            Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                Insert = CLng(cmdToExecute.ExecuteScalar())
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            ' Errors that come from the caller's connection, such as an InvalidOperationException
            ' when it is closed, are wrapped the same way. The connection stays in whatever state
            ' the failure left it.
            Throw New System.ApplicationException("clsDbKNOCKINGBOX.Insert: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' True when the history in KNOCKINGBOX already holds the tag strfldKnockingBoxRFID.
    ''' </summary>
    Friend Shared Function CheckRFiD(ByVal strfldKnockingBoxRFID As String) As Boolean

        ' Counts the rows whose tag equals the given one and returns True when at least one
        ' exists: 0 rows gives False, and 3 rows gives True. An empty table therefore gives False.
        ' The match follows the column's collation.
        Try
            ' The Using block disposes the connection on every path, including failures before the
            ' explicit Close is reached.
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using cmdToExecute As New SqlClient.SqlCommand("SELECT COUNT(*) FROM [KNOCKINGBOX] WHERE [fldKnockingBoxRFID] = @fldKnockingBoxRFID", scConnection)
                    cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
                    ' COUNT(*) always returns exactly one integer row, so ExecuteScalar never
                    ' hands DBNull to CInt here.
                    CheckRFiD = CInt(cmdToExecute.ExecuteScalar()) > 0
                End Using
                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbKNOCKINGBOX.CheckRFiD: Error reading table ""KNOCKINGBOX"": " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Deletes the KNOCKINGBOX records dated before dtfldKnockingBoxDateTime.
    ''' </summary>
    Friend Shared Sub Delete(ByVal dtfldKnockingBoxDateTime As Date)

        ' Purges history by removing every row whose time is strictly earlier than the cutoff. A
        ' row exactly at the cutoff is kept: a 10:00 cutoff keeps a 10:00 row and deletes a 09:59
        ' row. A NULL fldKnockingBoxDateTime never satisfies the comparison, so such rows are
        ' never removed here. No row count is returned.
        Try
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using cmdToExecute As New SqlClient.SqlCommand("DELETE FROM [KNOCKINGBOX] WHERE [fldKnockingBoxDateTime] < @fldKnockingBoxDateTime", scConnection)
                    ' The cutoff is sent as SQL datetime. A Date before the year 1753, such as an
                    ' unset Date, is outside that range, so the call fails and the error is
                    ' wrapped.
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
                    ' Deleting zero rows is not an error, so an early cutoff simply changes
                    ' nothing.
                    cmdToExecute.ExecuteNonQuery()
                End Using
                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbKNOCKINGBOX.Delete: Error deleting data from table ""KNOCKINGBOX"": " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The history shown on the main window: tag, testing action and instructions and time of
    ''' every KNOCKINGBOX record, newest first, in the table "KNOCKINGBOX".
    ''' </summary>
    Friend Shared Function GetDataSetDisplay() As DataSet

        ' Reads four columns of every row, newest time first, for display. Rows without a time
        ' come last, because SQL Server sorts NULL as the lowest value. The returned DataSet is
        ' detached, so edits to it reach the database only through another method.
        Try
            Dim strSQL As String = "SELECT [fldKnockingBoxRFID], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime] FROM [KNOCKINGBOX] ORDER BY [fldKnockingBoxDateTime] DESC"
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                ' The adapter opens the closed connection itself for Fill and closes it
                ' afterwards, so no explicit Open is needed.
                Using sdaAdapter As New SqlClient.SqlDataAdapter(strSQL, scConnection)
                    Dim ds As New DataSet
                    ' The result table is named KNOCKINGBOX. When the query returns no rows, that
                    ' table still exists with its four columns and no rows.
                    sdaAdapter.Fill(ds, "KNOCKINGBOX")
                    ' Returning inside the Using blocks still hands back a filled DataSet, because
                    ' it holds its own copy of the rows and disposing the adapter and connection
                    ' does not empty it.
                    Return ds
                End Using
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            ' Failures while filling, such as an unreachable server, surface as this wrapped
            ' exception, so no partial DataSet is returned.
            Throw New System.ApplicationException("clsDbKNOCKINGBOX.GetDataSetDisplay: Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
        End Try

    End Function

End Class
