''' <summary>
''' Warns the operator that the tag has an NLIS testing action, with its instructions. It closes
''' on OK.
''' </summary>
Public Class frmNLISException

    Public Sub New(ByVal strAction As String, ByVal strInstructions As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        lblAction.Text = strAction
        lblInstructions.Text = strInstructions
    End Sub

End Class
