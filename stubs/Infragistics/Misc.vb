' Stand-in for the Infragistics WinForms label and button that SynoLio's main form uses:
' Infragistics.Win.Misc.UltraLabel and UltraButton, built on the WinForms Label and Button.

Namespace Infragistics.Win.Misc

    ''' <summary>
    ''' A Label whose Appearance sets the text alignment. AutoSize, Font and Text are the Label's own.
    ''' </summary>
    Public Class UltraLabel
        Inherits Label

        Private m_objAppearance As Global.Infragistics.Win.Appearance

        ''' <summary>
        ''' The label's appearance. Setting it applies its TextHAlignAsString and TextVAlignAsString to
        ''' TextAlign (an empty part means left or top); its other settings are only stored.
        ''' </summary>
        Public Property Appearance As Global.Infragistics.Win.Appearance
            Get
                Return m_objAppearance
            End Get
            Set(ByVal value As Global.Infragistics.Win.Appearance)
                m_objAppearance = value
                If value IsNot Nothing Then
                    Me.TextAlign = value.GetContentAlignment("Top")
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A Button; the form uses its Click event and the Button's own layout properties.
    ''' </summary>
    Public Class UltraButton
        Inherits Button
    End Class

End Namespace
