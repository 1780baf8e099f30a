' Writes rows of the KNOCKINGBOX table through parameterized SQL, with two insert methods and four
' update overloads. The two inserts and one update run on a connection the caller supplies, and
' the inserts also use the caller's transaction. The other three updates each open their own
' connection from g_strConnectionString for a single statement. The DataRow-based methods pass
' column values through unchanged, DBNull included, while the argument-based updates turn Nothing
' strings and empty nullables into DBNull. Every method rethrows thread aborts as they are and
' wraps any other error in an ApplicationException, and InsertAutoKeys writes the generated key
' back into the caller's row.
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic

Partial Friend NotInheritable Class clsDbKNOCKINGBOX

#Region "Public Methods"
	''' <summary>
	''' Insert record in table "KNOCKINGBOX"
	''' Autoincrement fields will be set after insert
	''' </summary>
	''' <param name="scConnection">SqlConnection to be used</param>
	''' <param name="stTransaction">SqlTransaction to be used or Nothing</param>
	''' <param name="drRow">Source row</param>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlClient.SqlConnection, _
			ByVal stTransaction As SqlClient.SqlTransaction, _
			ByVal drRow As DataRow)
		' The caller's connection must already be open, because this method neither opens nor
		' closes it. Passing Nothing for the transaction runs both commands outside any
		' transaction. Only the two commands are disposed here, and the connection stays with the
		' caller.
		Try
			' fldKnockingBoxID is left out of the column list so the database assigns it. The
			' eleven columns and eleven parameters are paired by name, so their order in the two
			' lists only has to match each other by name, not by position.
			Dim strSQL As String = "INSERT INTO [KNOCKINGBOX] ([fldKnockingBoxRFID], [fldKnockingBoxSex], " _
					 & "[fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], " _
					 & "[fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], " _
					 & "[fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]" _
					 & ") VALUES (" _
					 & "@fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, " _
					 & "@fldKnockingBoxEarTag, @fldKnockingBoxNotes, @fldKnockingBoxProcessed, " _
					 & "@fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, " _
					 & "@fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt)"
			Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
				' Each value is read from the row by column name and passed as is, so a DBNull in
				' the row is sent as SQL NULL. A row missing any of these columns throws while the
				' parameters are being built, before the insert runs, and ends up wrapped by the
				' handler below.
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
			' The identity is read by a second command on the same connection and transaction, so
			' it has to follow the insert directly on that connection. For example, if the new row
			' received key 1042, ExecuteScalar returns 1042, and the DataRow converts it to the
			' column's type as it stores it in place.
			Using cmdIdentity As SqlClient.SqlCommand = New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
				drRow("fldKnockingBoxID") = cmdIdentity.ExecuteScalar
			End Using
		Catch exThread As System.Threading.ThreadAbortException
			' Thread aborts are rethrown untouched so the general handler below does not turn them
			' into ApplicationException.
			Throw
		Catch ex As Exception
			' This covers a failure in either the insert or the identity read. The original
			' exception is kept as InnerException, and the row's key is only assigned when both
			' commands succeed.
			Throw New ApplicationException("clsDbKNOCKINGBOX.InsertAutoKeys: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Sub

	''' <summary>
	''' Insert record in table "KNOCKINGBOX"
	''' Lookup and Autoincrement fields will be inserted
	''' </summary>
	''' <param name="scConnection">SqlConnection to be used</param>
	''' <param name="stTransaction">SqlTransaction to be used or Nothing</param>
	''' <param name="drRow">Source row</param>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, _
			ByVal stTransaction As SqlClient.SqlTransaction, _
			ByVal drRow As DataRow)
		' Follows the same connection and transaction rules as InsertAutoKeys, but the caller
		' supplies the key and nothing is read back, so the row is left unchanged.
		Try
			Dim strSQL As String = "INSERT INTO [KNOCKINGBOX] ([fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], " _
					 & "[fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], " _
					 & "[fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], " _
					 & "[fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]" _
					 & ") VALUES (" _
					 & "@fldKnockingBoxID, @fldKnockingBoxRFID, @fldKnockingBoxSex, " _
					 & "@fldKnockingBoxDentition, @fldKnockingBoxEarTag, @fldKnockingBoxNotes, " _
					 & "@fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, " _
					 & "@fldNLISTestingInstructions, @fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt)"
			Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
				' The key comes from the row like every other column, so fldKnockingBoxID must be
				' set before the call. A DBNull there is sent as NULL, just like any other column.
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
		Catch exThread As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.Insert: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Sub

	''' <summary>
	''' Update record in table "KNOCKINGBOX"
	''' </summary>
	''' <param name="lngfldKnockingBoxID">Primary key</param>
	Friend Shared Sub Update(ByVal lngfldKnockingBoxID As Long, _
			ByVal strfldKnockingBoxRFID As String, _
			ByVal strfldKnockingBoxSex As String, _
			ByVal shtfldKnockingBoxDentition As System.Nullable(Of Short), _
			ByVal strfldKnockingBoxEarTag As String, _
			ByVal strfldKnockingBoxNotes As String, _
			ByVal blnfldKnockingBoxProcessed As Boolean, _
			ByVal strfldNLISException As String, _
			ByVal strfldNLISTestingAction As String, _
			ByVal strfldNLISTestingInstructions As String, _
			ByVal dtfldKnockingBoxDateTime As System.Nullable(Of DateTime), _
			ByVal decfldKnockingBoxLiveWgt As System.Nullable(Of Decimal))
		' Opens a fresh connection from g_strConnectionString for this one statement and attaches
		' no transaction. The update therefore commits on its own and cannot be rolled back
		' together with a caller's other work.
		Try
			' All eleven data columns are overwritten on every call, so passing Nothing or an
			' empty nullable sets that column to NULL rather than leaving its stored value alone.
			Dim strSQL As String = "UPDATE [KNOCKINGBOX] SET " _
					 & "[fldKnockingBoxRFID] = @fldKnockingBoxRFID, " _
					 & "[fldKnockingBoxSex] = @fldKnockingBoxSex, " _
					 & "[fldKnockingBoxDentition] = @fldKnockingBoxDentition, " _
					 & "[fldKnockingBoxEarTag] = @fldKnockingBoxEarTag, " _
					 & "[fldKnockingBoxNotes] = @fldKnockingBoxNotes, " _
					 & "[fldKnockingBoxProcessed] = @fldKnockingBoxProcessed, " _
					 & "[fldNLISException] = @fldNLISException, " _
					 & "[fldNLISTestingAction] = @fldNLISTestingAction, " _
					 & "[fldNLISTestingInstructions] = @fldNLISTestingInstructions, " _
					 & "[fldKnockingBoxDateTime] = @fldKnockingBoxDateTime, " _
					 & "[fldKnockingBoxLiveWgt] = @fldKnockingBoxLiveWgt " _
					 & "WHERE [fldKnockingBoxID] = @fldKnockingBoxID"
			Using cnSQL As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
				cnSQL.Open()
				Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, cnSQL)
					' Only the WHERE clause uses the key. If no row has it, ExecuteNonQuery
					' affects zero rows, and since that count is never checked the call finishes
					' without error.
					cmdToExecute.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
					' RFID is assigned exactly as given. Only the string arguments below get the
					' Nothing-to-DBNull mapping.
					cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
					' A Nothing string becomes DBNull so the column is set to NULL. An empty
					' string is not Nothing, so it is stored as an empty string.
					If strfldKnockingBoxSex Is Nothing Then
						cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
					End If
					' An empty Nullable becomes DBNull. Otherwise the boxed Nullable carries its
					' Short value, so a dentition of 4 is sent as SmallInt 4.
					If Not shtfldKnockingBoxDentition.HasValue Then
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
					' A Boolean cannot be Nothing, so the Bit column always receives 0 or 1 and
					' never NULL.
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
					' The date and the live weight below follow the same HasValue test as the
					' dentition: an empty value is sent as NULL and a present value is sent as
					' itself.
					If Not dtfldKnockingBoxDateTime.HasValue Then
						cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
					End If
					If Not decfldKnockingBoxLiveWgt.HasValue Then
						cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
					End If
					cmdToExecute.ExecuteNonQuery()
				End Using
				' Close only runs when the update succeeds. If ExecuteNonQuery throws, leaving the
				' Using block disposes the connection, which closes it anyway.
				cnSQL.Close()
			End Using
		Catch exThread As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.Update: Error updating record in table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Sub

	''' <summary>
	''' Update record in table "KNOCKINGBOX"
	''' </summary>
	''' <param name="drRow">Source row</param>
	Friend Shared Sub Update(ByVal drRow As DataRow)
		' Like the argument overload, this opens its own connection and overwrites all eleven
		' columns. It takes every value, the key included, straight from the row, so DBNull
		' entries become NULL without any Nothing checks.
		Try
			Dim strSQL As String = "UPDATE [KNOCKINGBOX] SET " _
					 & "[fldKnockingBoxRFID] = @fldKnockingBoxRFID, " _
					 & "[fldKnockingBoxSex] = @fldKnockingBoxSex, " _
					 & "[fldKnockingBoxDentition] = @fldKnockingBoxDentition, " _
					 & "[fldKnockingBoxEarTag] = @fldKnockingBoxEarTag, " _
					 & "[fldKnockingBoxNotes] = @fldKnockingBoxNotes, " _
					 & "[fldKnockingBoxProcessed] = @fldKnockingBoxProcessed, " _
					 & "[fldNLISException] = @fldNLISException, " _
					 & "[fldNLISTestingAction] = @fldNLISTestingAction, " _
					 & "[fldNLISTestingInstructions] = @fldNLISTestingInstructions, " _
					 & "[fldKnockingBoxDateTime] = @fldKnockingBoxDateTime, " _
					 & "[fldKnockingBoxLiveWgt] = @fldKnockingBoxLiveWgt " _
					 & "WHERE [fldKnockingBoxID] = @fldKnockingBoxID"
			Using cnSQL As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
				cnSQL.Open()
				Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, cnSQL)
					' The row's current fldKnockingBoxID value selects the record, so a key edited
					' in memory targets the record with the edited value. A row marked Deleted
					' cannot be read this way and throws, which is then wrapped below.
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
					' As in the other overloads, the affected-row count is ignored, so a key that
					' matches no record finishes silently.
					cmdToExecute.ExecuteNonQuery()
				End Using
				cnSQL.Close()
			End Using
		Catch exThread As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.Update: Error updating record in table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Sub


	''' <summary>
	''' Update record in table "KNOCKINGBOX"
	''' </summary>
	''' <param name="lngfldKnockingBoxID">Primary key</param>
	''' <param name="aspParams">Array of SqlParameter</param>
	Friend Shared Sub Update(ByVal lngfldKnockingBoxID As Long, ByVal ParamArray aspParams() As SqlParameter)
		' Builds the SET list from the caller's parameters, so only those columns change. Each
		' parameter name, minus its leading "@", must be a KNOCKINGBOX column name.
		Try
			Dim alsColumns As New List(Of String)
			' For example, the parameters @fldKnockingBoxNotes and @fldKnockingBoxProcessed
			' produce "UPDATE [KNOCKINGBOX] SET [fldKnockingBoxNotes] = @fldKnockingBoxNotes,
			' [fldKnockingBoxProcessed] = @fldKnockingBoxProcessed WHERE [fldKnockingBoxID] =
			' @fldKnockingBoxID".
			For Each spParam As SqlParameter In aspParams
				' Names are checked before any connection opens, so a single bad name stops the
				' whole update. The ApplicationException thrown here is caught below and wrapped a
				' second time.
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' TrimStart strips every leading "@", and the bracketed column name is copied
				' verbatim from the parameter name, so the parameter names alone decide which
				' columns the statement writes.
				alsColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
			Next
			' With no parameters the SET list is empty, so the server rejects the statement and
			' the caller sees the wrapped ApplicationException.
			Dim strSQL As String = "UPDATE [KNOCKINGBOX] SET " & String.Join(", ", alsColumns.ToArray) _
					 & " WHERE [fldKnockingBoxID] = @fldKnockingBoxID"
			Using cnSQL As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
				cnSQL.Open()
				Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, cnSQL)
					' This method adds the key parameter itself, so callers pass only the columns
					' they want to change.
					cmdToExecute.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
					' AddRange attaches the caller's own SqlParameter objects.
					' SqlParameterCollection rejects a parameter that already belongs to another
					' command, so each call needs parameters that are not held by any other
					' command.
					cmdToExecute.Parameters.AddRange(aspParams)
					cmdToExecute.ExecuteNonQuery()
				End Using
				cnSQL.Close()
			End Using
		Catch exThread As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.Update: Error updating record in table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Sub

	''' <summary>
	''' Update record in table "KNOCKINGBOX"
	''' </summary>
	''' <param name="scConnection">SqlConnection to be used</param>
	''' <param name="lngfldKnockingBoxID">Primary key</param>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldKnockingBoxID As Long, _
			ByVal strfldKnockingBoxRFID As String, _
			ByVal strfldKnockingBoxSex As String, _
			ByVal shtfldKnockingBoxDentition As System.Nullable(Of Short), _
			ByVal strfldKnockingBoxEarTag As String, _
			ByVal strfldKnockingBoxNotes As String, _
			ByVal blnfldKnockingBoxProcessed As Boolean, _
			ByVal strfldNLISException As String, _
			ByVal strfldNLISTestingAction As String, _
			ByVal strfldNLISTestingInstructions As String, _
			ByVal dtfldKnockingBoxDateTime As System.Nullable(Of DateTime), _
			ByVal decfldKnockingBoxLiveWgt As System.Nullable(Of Decimal))
		' Uses the same statement and the same Nothing-to-DBNull mapping as the first argument
		' overload, but runs on the caller's connection, which must already be open and is left
		' open. No transaction is attached to the command, so the connection must have no pending
		' local transaction, or SqlClient refuses to execute.
		Try
			Dim strSQL As String = "UPDATE [KNOCKINGBOX] SET " _
					 & "[fldKnockingBoxRFID] = @fldKnockingBoxRFID, " _
					 & "[fldKnockingBoxSex] = @fldKnockingBoxSex, " _
					 & "[fldKnockingBoxDentition] = @fldKnockingBoxDentition, " _
					 & "[fldKnockingBoxEarTag] = @fldKnockingBoxEarTag, " _
					 & "[fldKnockingBoxNotes] = @fldKnockingBoxNotes, " _
					 & "[fldKnockingBoxProcessed] = @fldKnockingBoxProcessed, " _
					 & "[fldNLISException] = @fldNLISException, " _
					 & "[fldNLISTestingAction] = @fldNLISTestingAction, " _
					 & "[fldNLISTestingInstructions] = @fldNLISTestingInstructions, " _
					 & "[fldKnockingBoxDateTime] = @fldKnockingBoxDateTime, " _
					 & "[fldKnockingBoxLiveWgt] = @fldKnockingBoxLiveWgt " _
					 & "WHERE [fldKnockingBoxID] = @fldKnockingBoxID"
			Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
				cmdToExecute.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
				' RFID is again assigned exactly as given, while the strings below go through the
				' Nothing check.
				cmdToExecute.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
				If strfldKnockingBoxSex Is Nothing Then
					cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = DBNull.Value
				Else
					cmdToExecute.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
				End If
				If Not shtfldKnockingBoxDentition.HasValue Then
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
				If Not dtfldKnockingBoxDateTime.HasValue Then
					cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = DBNull.Value
				Else
					cmdToExecute.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
				End If
				If Not decfldKnockingBoxLiveWgt.HasValue Then
					cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = DBNull.Value
				Else
					cmdToExecute.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
				End If
				' The statement affects at most the rows matching the key. The result count is
				' discarded here as well, so a missing key gives no error.
				cmdToExecute.ExecuteNonQuery()
			End Using
		Catch exThread As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			' Errors are wrapped with the original kept as InnerException. The caller's connection
			' is left in whatever state the failure put it in, since this method never closes it.
			Throw New ApplicationException("clsDbKNOCKINGBOX.Update: Error updating record in table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Sub

#End Region

End Class
