''' <summary>
''' The station's data classes on the SQL Server stand-in, and the enterprise database setup.
''' </summary>
Public Class DatabaseTests

    <Fact>
    Public Sub HistoryIsCheckedListedNewestFirstAndOldRecordsDeleted()
        UseDatabase()
        ' The Ticks suffix gives each run new tags, so rows left by earlier runs cannot answer
        ' these checks; the OLD and NEW prefixes keep the two apart even if both reads of Now give
        ' the same tick.
        Dim strOld As String = "OLD" & Now.Ticks
        Dim strNew As String = "NEW" & Now.Ticks
        ' Dated three days back, so it falls before the one-day cutoff given to Delete at the end,
        ' while strNew, dated now, falls after it.
        clsDbKNOCKINGBOX.Insert(strOld, "", 0, "", "", False, False, "", "", Now.AddDays(-3))
        Assert.True(clsDbKNOCKINGBOX.Insert(strNew, "", 0, "", "", False, False, "", "", Now) > 0)
        Assert.True(clsDbKNOCKINGBOX.CheckRFiD(strOld))
        Assert.False(clsDbKNOCKINGBOX.CheckRFiD("NO" & strNew))

        Dim dtHistory As DataTable = clsDbKNOCKINGBOX.GetDataSetDisplay().Tables(0)
        Assert.Equal({"fldKnockingBoxRFID", "fldNLISTestingAction", "fldNLISTestingInstructions", "fldKnockingBoxDateTime"},
                     dtHistory.Columns.Cast(Of DataColumn).Select(Function(dc) dc.ColumnName).ToArray())
        Dim adtTimes() As Date = dtHistory.Rows.Cast(Of DataRow).Select(Function(dr) CDate(dr("fldKnockingBoxDateTime"))).ToArray()
        ' Comparing the rows with a copy sorted newest first proves the display query returns them
        ' in descending fldKnockingBoxDateTime order, so strOld, the oldest, must come last.
        Assert.Equal(adtTimes.OrderByDescending(Function(dt) dt).ToArray(), adtTimes)
        Assert.Equal(strOld, dtHistory.Rows(dtHistory.Rows.Count - 1)("fldKnockingBoxRFID"))

        clsDbKNOCKINGBOX.Delete(Now.AddDays(-1))
        Assert.False(clsDbKNOCKINGBOX.CheckRFiD(strOld))
        Assert.True(clsDbKNOCKINGBOX.CheckRFiD(strNew))
    End Sub

    <Fact>
    Public Sub BufferTakesReadsAndIsEmptied()
        UseDatabase()
        Dim guidRead As Guid = clsDbkbRFiDBuffer.Insert(Now, "BUF" & Now.Ticks, True)
        ' Reading the row back by the returned GUID proves Insert returned the key the row was
        ' stored under.
        Assert.Equal(guidRead, CType(Query("SELECT [RFiDBufferID] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = '" & guidRead.ToString() & "'"), Guid))
        clsDbkbRFiDBuffer.Delete()
        ' Delete takes no argument and must leave the buffer table with no rows at all.
        Assert.Equal(0, CInt(Query("SELECT COUNT(*) FROM [kbRFiDBuffer]")))
    End Sub

    <Fact>
    Public Sub MissingTableSurfacesAsTheWrappedError()
        UseDatabase()
        Dim strSaved As String = g_strConnectionString
        ' Pointing the shared connection string at master, which has no NLISTesting table, makes
        ' the delete fail inside SQL; Finally restores it for later tests.
        g_strConnectionString = strSaved.Replace("Initial Catalog=" & gStrDatabaseName, "Initial Catalog=master")
        Try
            Dim ex As ApplicationException = Assert.Throws(Of ApplicationException)(Sub() clsDbNLISTesting.Delete(1))
            Assert.StartsWith("clsDbNLISTesting.Delete: Error deleting data from table ""NLISTesting"": ", ex.Message)
            ' 208 is SQL Server's invalid object name error, which must reach the caller as the
            ' inner exception.
            Assert.Equal(208, Assert.IsType(Of SqlClient.SqlException)(ex.InnerException).Number)
        Finally
            g_strConnectionString = strSaved
        End Try
    End Sub

    <Fact>
    Public Sub EnterpriseSetupCreatesTheDatabaseAndSavesTheConnection()
        ' A database name other than the script's own.
        UseDatabase()
        Dim strSaved As String = g_strConnectionString
        ' Dropping first keeps CreateCatalog from refusing the name with error 1801 on a rerun.
        DropDatabase("Enterprise")
        Dim strExpected As String = "Data Source=localhost\CYROFEN;Initial Catalog=Enterprise;Persist Security Info=True;User ID=sa;Password=secret"
        UiThread.Run(Sub()
                         Using frm As New frmDatabaseEnterprise
                             frm.Show()
                             frm.txtServer.Text = "localhost\CYROFEN"
                             frm.txtDatabase.Text = "Enterprise"
                             frm.txtUser.Text = "sa"
                             frm.txtPassword.Text = "secret"
                             frm.btnCreate.PerformClick()
                             Assert.Equal(DialogResult.Yes, frm.DialogResult)
                         End Using
                     End Sub)
        Assert.Equal(strExpected, g_strConnectionString)
        Assert.Equal(strExpected, clsAppConfigSettings.ReadSetting("ConnectionString"))
        ' The new database must come seeded, with RFiDSerialNumber at 1000 and KNOCKINGBOX empty.
        Assert.Equal("1000", clsDbCONFIG.GetValue("RFiDSerialNumber"))
        Assert.Equal(0, CInt(Query("SELECT COUNT(*) FROM [KNOCKINGBOX]")))
        g_strConnectionString = strSaved
        clsAppConfigSettings.WriteSetting("ConnectionString", strSaved)
    End Sub

End Class
