''' <summary>
''' Name and value pairs of the CONFIG table, such as RFiDSerialNumber.
''' </summary>
Partial Friend NotInheritable Class clsDbCONFIG

    ''' <summary>
    ''' Returns the value stored under strfldConfigName, or Nothing when there is no such row.
    ''' </summary>
    Friend Shared Function GetValue(ByVal strfldConfigName As String) As String

        ' Reads and updates single rows of the CONFIG table. Each call opens its own connection
        ' from g_strConnectionString and closes it before returning. Names and values go in as
        ' VarChar parameters rather than inside the SQL text. Any failure reaches the caller as an
        ' ApplicationException naming the table and holding the inner error.
        Try
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using cmdToExecute As New SqlClient.SqlCommand("SELECT [fldConfigValue] FROM [CONFIG] WHERE [fldConfigName] = @fldConfigName", scConnection)
                    cmdToExecute.Parameters.Add("@fldConfigName", SqlDbType.VarChar).Value = strfldConfigName
                    Dim objValue As Object = cmdToExecute.ExecuteScalar()
                    ' ExecuteScalar gives Nothing when no row matches and DBNull when the row's
                    ' value is NULL, so the caller gets Nothing in both cases.
                    If objValue Is Nothing OrElse objValue Is DBNull.Value Then
                        GetValue = Nothing
                    Else
                        GetValue = CStr(objValue)
                    End If
                End Using
                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            ' A thread abort is rethrown as it is, so the general handler below never wraps it.
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetValue: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Stores strfldConfigValue under strfldConfigName.
    ''' </summary>
    Friend Shared Sub Update(ByVal strfldConfigName As String, ByVal strfldConfigValue As String)

        Try
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using cmdToExecute As New SqlClient.SqlCommand("UPDATE [CONFIG] SET [fldConfigValue] = @fldConfigValue WHERE [fldConfigName] = @fldConfigName", scConnection)
                    cmdToExecute.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                    cmdToExecute.Parameters.Add("@fldConfigName", SqlDbType.VarChar).Value = strfldConfigName
                    ' The affected row count is not checked, so a name with no CONFIG row changes
                    ' nothing and raises no error.
                    cmdToExecute.ExecuteNonQuery()
                End Using
                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & ex.Message, ex)
        End Try

    End Sub

End Class
