' Stand-in for the Infragistics WinForms text editor that SynoLio's main form uses:
' Infragistics.Win.UltraWinEditors.UltraTextEditor, built on the WinForms TextBox.

Namespace Infragistics.Win.UltraWinEditors

    ''' <summary>
    ''' A TextBox that also takes the BeginInit and EndInit calls that the form's designer code makes
    ''' through ISupportInitialize.
    ''' </summary>
    Public Class UltraTextEditor
        Inherits TextBox
        Implements ISupportInitialize

        ''' <summary>
        ''' Start of the designer's initialisation. Nothing needs to be held back.
        ''' </summary>
        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>
        ''' End of the designer's initialisation. Nothing needs to be applied.
        ''' </summary>
        Private Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
