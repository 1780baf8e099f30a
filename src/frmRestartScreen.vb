''' <summary>
''' Restarts the program so that new settings take effect. A new process is started and this one
''' ends, so nothing after the caller's ShowDialog or Application.Run goes on.
''' </summary>
Public Class frmRestartScreen

    Private Sub frmRestartScreen_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Application.DoEvents()
        Logging("frmRestartScreen - restarting")
        Application.Restart()
        Process.GetCurrentProcess.Kill()
    End Sub

End Class
