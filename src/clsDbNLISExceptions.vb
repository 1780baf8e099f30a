' Writes rows to the SQL Server table NLISExceptions through shared Insert and Update overloads,
' one family per way of reaching the database. Overloads without a connection argument open and
' close their own connection from g_strConnectionString. Those taking an SqlConnection run on a
' connection the caller has opened and leave it open. Those that also take an SqlTransaction
' enlist each of their commands in it and leave commit or rollback to the caller. Inserts come in
' pairs: a Function that lets the database assign fldNLISExceptionID and returns it through SELECT
' @@Identity on the same connection, and a Sub that writes an ID the caller supplies. Each method
' rethrows ThreadAbortException untouched and wraps any other failure in an ApplicationException
' that names the method and the table.
Partial Friend NotInheritable Class clsDbNLISExceptions

#Region "Insert"

    Friend Shared Function Insert(ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As DateTime) As Long

        Try
            ' The column list and the VALUES list are kept in the same order. Each @name
            ' placeholder is bound by name below, so adding a column means adding it to both lists
            ' and adding a matching parameter.
            Dim strInsertStmt As String = _
                "INSERT INTO [NLISExceptions] (" & _
                    "[fldNLISExceptionType], " & _
                    "[fldNLISExceptionNLISID], " & _
                    "[fldNLISExceptionRFID], " & _
                    "[fldNLISExceptionStatusCode], " & _
                    "[fldNLISExceptionProgramCode], " & _
                    "[fldNLISExceptionDate]" & _
                ") VALUES (" & _
                    "@fldNLISExceptionType, " & _
                    "@fldNLISExceptionNLISID, " & _
                    "@fldNLISExceptionRFID, " & _
                    "@fldNLISExceptionStatusCode, " & _
                    "@fldNLISExceptionProgramCode, " & _
                    "@fldNLISExceptionDate" & _
                ")"

            ' The connection is disposed at End Using on every path, including when an exception
            ' jumps to the Catch blocks and skips the explicit Close below.
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scmdCommand As New SqlClient.SqlCommand(strInsertStmt, scConnection)

                    ' VarChar parameters are added without a size, so SqlClient sizes each one
                    ' from its value. A string argument of Nothing leaves that parameter's Value
                    ' as Nothing rather than DBNull.Value, and SqlClient treats it as a parameter
                    ' that was not supplied, so the statement fails. The DateTime must fit the SQL
                    ' datetime range; DateTime.MinValue, for instance, raises an overflow.
                    With scmdCommand.Parameters
                        .Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                        .Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                        .Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                        .Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                        .Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                        .Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate
                    End With

                    ' The affected-row count is discarded. Success is signalled only by the
                    ' absence of an exception.
                    scmdCommand.ExecuteNonQuery()

                End Using

                ' Runs after the INSERT command is disposed but in the same session, so @@Identity
                ' reports the identity value that session last generated. If none was generated,
                ' ExecuteScalar returns DBNull.Value, the conversion to Long fails, and the caller
                ' gets the wrapped ApplicationException.
                Using scmdCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                    ' ExecuteScalar returns an Object, a Decimal for @@Identity, and assigning it
                    ' to the function name converts it implicitly to Long. For example, a
                    ' generated key of 42 comes back as 42D and is returned as 42L.
                    Insert = scmdCommand.ExecuteScalar
                End Using

                ' Returns the connection to the pool before the result is handed back. End Using
                ' then disposes a connection that is already closed.
                scConnection.Close()
            End Using

        Catch threadEx As Threading.ThreadAbortException
            ' Rethrown as is, so a thread abort keeps its type instead of being wrapped by the
            ' general handler below.
            Throw

        Catch ex As Exception
            ' Any database or conversion error is wrapped with the method and table name, and the
            ' original exception stays reachable as InnerException.
            Throw New ApplicationException("clsDbNLISExceptions.Insert: Error inserting record to table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Function


    ''' <summary>
    ''' Inserts one row with an fldNLISExceptionID chosen by the caller and returns nothing. Nothing
    ''' here checks that the ID is unused, so a key conflict or a rejected explicit value surfaces
    ''' from the database as the wrapped ApplicationException.
    ''' </summary>
    Friend Shared Sub Insert(ByVal lngfldNLISExceptionID As Long, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As DateTime)

        Try
            Dim strInsertStmt As String = _
                "INSERT INTO [NLISExceptions] (" & _
                    "[fldNLISExceptionID], " & _
                    "[fldNLISExceptionType], " & _
                    "[fldNLISExceptionNLISID], " & _
                    "[fldNLISExceptionRFID], " & _
                    "[fldNLISExceptionStatusCode], " & _
                    "[fldNLISExceptionProgramCode], " & _
                    "[fldNLISExceptionDate]" & _
                ") VALUES (" & _
                    "@fldNLISExceptionID, " & _
                    "@fldNLISExceptionType, " & _
                    "@fldNLISExceptionNLISID, " & _
                    "@fldNLISExceptionRFID, " & _
                    "@fldNLISExceptionStatusCode, " & _
                    "@fldNLISExceptionProgramCode, " & _
                    "@fldNLISExceptionDate" & _
                ")"

            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scmdCommand As New SqlClient.SqlCommand(strInsertStmt, scConnection)

                    With scmdCommand.Parameters
                        ' BigInt matches the Long ID used throughout the class, both here and in
                        ' the WHERE clause of each Update overload.
                        .Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                        .Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                        .Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                        .Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                        .Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                        .Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                        .Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate
                    End With

                    scmdCommand.ExecuteNonQuery()

                End Using

                scConnection.Close()
            End Using

        Catch threadEx As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            ' This is the same message text as the generated-ID overload, so the message alone
            ' does not tell which Insert overload failed.
            Throw New ApplicationException("clsDbNLISExceptions.Insert: Error inserting record to table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Runs the same insert-and-return-key sequence as the first overload, but on a connection the
    ''' caller owns. The connection must already be open; it is neither opened, closed nor disposed
    ''' here, so the caller can make several calls on it before releasing it. This overload's
    ''' commands carry no transaction, so SqlClient refuses to run them while the connection has a
    ''' pending local transaction; use the overload that takes the SqlTransaction in that case.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As DateTime) As Long

        Try
            Dim strInsertStmt As String = _
                "INSERT INTO [NLISExceptions] (" & _
                    "[fldNLISExceptionType], " & _
                    "[fldNLISExceptionNLISID], " & _
                    "[fldNLISExceptionRFID], " & _
                    "[fldNLISExceptionStatusCode], " & _
                    "[fldNLISExceptionProgramCode], " & _
                    "[fldNLISExceptionDate]" & _
                ") VALUES (" & _
                    "@fldNLISExceptionType, " & _
                    "@fldNLISExceptionNLISID, " & _
                    "@fldNLISExceptionRFID, " & _
                    "@fldNLISExceptionStatusCode, " & _
                    "@fldNLISExceptionProgramCode, " & _
                    "@fldNLISExceptionDate" & _
                ")"

            Using scmdCommand As New SqlClient.SqlCommand(strInsertStmt, scConnection)

                With scmdCommand.Parameters
                    .Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                    .Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                    .Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                    .Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                    .Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                    .Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate
                End With

                scmdCommand.ExecuteNonQuery()

            End Using

            ' Uses the caller's connection so that @@Identity sees the session that ran the
            ' INSERT. On a fresh connection it would see no identity and return DBNull.
            Using scmdCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                Insert = scmdCommand.ExecuteScalar
            End Using

        Catch threadEx As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbNLISExceptions.Insert: Error inserting record to table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Function


    ''' <summary>
    ''' Inserts a row with an explicit ID on a connection the caller owns and has already opened.
    ''' The connection stays open afterwards, and the same pending-transaction restriction applies
    ''' as for the other overloads that take only a connection.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldNLISExceptionID As Long, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As DateTime)

        Try
            Dim strInsertStmt As String = _
                "INSERT INTO [NLISExceptions] (" & _
                    "[fldNLISExceptionID], " & _
                    "[fldNLISExceptionType], " & _
                    "[fldNLISExceptionNLISID], " & _
                    "[fldNLISExceptionRFID], " & _
                    "[fldNLISExceptionStatusCode], " & _
                    "[fldNLISExceptionProgramCode], " & _
                    "[fldNLISExceptionDate]" & _
                ") VALUES (" & _
                    "@fldNLISExceptionID, " & _
                    "@fldNLISExceptionType, " & _
                    "@fldNLISExceptionNLISID, " & _
                    "@fldNLISExceptionRFID, " & _
                    "@fldNLISExceptionStatusCode, " & _
                    "@fldNLISExceptionProgramCode, " & _
                    "@fldNLISExceptionDate" & _
                ")"

            Using scmdCommand As New SqlClient.SqlCommand(strInsertStmt, scConnection)

                With scmdCommand.Parameters
                    .Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                    .Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                    .Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                    .Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                    .Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                    .Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                    .Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate
                End With

                scmdCommand.ExecuteNonQuery()

            End Using

        Catch threadEx As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbNLISExceptions.Insert: Error inserting record to table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Inserts a row with a generated key inside the caller's transaction. Both the INSERT and the
    ''' identity query are created with stTransaction, which SqlClient requires when the connection
    ''' has a pending local transaction. The transaction must belong to scConnection. If the caller
    ''' later rolls back, the row is removed, but the key returned here has already been handed to
    ''' the caller.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As DateTime) As Long

        Try
            Dim strInsertStmt As String = _
                "INSERT INTO [NLISExceptions] (" & _
                    "[fldNLISExceptionType], " & _
                    "[fldNLISExceptionNLISID], " & _
                    "[fldNLISExceptionRFID], " & _
                    "[fldNLISExceptionStatusCode], " & _
                    "[fldNLISExceptionProgramCode], " & _
                    "[fldNLISExceptionDate]" & _
                ") VALUES (" & _
                    "@fldNLISExceptionType, " & _
                    "@fldNLISExceptionNLISID, " & _
                    "@fldNLISExceptionRFID, " & _
                    "@fldNLISExceptionStatusCode, " & _
                    "@fldNLISExceptionProgramCode, " & _
                    "@fldNLISExceptionDate" & _
                ")"

            ' Passing stTransaction enlists the insert; committing or rolling back remains the
            ' caller's job.
            Using scmdCommand As New SqlClient.SqlCommand(strInsertStmt, scConnection, stTransaction)

                With scmdCommand.Parameters
                    .Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                    .Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                    .Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                    .Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                    .Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                    .Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate
                End With

                scmdCommand.ExecuteNonQuery()

            End Using

            ' The identity query also needs the transaction, or SqlClient rejects it on a
            ' connection with a pending transaction.
            Using scmdCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                Insert = scmdCommand.ExecuteScalar
            End Using

        Catch threadEx As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbNLISExceptions.Insert: Error inserting record to table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Function


    ''' <summary>
    ''' Inserts a row with an explicit ID inside the caller's transaction. The row becomes permanent
    ''' only when the caller commits stTransaction.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldNLISExceptionID As Long, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As DateTime)

        Try
            Dim strInsertStmt As String = _
                "INSERT INTO [NLISExceptions] (" & _
                    "[fldNLISExceptionID], " & _
                    "[fldNLISExceptionType], " & _
                    "[fldNLISExceptionNLISID], " & _
                    "[fldNLISExceptionRFID], " & _
                    "[fldNLISExceptionStatusCode], " & _
                    "[fldNLISExceptionProgramCode], " & _
                    "[fldNLISExceptionDate]" & _
                ") VALUES (" & _
                    "@fldNLISExceptionID, " & _
                    "@fldNLISExceptionType, " & _
                    "@fldNLISExceptionNLISID, " & _
                    "@fldNLISExceptionRFID, " & _
                    "@fldNLISExceptionStatusCode, " & _
                    "@fldNLISExceptionProgramCode, " & _
                    "@fldNLISExceptionDate" & _
                ")"

            Using scmdCommand As New SqlClient.SqlCommand(strInsertStmt, scConnection, stTransaction)

                With scmdCommand.Parameters
                    .Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                    .Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                    .Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                    .Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                    .Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                    .Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                    .Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate
                End With

                scmdCommand.ExecuteNonQuery()

            End Using

        Catch threadEx As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbNLISExceptions.Insert: Error inserting record to table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

#End Region


#Region "Update"

    ''' <summary>
    ''' Overwrites all six data columns of the row whose fldNLISExceptionID equals the given ID, on
    ''' a connection opened and closed here. Every column is written, so to change one field the
    ''' caller must pass the current values of the others. The ParamArray overload below changes
    ''' only the columns it is given.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldNLISExceptionID As Long, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As DateTime)

        Try
            ' The WHERE clause keys on fldNLISExceptionID, and this statement never changes that
            ' column.
            Dim strUpdateStmt As String = _
                "UPDATE [NLISExceptions] SET " & _
                    "[fldNLISExceptionType] = @fldNLISExceptionType, " & _
                    "[fldNLISExceptionNLISID] = @fldNLISExceptionNLISID, " & _
                    "[fldNLISExceptionRFID] = @fldNLISExceptionRFID, " & _
                    "[fldNLISExceptionStatusCode] = @fldNLISExceptionStatusCode, " & _
                    "[fldNLISExceptionProgramCode] = @fldNLISExceptionProgramCode, " & _
                    "[fldNLISExceptionDate] = @fldNLISExceptionDate" & _
                " WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scmdCommand As New SqlClient.SqlCommand(strUpdateStmt, scConnection)

                    With scmdCommand.Parameters
                        .Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                        .Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                        .Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                        .Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                        .Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                        .Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                        .Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate
                    End With

                    ' If no row has the given ID, the UPDATE affects zero rows. Because the count
                    ' is discarded, the call still returns normally.
                    scmdCommand.ExecuteNonQuery()

                End Using

                scConnection.Close()
            End Using

        Catch threadEx As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbNLISExceptions.Update: Error updating record in table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub


    Friend Shared Sub Update(ByVal lngfldNLISExceptionID As Long, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' Collects one 'column = parameter' fragment per parameter, in the order the parameters
        ' were passed.
        Dim alstrColumns As New Generic.List(Of String)

        Try
            ' All names are checked and the SET list is built before any connection is opened, so
            ' a malformed name fails without touching the database.
            For Each spParam As SqlClient.SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                ' TrimStart removes the leading '@' to get the column name, which is placed inside
                ' the brackets verbatim. The parameter keeps its full name so it binds to the
                ' placeholder on the right of '='.
                alstrColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
            Next

            ' With an empty ParamArray the SET list is empty, the statement does not parse, and
            ' the error comes back wrapped in an ApplicationException. Callers must not pass a
            ' parameter named @fldNLISExceptionID, because that name is bound separately for the
            ' WHERE clause.
            Dim strSQLCommand As String = _
                "UPDATE [NLISExceptions] SET " & _
                String.Join(", ", alstrColumns.ToArray) & _
                " WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scmdCommand As New SqlClient.SqlCommand(strSQLCommand, scConnection)
                    scmdCommand.Parameters.Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                    ' AddRange attaches the caller's own SqlParameter objects to this command.
                    ' SqlClient lets a parameter belong to only one collection, so each call needs
                    ' newly created parameters rather than ones already used with another command.
                    scmdCommand.Parameters.AddRange(aspParams)
                    scmdCommand.ExecuteNonQuery()
                End Using

                scConnection.Close()
            End Using

        Catch threadEx As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbNLISExceptions.Update: Error updating record in table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Updates every column on a connection the caller owns and has already opened; nothing here
    ''' opens or closes it. The command carries no transaction, so it cannot run while the
    ''' connection has a pending local transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldNLISExceptionID As Long, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As DateTime)

        Try
            Dim strUpdateStmt As String = _
                "UPDATE [NLISExceptions] SET " & _
                    "[fldNLISExceptionType] = @fldNLISExceptionType, " & _
                    "[fldNLISExceptionNLISID] = @fldNLISExceptionNLISID, " & _
                    "[fldNLISExceptionRFID] = @fldNLISExceptionRFID, " & _
                    "[fldNLISExceptionStatusCode] = @fldNLISExceptionStatusCode, " & _
                    "[fldNLISExceptionProgramCode] = @fldNLISExceptionProgramCode, " & _
                    "[fldNLISExceptionDate] = @fldNLISExceptionDate" & _
                " WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            Using scmdCommand As New SqlClient.SqlCommand(strUpdateStmt, scConnection)

                With scmdCommand.Parameters
                    .Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                    .Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                    .Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                    .Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                    .Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                    .Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                    .Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate
                End With

                scmdCommand.ExecuteNonQuery()

            End Using

        Catch threadEx As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbNLISExceptions.Update: Error updating record in table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Updates only the chosen columns on a connection the caller owns and has already opened. It
    ''' follows the same naming rules, empty-list behaviour and one-collection restriction on the
    ''' parameters as the overload above.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldNLISExceptionID As Long, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Dim alstrColumns As New Generic.List(Of String)

        Try
            For Each spParam As SqlClient.SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                alstrColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
            Next

            Dim strSQLCommand As String = _
                "UPDATE [NLISExceptions] SET " & _
                String.Join(", ", alstrColumns.ToArray) & _
                " WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            Using scmdCommand As New SqlClient.SqlCommand(strSQLCommand, scConnection)
                scmdCommand.Parameters.Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                scmdCommand.Parameters.AddRange(aspParams)
                ' As in the other updates, an ID that matches no row is not reported as an error.
                scmdCommand.ExecuteNonQuery()
            End Using

        Catch threadEx As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbNLISExceptions.Update: Error updating record in table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Updates every column inside the caller's transaction. The change is undone if the caller
    ''' rolls back stTransaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldNLISExceptionID As Long, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As DateTime)

        Try
            Dim strUpdateStmt As String = _
                "UPDATE [NLISExceptions] SET " & _
                    "[fldNLISExceptionType] = @fldNLISExceptionType, " & _
                    "[fldNLISExceptionNLISID] = @fldNLISExceptionNLISID, " & _
                    "[fldNLISExceptionRFID] = @fldNLISExceptionRFID, " & _
                    "[fldNLISExceptionStatusCode] = @fldNLISExceptionStatusCode, " & _
                    "[fldNLISExceptionProgramCode] = @fldNLISExceptionProgramCode, " & _
                    "[fldNLISExceptionDate] = @fldNLISExceptionDate" & _
                " WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' stTransaction must belong to scConnection, since SqlClient rejects a transaction
            ' from another connection.
            Using scmdCommand As New SqlClient.SqlCommand(strUpdateStmt, scConnection, stTransaction)

                With scmdCommand.Parameters
                    .Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                    .Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                    .Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                    .Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                    .Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                    .Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                    .Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate
                End With

                scmdCommand.ExecuteNonQuery()

            End Using

        Catch threadEx As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbNLISExceptions.Update: Error updating record in table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

#End Region

End Class
