' Writes one row at a time into the KNOCKINGBOX table over a SqlConnection that the caller has
' already opened and continues to own. Callers pass each column either as a typed argument, where
' Nothing becomes SQL NULL, or inside a DataRow whose values go straight into the parameters. The
' key is either supplied by the caller or generated by the server. When the server generates it, a
' second query on the same connection reads @@Identity and hands the key back, as a return value
' or by writing it into the row. Every failure except a thread abort is rewrapped as an
' ApplicationException that names the method and the table.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading

Partial Friend NotInheritable Class clsDbKNOCKINGBOX

#Region "Insert Methods"

    ''' <summary>
    ''' Append a new record to the database KNOCKINGBOX table. Transactions are not used.
    ''' </summary>
    ''' <param name="scConnection">connection to database opened prior to Insert</param>
    ''' <param name="lngfldKnockingBoxID">KNOCKINGBOX key field: fldKnockingBoxID [bigint] (manual key) (unique)</param>
    Friend Shared Sub Insert( _
        ByVal scConnection As SqlConnection _
        , ByVal lngfldKnockingBoxID As Long _
        , ByVal strfldKnockingBoxRFID As String _
        , ByVal strfldKnockingBoxSex As String _
        , ByVal shtfldKnockingBoxDentition As Nullable(Of Short) _
        , ByVal strfldKnockingBoxEarTag As String _
        , ByVal strfldKnockingBoxNotes As String _
        , ByVal blnfldKnockingBoxProcessed As Boolean _
        , ByVal strfldNLISException As String _
        , ByVal strfldNLISTestingAction As String _
        , ByVal strfldNLISTestingInstructions As String _
        , ByVal dtfldKnockingBoxDateTime As Nullable(Of Date) _
        , ByVal decfldKnockingBoxLiveWgt As Nullable(Of Decimal) _
    )

        ' Lists all twelve columns, the key included, so the caller's lngfldKnockingBoxID is
        ' stored as given and not generated. Each parameter name matches its column name one for
        ' one.
        Const strSQL As String = "INSERT INTO [KNOCKINGBOX] " _
                & "([fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]) " _
                & "VALUES (@fldKnockingBoxID, @fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, @fldKnockingBoxEarTag, @fldKnockingBoxNotes, @fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, @fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt)"

        ' Any error raised while building or running the command reaches the handlers below.
        ' Callers therefore see either a completed insert or an exception, and nothing is returned
        ' to signal a partial result.
        Try

            ' No transaction is attached to this command. On a connection with a pending local
            ' transaction, SqlClient refuses to execute it, so use the overloads that take
            ' stTransaction in that case. End Using disposes the command but leaves the connection
            ' open for the caller.
            Using cmdToExecute As New SqlCommand(strSQL, scConnection)

                ' add parameters and values
                cmdToExecute.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
                cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
                ' A Nothing string is sent as DBNull.Value, so the column is stored as NULL. An
                ' empty string is not Nothing, so it is stored as an empty string, not as NULL.
                If strfldKnockingBoxSex Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
                End If
                ' A Nullable(Of Short) with no value compares equal to Nothing here and maps to
                ' NULL. With a value such as 4, the boxed Short 4 is sent as a smallint.
                If shtfldKnockingBoxDentition Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
                End If
                ' Each optional argument has its own If so that its parameter is added exactly
                ' once, whichever branch runs. A second Add with the same name would give the
                ' command two parameters for one placeholder.
                If strfldKnockingBoxEarTag Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
                End If
                If strfldKnockingBoxNotes Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
                End If
                ' The processed flag is a plain Boolean and is always sent, True as bit 1 and
                ' False as bit 0. This method never writes NULL to that column.
                cmdToExecute.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed
                If strfldNLISException Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
                End If
                ' Uses the same Nothing-to-NULL rule as the other optional text columns. Only a
                ' reference that is truly Nothing gives NULL; whitespace is stored as it is.
                If strfldNLISTestingAction Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
                End If
                If strfldNLISTestingInstructions Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
                End If
                ' A date with no value becomes NULL. Otherwise it is sent as SQL datetime, whose
                ' range starts in the year 1753, so an earlier Date such as Date.MinValue fails at
                ' execution and surfaces as the wrapped exception below.
                If dtfldKnockingBoxDateTime Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
                End If
                ' Precision and scale are not set on this parameter, so SqlClient derives them
                ' from the decimal value passed. For example, 512.5 is sent with scale 1.
                If decfldKnockingBoxLiveWgt Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
                End If

                ' execute query
                cmdToExecute.ExecuteNonQuery()

            End Using

        Catch ex As ThreadAbortException
            ' A ThreadAbortException is rethrown untouched so that an abort is not reported as an
            ' insert failure. The runtime would raise it again at the end of the handler in any
            ' case.
            Throw
        Catch ex As Exception
            ' Any other exception, such as a SqlException for a rejected key or value, is replaced
            ' by an ApplicationException whose message names the method and table. The original
            ' exception stays available as InnerException.
            Throw New ApplicationException("clsDbKNOCKINGBOX.Insert: " _
                & "Error inserting record to table ""KNOCKINGBOX"": " _
                & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Insert a record into the database KNOCKINGBOX table. Transactions are not used.
    ''' </summary>
    ''' <param name="scConnection">connection to database opened prior to Insert</param>
    ''' <param name="drRow">Row inserted into the KNOCKINGBOX table</param>
    ''' <remarks>This method is for database tables with automatically assigned key values.
    ''' The assigned key value is written back to the row.</remarks>
    Friend Shared Sub InsertAutoKeys( _
        ByVal scConnection As SqlConnection _
        , ByVal drRow As DataRow _
    )

        ' The key column is left out of the list so that the server supplies it. Any
        ' fldKnockingBoxID already in the DataRow is ignored on the way in and overwritten
        ' afterwards.
        Const strSQL As String = "INSERT INTO [KNOCKINGBOX] " _
                & "([fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]) " _
                & "VALUES (@fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, @fldKnockingBoxEarTag, @fldKnockingBoxNotes, @fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, @fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt)"

        ' The INSERT and the identity read share one Try, so a failure in either is wrapped the
        ' same way. If the read fails after the insert succeeded, the row exists in the table but
        ' the DataRow's key is not updated.
        Try

            ' Runs without a transaction, so nothing here undoes the insert if the identity read
            ' that follows fails.
            Using cmdToExecute As New SqlCommand(strSQL, scConnection)

                ' add parameters and values
                cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = drRow("fldKnockingBoxRFID")
                ' Values are copied from the row as they are. A DBNull in the row goes through as
                ' NULL, so no Nothing checks are needed. A column name that is missing from the
                ' row's table raises an ArgumentException, which the handler below wraps.
                cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = drRow("fldKnockingBoxSex")
                cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = drRow("fldKnockingBoxDentition")
                cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = drRow("fldKnockingBoxEarTag")
                cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = drRow("fldKnockingBoxNotes")
                ' Unlike the typed overloads, this path sends NULL for the processed flag when the
                ' row holds DBNull in that column.
                cmdToExecute.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = drRow("fldKnockingBoxProcessed")
                cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = drRow("fldNLISException")
                cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = drRow("fldNLISTestingAction")
                cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = drRow("fldNLISTestingInstructions")
                ' Assigning Value accepts any object. A row value of an unsuitable type is only
                ' rejected when ExecuteNonQuery converts it to the declared SqlDbType.
                cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = drRow("fldKnockingBoxDateTime")
                cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = drRow("fldKnockingBoxLiveWgt")

                ' execute query
                cmdToExecute.ExecuteNonQuery()

            End Using

            ' get autoincrement field's value
            Using cmdToExecute As New SqlCommand("SELECT @@Identity", scConnection)
                ' @@Identity holds the last identity value generated in this connection's session,
                ' so the read must come after the INSERT and use the same connection. If the
                ' server assigned 42, the row's fldKnockingBoxID becomes 42, and the caller sees
                ' the key through the same DataRow it passed in.
                drRow("fldKnockingBoxID") = cmdToExecute.ExecuteScalar
            End Using

        Catch ex As ThreadAbortException
            ' Rethrown unwrapped, for the same reason as in the other insert routines.
            Throw
        Catch ex As Exception
            ' The message prefix names InsertAutoKeys, which tells a log reader that the failure
            ' came from the DataRow path with a server-assigned key.
            Throw New ApplicationException("clsDbKNOCKINGBOX.InsertAutoKeys: " _
                & "Error inserting record to table ""KNOCKINGBOX"": " _
                & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Insert a record into the database KNOCKINGBOX table. Transactions are not used.
    ''' </summary>
    ''' <param name="scConnection">connection to database opened prior to Insert</param>
    ''' <param name="drRow">Row inserted into KNOCKINGBOX table</param>
    ''' <remarks>This method is for database tables with manually assigned primary key values.</remarks>
    Friend Shared Sub InsertManualKeys( _
        ByVal scConnection As SqlConnection _
        , ByVal drRow As DataRow _
    )

        ' Uses the same twelve columns as the first typed overload, but every value, the key
        ' included, comes from drRow. Nothing is read back afterwards, because the row already
        ' carries its key.
        Const strSQL As String = "INSERT INTO [KNOCKINGBOX] " _
                & "([fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]) " _
                & "VALUES (@fldKnockingBoxID, @fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, @fldKnockingBoxEarTag, @fldKnockingBoxNotes, @fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, @fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt)"

        Try

            ' Runs without a transaction, so under the server's default autocommit mode the row is
            ' committed as soon as ExecuteNonQuery returns. A DBNull key in the row is sent as
            ' NULL, and the server decides whether to accept it.
            Using cmdToExecute As New SqlCommand(strSQL, scConnection)

                ' add parameters and values
                cmdToExecute.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = drRow("fldKnockingBoxID")
                ' Parameters are matched to placeholders by name, so the order of these Add calls
                ' only mirrors the column list for readability.
                cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = drRow("fldKnockingBoxRFID")
                cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = drRow("fldKnockingBoxSex")
                cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = drRow("fldKnockingBoxDentition")
                cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = drRow("fldKnockingBoxEarTag")
                cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = drRow("fldKnockingBoxNotes")
                ' As in InsertAutoKeys, a DBNull in the row's processed column is passed on as
                ' NULL and not as False.
                cmdToExecute.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = drRow("fldKnockingBoxProcessed")
                cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = drRow("fldNLISException")
                cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = drRow("fldNLISTestingAction")
                cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = drRow("fldNLISTestingInstructions")
                cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = drRow("fldKnockingBoxDateTime")
                cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = drRow("fldKnockingBoxLiveWgt")

                ' execute query
                cmdToExecute.ExecuteNonQuery()

            End Using

        Catch ex As ThreadAbortException
            ' The abort is rethrown as it is and is not wrapped.
            Throw
        Catch ex As Exception
            ' The caught exception is kept as InnerException, so the server's own message and
            ' error number remain reachable for diagnosis.
            Throw New ApplicationException("clsDbKNOCKINGBOX.Insert: " _
                & "Error inserting record to table ""KNOCKINGBOX"": " _
                & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Append a new record to the database KNOCKINGBOX table.
    ''' </summary>
    ''' <param name="scConnection">connection to database opened prior to Insert</param>
    ''' <param name="stTransaction">transaction in which command will be executed</param>
    ''' <returns>fldKnockingBoxID [bigint] (auto-increment)</returns>
    Friend Shared Function Insert( _
        ByVal scConnection As SqlConnection _
        , ByVal stTransaction As SqlTransaction _
        , ByVal strfldKnockingBoxRFID As String _
        , ByVal strfldKnockingBoxSex As String _
        , ByVal shtfldKnockingBoxDentition As Nullable(Of Short) _
        , ByVal strfldKnockingBoxEarTag As String _
        , ByVal strfldKnockingBoxNotes As String _
        , ByVal blnfldKnockingBoxProcessed As Boolean _
        , ByVal strfldNLISException As String _
        , ByVal strfldNLISTestingAction As String _
        , ByVal strfldNLISTestingInstructions As String _
        , ByVal dtfldKnockingBoxDateTime As Nullable(Of Date) _
        , ByVal decfldKnockingBoxLiveWgt As Nullable(Of Decimal) _
    ) As Long

        ' The key column is omitted so that the server generates it. The new value is returned to
        ' the caller, not written into a row.
        Const strSQL As String = "INSERT INTO [KNOCKINGBOX] " _
                & "([fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]) " _
                & "VALUES (@fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, @fldKnockingBoxEarTag, @fldKnockingBoxNotes, @fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, @fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt)"

        ' The INSERT and the identity read share one Try. The insert may already have taken effect
        ' inside the caller's transaction when the read fails, so the caller can decide to roll
        ' back.
        Try

            ' Passing stTransaction enlists the command in the caller's transaction. The
            ' transaction must belong to scConnection, and committing or rolling it back is left
            ' to the caller.
            Using cmdToExecute As New SqlCommand(strSQL, scConnection, stTransaction)

                ' add parameters and values
                cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
                If strfldKnockingBoxSex Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
                End If
                ' Dentition becomes NULL when the argument has no value. Otherwise, for example
                ' with 2, the Short 2 is sent as smallint.
                If shtfldKnockingBoxDentition Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
                End If
                If strfldKnockingBoxEarTag Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
                End If
                If strfldKnockingBoxNotes Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
                End If
                ' The processed flag is always sent as a bit and is never NULL in this overload.
                cmdToExecute.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed
                If strfldNLISException Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
                End If
                If strfldNLISTestingAction Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
                End If
                If strfldNLISTestingInstructions Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
                End If
                ' A missing date becomes NULL. A Date before the SQL datetime range fails when the
                ' command runs, and the error is wrapped below.
                If dtfldKnockingBoxDateTime Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
                End If
                If decfldKnockingBoxLiveWgt Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
                End If

                ' execute query
                cmdToExecute.ExecuteNonQuery()

            End Using

            ' get autoincrement field's value
            Using cmdToExecute As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                ' The read uses the same connection and transaction as the INSERT, because
                ' @@Identity is per session and this connection rejects commands that are not
                ' enlisted in its pending transaction. SELECT @@Identity yields a numeric value
                ' that CLng turns into Long, so 42 becomes 42L. Assigning to the function name
                ' sets the value that is returned when the Try ends normally. If no identity was
                ' generated, ExecuteScalar gives DBNull and CLng throws, which the handler below
                ' wraps.
                Insert = CLng(cmdToExecute.ExecuteScalar)
            End Using

        Catch ex As ThreadAbortException
            ' The abort passes through unchanged, so it is not reported as an insert error.
            Throw
        Catch ex As Exception
            ' Any other failure, including a failed conversion of the identity value, arrives as
            ' an ApplicationException with the original exception as InnerException.
            Throw New ApplicationException("clsDbKNOCKINGBOX.Insert: " _
                & "Error inserting record to table ""KNOCKINGBOX"": " _
                & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Append a new record to the database KNOCKINGBOX table.
    ''' </summary>
    ''' <param name="scConnection">connection to database opened prior to Insert</param>
    ''' <param name="stTransaction">transaction in which command will be executed</param>
    ''' <param name="lngfldKnockingBoxID">KNOCKINGBOX key field: fldKnockingBoxID [bigint] (manual key) (unique)</param>
    Friend Shared Sub Insert( _
        ByVal scConnection As SqlConnection _
        , ByVal stTransaction As SqlTransaction _
        , ByVal lngfldKnockingBoxID As Long _
        , ByVal strfldKnockingBoxRFID As String _
        , ByVal strfldKnockingBoxSex As String _
        , ByVal shtfldKnockingBoxDentition As Nullable(Of Short) _
        , ByVal strfldKnockingBoxEarTag As String _
        , ByVal strfldKnockingBoxNotes As String _
        , ByVal blnfldKnockingBoxProcessed As Boolean _
        , ByVal strfldNLISException As String _
        , ByVal strfldNLISTestingAction As String _
        , ByVal strfldNLISTestingInstructions As String _
        , ByVal dtfldKnockingBoxDateTime As Nullable(Of Date) _
        , ByVal decfldKnockingBoxLiveWgt As Nullable(Of Decimal) _
    )

        ' Lists all twelve columns, the key included. Unlike the function overload, nothing is
        ' read back, because the caller already knows the key.
        Const strSQL As String = "INSERT INTO [KNOCKINGBOX] " _
                & "([fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]) " _
                & "VALUES (@fldKnockingBoxID, @fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, @fldKnockingBoxEarTag, @fldKnockingBoxNotes, @fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, @fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt)"

        Try

            ' Enlisted in the caller's transaction. If the server rejects the key, for instance as
            ' a duplicate, the SqlException is wrapped below, and what happens to the transaction
            ' is left to the caller.
            Using cmdToExecute As New SqlCommand(strSQL, scConnection, stTransaction)

                ' add parameters and values
                cmdToExecute.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
                ' The key is sent as bigint exactly as passed. The Long range matches bigint, so
                ' no overflow can occur here.
                cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
                If strfldKnockingBoxSex Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
                End If
                ' Dentition with no value becomes NULL, following the same rule as the other
                ' Nullable arguments.
                If shtfldKnockingBoxDentition Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
                End If
                If strfldKnockingBoxEarTag Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
                End If
                If strfldKnockingBoxNotes Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
                End If
                ' The processed flag is always sent, so a caller cannot store NULL in that column
                ' through this overload.
                cmdToExecute.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed
                If strfldNLISException Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
                End If
                If strfldNLISTestingAction Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
                End If
                If strfldNLISTestingInstructions Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
                End If
                ' A date with no value becomes NULL. A value outside the SQL datetime range fails
                ' at execution.
                If dtfldKnockingBoxDateTime Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
                End If
                If decfldKnockingBoxLiveWgt Is Nothing Then
                    cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
                End If

                ' execute query
                cmdToExecute.ExecuteNonQuery()

            End Using

        Catch ex As ThreadAbortException
            ' The abort is rethrown as it is.
            Throw
        Catch ex As Exception
            ' Wrapped like the other insert failures, with the method name, the table and the
            ' original exception preserved.
            Throw New ApplicationException("clsDbKNOCKINGBOX.Insert: " _
                & "Error inserting record to table ""KNOCKINGBOX"": " _
                & ex.Message, ex)
        End Try

    End Sub

#End Region

End Class
