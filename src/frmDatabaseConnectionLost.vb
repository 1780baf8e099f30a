''' <summary>
''' Tells the operator that the database can't be reached. Change Connection returns Yes, Create
''' Database returns OK (offered only when blnCreate is True), Cancel returns Cancel.
''' </summary>
Public Class frmDatabaseConnectionLost

    Public Sub New(ByVal strText As String, ByVal blnCreate As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        lblText.Text = strText
        btnCreate.Visible = blnCreate
    End Sub

End Class
