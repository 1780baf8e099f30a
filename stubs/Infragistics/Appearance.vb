' Stand-in for the Infragistics WinForms appearance settings that SynoLio's main form uses:
' Infragistics.Win.Appearance and the enums that its designer code assigns. Only the members the
' form sets are here. UltraLabel and UltraGrid apply the few that have a plain WinForms
' counterpart; the rest are only stored.

Namespace Infragistics.Win

    ''' <summary>
    ''' Border styles for grid parts. The values are only stored; the form also casts the integer 11
    ''' to this type, which is stored the same way.
    ''' </summary>
    Public Enum UIElementBorderStyle
        ''' <summary>A solid line.</summary>
        Solid
        ''' <summary>A dotted line.</summary>
        Dotted
    End Enum

    ''' <summary>
    ''' A Boolean setting that can also be left at its default.
    ''' </summary>
    Public Enum DefaultableBoolean
        ''' <summary>Not set; the control's default applies.</summary>
        [Default]
        ''' <summary>Off.</summary>
        [False]
    End Enum

    ''' <summary>
    ''' Direction of a background gradient. Only stored.
    ''' </summary>
    Public Enum GradientStyle
        ''' <summary>From top to bottom.</summary>
        Vertical
        ''' <summary>From left to right.</summary>
        Horizontal
    End Enum

    ''' <summary>
    ''' What a background gradient is stretched over. Only stored.
    ''' </summary>
    Public Enum GradientAlignment
        ''' <summary>The element being drawn.</summary>
        Element
    End Enum

    ''' <summary>
    ''' How text that does not fit is cut. Only stored.
    ''' </summary>
    Public Enum TextTrimming
        ''' <summary>Cut at a character and end with an ellipsis.</summary>
        EllipsisCharacter
    End Enum

    ''' <summary>
    ''' Look of grid column headers. Only stored.
    ''' </summary>
    Public Enum HeaderStyle
        ''' <summary>Flat command-bar look.</summary>
        WindowsXPCommand
    End Enum

    ''' <summary>
    ''' Colours, gradient and text settings that a control or a part of a grid is drawn with.
    ''' </summary>
    Public Class Appearance


        Private Shared ReadOnly m_strHAlignNames() As String = {"Left", "Center", "Right"}
        Private Shared ReadOnly m_strVAlignNames() As String = {"Top", "Middle", "Bottom"}

        ''' <summary>
        ''' Background colour. Color.Empty when not set.
        ''' </summary>
        Public Property BackColor As Color

        ''' <summary>
        ''' Second colour of a background gradient. Only stored.
        ''' </summary>
        Public Property BackColor2 As Color

        ''' <summary>
        ''' Direction of the background gradient. Only stored.
        ''' </summary>
        Public Property BackGradientStyle As GradientStyle

        ''' <summary>
        ''' What the background gradient is stretched over. Only stored.
        ''' </summary>
        Public Property BackGradientAlignment As GradientAlignment

        ''' <summary>
        ''' Border colour. Only stored.
        ''' </summary>
        Public Property BorderColor As Color

        ''' <summary>
        ''' Text colour. Only stored.
        ''' </summary>
        Public Property ForeColor As Color

        ''' <summary>
        ''' Horizontal text alignment: "Left", "Center" or "Right". Empty when not set.
        ''' </summary>
        Public Property TextHAlignAsString As String = ""

        ''' <summary>
        ''' Vertical text alignment: "Top", "Middle" or "Bottom". Empty when not set.
        ''' </summary>
        Public Property TextVAlignAsString As String = ""

        ''' <summary>
        ''' How text that does not fit is cut. Only stored.
        ''' </summary>
        Public Property TextTrimming As Global.Infragistics.Win.TextTrimming

        ''' <summary>
        ''' The text alignment as a ContentAlignment. An empty or unknown horizontal part means
        ''' "Left"; an empty or unknown vertical part means strDefaultVAlign.
        ''' </summary>
        ''' <param name="strDefaultVAlign">"Top", "Middle" or "Bottom".</param>
        Friend Function GetContentAlignment(ByVal strDefaultVAlign As String) As ContentAlignment
            Dim intColumn As Integer = Math.Max(0, FindName(m_strHAlignNames, TextHAlignAsString))
            Dim intRow As Integer = FindName(m_strVAlignNames, TextVAlignAsString)
            If intRow < 0 Then intRow = Math.Max(0, FindName(m_strVAlignNames, strDefaultVAlign))
            ' ContentAlignment is a bit field: TopLeft = 1, TopCenter = 2, TopRight = 4, and each row
            ' down is four bits higher (MiddleLeft = 16, BottomLeft = 256).
            Return CType(1 << (intColumn + 4 * intRow), ContentAlignment)
        End Function

        ''' <summary>
        ''' Position of strName in strNames, ignoring case, or -1 when it is empty or not there.
        ''' </summary>
        Private Shared Function FindName(ByVal strNames() As String, ByVal strName As String) As Integer
            Return Array.FindIndex(strNames, Function(strItem) String.Equals(strItem, strName, StringComparison.OrdinalIgnoreCase))
        End Function

    End Class

End Namespace
