' Stand-in for Microsoft SQL Server (instance CYROFEN): the catalogs (databases). Each catalog is
' one SQLite file <data folder>/<Name>.db; master always exists.

''' <summary>
''' Finds, opens and creates the catalogs' SQLite files.
''' </summary>
Module mdlCatalogs

    ''' <summary>Full path of the data folder.</summary>
    Public g_strDataFolder As String

    ''' <summary>Guards CREATE DATABASE against two clients creating the same file.</summary>
    Private ReadOnly m_objCreateLock As New Object

    ''' <summary>
    ''' Makes the data folder if missing and the master catalog's file.
    ''' </summary>
    ''' <param name="strDataFolder">data folder from the command line</param>
    Public Sub Initialise(ByVal strDataFolder As String)
        g_strDataFolder = Path.GetFullPath(strDataFolder)
        Directory.CreateDirectory(g_strDataFolder)
        If FindCatalog("master") Is Nothing Then
            Using sqlConnection As SqliteConnection = OpenCatalog("master")
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Looks a catalog up by name, ignoring case as SQL Server's default collation does.
    ''' </summary>
    ''' <param name="strName">catalog name</param>
    ''' <returns>the name as its file spells it, or Nothing if there is no such catalog</returns>
    Public Function FindCatalog(ByVal strName As String) As String
        Try
            For Each strFile As String In Directory.GetFiles(g_strDataFolder, "*.db")
                Dim strFileName As String = Path.GetFileNameWithoutExtension(strFile)
                If String.Equals(strFileName, strName, StringComparison.OrdinalIgnoreCase) Then
                    Return strFileName
                End If
            Next
        Catch exc As Exception
            Console.WriteLine("catalog lookup failed: " & exc.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a SQLite connection to a catalog's file (which SQLite creates if missing).
    ''' </summary>
    ''' <param name="strName">catalog name as its file spells it</param>
    ''' <returns>the open connection</returns>
    Public Function OpenCatalog(ByVal strName As String) As SqliteConnection
        Dim strPath As String = Path.Combine(g_strDataFolder, strName & ".db")
        Dim sqlConnection As New SqliteConnection("Data Source=" & strPath & ";Version=3")
        sqlConnection.Open()
        ' Several clients may write at once: wait for a lock rather than fail at once.
        Using sqlCommand As New SqliteCommand("PRAGMA busy_timeout = 10000", sqlConnection)
            sqlCommand.ExecuteNonQuery()
        End Using
        Return sqlConnection
    End Function

    ''' <summary>
    ''' CREATE DATABASE: makes a new catalog file. Fails, as SQL Server does, if the name is taken.
    ''' </summary>
    ''' <param name="strName">new catalog name</param>
    Public Sub CreateCatalog(ByVal strName As String)
        If Not Regex.IsMatch(strName, "^[A-Za-z_][A-Za-z0-9_]*$") Then
            Throw New clsSqlServerException(102, "Incorrect syntax near '" & strName & "'.")
        End If
        SyncLock m_objCreateLock
            If FindCatalog(strName) IsNot Nothing Then
                Throw New clsSqlServerException(1801, "Database '" & strName & "' already exists. Choose a different database name.")
            End If
            Using sqlConnection As SqliteConnection = OpenCatalog(strName)
            End Using
        End SyncLock
        Console.WriteLine("created catalog " & strName & " in " & Path.Combine(g_strDataFolder, strName & ".db"))
    End Sub

End Module

''' <summary>
''' An error to hand to the client as SQL Server would: its error number and message.
''' </summary>
Public Class clsSqlServerException
    Inherits Exception

    ''' <summary>SQL Server error number.</summary>
    Public ReadOnly IntNumber As Integer

    ''' <summary>
    ''' Makes the error.
    ''' </summary>
    ''' <param name="intErrorNumber">SQL Server error number</param>
    ''' <param name="strMessage">message text</param>
    Public Sub New(ByVal intErrorNumber As Integer, ByVal strMessage As String)
        MyBase.New(strMessage)
        IntNumber = intErrorNumber
    End Sub

End Class
