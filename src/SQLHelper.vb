''' <summary>
''' Runs SQL on a connection of its own, for callers that hold only a connection string.
''' </summary>
Public NotInheritable Class SQLHelper

    ''' <summary>
    ''' Opens a connection with strConnectionString, runs strCommandText as one command and
    ''' returns the number of rows affected. Errors reach the caller.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(ByVal strConnectionString As String, ByVal cmdType As CommandType, ByVal strCommandText As String) As Integer
        Using scConnection As New SqlClient.SqlConnection(strConnectionString)
            scConnection.Open()
            Using cmdToExecute As New SqlClient.SqlCommand(strCommandText, scConnection)
                cmdToExecute.CommandType = cmdType
                Return cmdToExecute.ExecuteNonQuery()
            End Using
        End Using
    End Function

End Class
