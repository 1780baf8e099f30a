''' <summary>
''' Creates the database and its tables on a server of the operator's choice, with the login the
''' operator enters, and saves the new connection string. Returns Yes on success; on a failure
''' the error is shown and the form stays open.
''' </summary>
Public Class frmDatabaseEnterprise

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Dim strErrMessage As String = ""
        Dim strConnection As String = ""

        Cursor.Current = Cursors.WaitCursor
        If CreateDatabaseForEnterprise(strErrMessage, txtServer.Text, txtDatabase.Text, txtUser.Text, txtPassword.Text) = False Then
            Cursor.Current = Cursors.Default
            MsgBox("Failed to create Database !" & vbCrLf & strErrMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Create New Database")
            Exit Sub
        End If
        If CreateTablesForEnterprise(strErrMessage, strConnection, txtServer.Text, txtDatabase.Text, txtUser.Text, txtPassword.Text) = False Then
            Cursor.Current = Cursors.Default
            MsgBox("Failed to create Tables !" & vbCrLf & strErrMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Create New Database")
            Exit Sub
        End If
        Cursor.Current = Cursors.Default

        g_strConnectionString = strConnection
        clsAppConfigSettings.WriteSetting("ConnectionString", g_strConnectionString)
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

End Class
