''' <summary>
''' Edits the ConnectionString setting. Save stores it and returns Yes; Cancel returns No.
''' </summary>
Public Class frmDatabaseConnection

    Public Sub New(ByVal strSoftwareVersion As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.Text = "Database Connection (" & strSoftwareVersion & ")"
        txtConnectionString.Text = clsAppConfigSettings.ReadSetting("ConnectionString")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            g_strConnectionString = txtConnectionString.Text.Trim()
            clsAppConfigSettings.WriteSetting("ConnectionString", g_strConnectionString)
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        Catch ex As Exception
            Logging("frmDatabaseConnection.btnSave_Click - " & ex.Message)
            MessageBox.Show(ex.Message, "Save Connection String", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

End Class
