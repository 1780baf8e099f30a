Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Collections.Generic

Partial Friend NotInheritable Class clsDbNLISTesting

#Region "Retrieval Methods"
    ''' <summary>
    ''' Retrieves data from database. If stTransaction is Nothing, scConnection must be open.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection: database connection</param>
    ''' <param name="stTransaction">SqlTransaction: database transaction object or Nothing</param>
    ''' <param name="lngfldNLISTestingID">Long</param>
    ''' <returns>DataSet: results</returns>
    ''' <remarks>Created 03-14-11 modSpoofCreator v3.4</remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
            ByVal lngfldNLISTestingID As Long) As DataSet
        ' A missing ID gives a DataSet with no rows rather than an exception.
        Try
            'create sql command
            Dim strSQL As String = "SELECT " & _
                    "[fldNLISTestingID], " & _
                    "[fldNLISTestingType], [fldNLISTestingProgram], [fldNLISTestingstatusCode], [fldNLISTestingStateCode], [fldNLISTestingProcessorType], [fldNLISTestingRegim], [fldNLISTestingBasis], [fldNLISTestingReportable], [fldNLISTestingCritical], [fldNLISTestingResidue], [fldNLISTestingAction], [fldNLISTestingInstructions] " & _
                    "FROM [NLISTesting] " & _
                    "WHERE [fldNLISTestingID] = @fldNLISTestingID"
            ' The transaction is passed through so the command is enlisted when the connection has
            ' a pending transaction; SqlClient refuses to run the command otherwise.
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                'add parameters
                scmCommand.Parameters.AddWithValue("@fldNLISTestingID", lngfldNLISTestingID)
                'run sql
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    'fill data set
                    Dim ds As New DataSet
                    ' The DataTable is named "NLISTesting" so callers can index ds.Tables by that
                    ' name.
                    sdaAdapter.Fill(ds, "NLISTesting")
                    'return the dataset
                    Return ds
                End Using 'adapter
            End Using 'command
        Catch thrU As System.Threading.ThreadAbortException
            ' An abort is rethrown as is so it is not wrapped in ApplicationException below.
            Throw
        Catch exc As Exception
            ' Every other failure is wrapped with the method and table in the message, and the
            ' original is kept as InnerException.
            Throw New ApplicationException("clsDbNLISTesting.GetRecord: Error retrieving data from table ""NLISTesting"": " & exc.Message, exc)
        End Try
    End Function
    ''' <summary>
    ''' Retrieves data from database. If stTransaction is Nothing, scConnection must be open.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection: database connection</param>
    ''' <param name="stTransaction">SqlTransaction: database transaction object or Nothing</param>
    ''' <param name="aspParams">SqlParameter(): search parameters</param>
    ''' <returns>DataSet: results</returns>
    ''' <remarks>Created 03-14-11 modSpoofCreator v3.4</remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter) As DataSet
        Try
            'create a new list to store the sql text
            Dim alst As New List(Of String)
            'create sql command
            Dim strSQL As String = "SELECT " & _
                    "[fldNLISTestingID], " & _
                    "[fldNLISTestingType], [fldNLISTestingProgram], [fldNLISTestingstatusCode], [fldNLISTestingStateCode], [fldNLISTestingProcessorType], [fldNLISTestingRegim], [fldNLISTestingBasis], [fldNLISTestingReportable], [fldNLISTestingCritical], [fldNLISTestingResidue], [fldNLISTestingAction], [fldNLISTestingInstructions] " & _
                    "FROM [NLISTesting]"
            'add properties to sql
            For Each sp As SqlParameter In aspParams
                ' The leading '@' is required because the same name is used as the SQL
                ' placeholder, and the column name is derived by removing it.
                If Not sp.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                End If
                ' The parameter name doubles as the column name and the placeholder, so
                ' "@fldNLISTestingType" yields "[fldNLISTestingType] = @fldNLISTestingType". Trim
                ' strips '@' from both ends of the name.
                alst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
            Next
            'add wheres to sql
            If alst.Count > 0 Then strSQL &= " WHERE " & Join(alst.ToArray, " AND ")
            'create command sql
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                'add parameters
                scmCommand.Parameters.AddRange(aspParams)
                'run sql
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    'fill data set
                    Dim ds As New DataSet
                    ' With no parameters no WHERE clause is added and every row of the table is
                    ' returned; several parameters are combined with AND.
                    sdaAdapter.Fill(ds, "NLISTesting")
                    'return the dataset
                    Return ds
                End Using 'adapter
            End Using 'command
        Catch thrU As System.Threading.ThreadAbortException
            ' An abort is rethrown as is so it is not wrapped in ApplicationException below.
            Throw
        Catch exc As Exception
            Throw New ApplicationException("clsDbNLISTesting.GetRecord: Error retrieving data from table ""NLISTesting"": " & exc.Message, exc)
        End Try
    End Function
    ''' <summary>
    ''' Retrieves data from database using 'Where Like' logic. Non-string parameters evaluated with equals logic. If stTransaction is Nothing, scConnection must be open.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection: database connection</param>
    ''' <param name="stTransaction">SqlTransaction: database transaction object or Nothing</param>
    ''' <param name="aspParams">SqlParameter(): search parameters</param>
    ''' <returns>DataSet: results</returns>
    ''' <remarks>Created 03-14-11 modSpoofCreator v3.4</remarks>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter) As DataSet
        Try
            'create a new list to store the sql text
            Dim alst As New List(Of String)
            'create sql command
            Dim strSQL As String = "SELECT " & _
                    "[fldNLISTestingID], " & _
                    "[fldNLISTestingType], [fldNLISTestingProgram], [fldNLISTestingstatusCode], [fldNLISTestingStateCode], [fldNLISTestingProcessorType], [fldNLISTestingRegim], [fldNLISTestingBasis], [fldNLISTestingReportable], [fldNLISTestingCritical], [fldNLISTestingResidue], [fldNLISTestingAction], [fldNLISTestingInstructions] " & _
                    "FROM [NLISTesting]"
            'add properties to sql
            For Each sp As SqlParameter In aspParams
                If Not sp.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                End If
                ' Only String values get LIKE, and no wildcards are added, so the caller must put
                ' them in the value, e.g. "AB%" matches values starting with AB. Nothing, DBNull
                ' and other types fall to the equals branch.
                If TypeOf sp.Value Is String Then
                    alst.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                Else
                    alst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                End If
            Next
            'add wheres to sql
            If alst.Count > 0 Then strSQL &= " WHERE " & Join(alst.ToArray, " AND ")
            'create command sql
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                'add parameters
                scmCommand.Parameters.AddRange(aspParams)
                'run sql
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    'fill data set
                    Dim ds As New DataSet
                    ' The result table is named "NLISTesting", the same as in GetRecord, so
                    ' callers can read either result the same way.
                    sdaAdapter.Fill(ds, "NLISTesting")
                    'return the dataset
                    Return ds
                End Using 'adapter
            End Using 'command
        Catch thrU As System.Threading.ThreadAbortException
            ' An abort is rethrown as is so it is not wrapped in ApplicationException below.
            Throw
        Catch exc As Exception
            Throw New ApplicationException("clsDbNLISTesting.GetRecord: Error retrieving data from table ""NLISTesting"": " & exc.Message, exc)
        End Try
    End Function
#End Region  'retrieval methods

#Region "Delete Functions"
    ''' <summary>
    ''' Deletes the specified record(s)
    ''' </summary>
    ''' <param name="lngfldNLISTestingID">Long</param>
    ''' <remarks>Created 03-14-11 modSpoofCreator v3.4</remarks>
    Friend Shared Sub Delete(ByVal lngfldNLISTestingID As Long)
        ' Opens and closes its own connection from g_strConnectionString, so this delete commits
        ' on its own and never joins a caller's transaction.
        Try
            'create a new connection
            Dim strSQL As String = "DELETE FROM [NLISTesting] WHERE [fldNLISTestingID] = @fldNLISTestingID"
            ' Disposal at End Using closes the connection even when ExecuteNonQuery throws.
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                'create delete sql
                Using scmCommand As New SqlCommand(strSQL, scConnection)
                    'add parameters
                    scmCommand.Parameters.AddWithValue("@fldNLISTestingID", lngfldNLISTestingID)
                    'execute sql
                    scmCommand.ExecuteNonQuery()
                End Using 'command
                scConnection.Close()
            End Using 'connection
        Catch thrU As System.Threading.ThreadAbortException
            ' An abort is rethrown as is so it is not wrapped in ApplicationException below.
            Throw
        Catch exc As Exception
            Throw New ApplicationException("clsDbNLISTesting.Delete: Error deleting data from table ""NLISTesting"": " & exc.Message, exc)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the specified record(s). scConnection must be open.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection: open database connection</param>
    ''' <param name="lngfldNLISTestingID">Long</param>
    ''' <remarks>Created 03-14-11 modSpoofCreator v3.4</remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal lngfldNLISTestingID As Long)
        ' The command is given no transaction, so this overload cannot be used while the
        ' connection has a pending local transaction; SqlClient rejects the command in that case.
        Try
            'create sql
            Dim strSQL As String = "DELETE FROM [NLISTesting] WHERE [fldNLISTestingID] = @fldNLISTestingID"
            'create delete sql
            Using scmCommand As New SqlCommand(strSQL, scConnection)
                'add parameters
                scmCommand.Parameters.AddWithValue("@fldNLISTestingID", lngfldNLISTestingID)
                'execute sql
                scmCommand.ExecuteNonQuery()
            End Using 'command
        Catch thrU As System.Threading.ThreadAbortException
            ' An abort is rethrown as is so it is not wrapped in ApplicationException below.
            Throw
        Catch exc As Exception
            Throw New ApplicationException("clsDbNLISTesting.Delete: Error deleting data from table ""NLISTesting"": " & exc.Message, exc)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the specified record(s). If stTransaction is Nothing, scConnection must be open.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection: open database connection</param>
    ''' <param name="stTransaction">SqlTransaction: database transaction object or Nothing</param>
    ''' <param name="lngfldNLISTestingID">Long</param>
    ''' <remarks>Created 03-14-11 modSpoofCreator v3.4</remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldNLISTestingID As Long)
        ' An ID with no matching row deletes nothing and raises no error; the affected row count
        ' is not returned.
        Try
            'create sql
            Dim strSQL As String = "DELETE FROM [NLISTesting] WHERE [fldNLISTestingID] = @fldNLISTestingID"
            'create delete command
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                'add parameters
                scmCommand.Parameters.AddWithValue("@fldNLISTestingID", lngfldNLISTestingID)
                'execute sql
                scmCommand.ExecuteNonQuery()
            End Using 'command
        Catch thrU As System.Threading.ThreadAbortException
            ' An abort is rethrown as is so it is not wrapped in ApplicationException below.
            Throw
        Catch exc As Exception
            Throw New ApplicationException("clsDbNLISTesting.Delete: Error deleting data from table ""NLISTesting"": " & exc.Message, exc)
        End Try
    End Sub
#End Region  'delete function
End Class
