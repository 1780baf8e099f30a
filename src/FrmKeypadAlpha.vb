''' <summary>
''' An on-screen keyboard dialog that edits the text in txtText through button clicks instead of a
''' physical keyboard. Each character button's Tag holds an integer ID, which GetKey looks up in
''' m_akkKeys to pick the text for the current Shift and Caps state. The Backspace, Delete, Enter
''' and Escape buttons are matched by reference instead. Changing either Shift check box or the Caps
''' check box calls SetShiftMode, which relabels every tagged button, and the two Shift boxes mirror
''' each other. Enter, or Return typed into the box, sets DialogResult to OK and Escape sets Cancel,
''' while the edited text is exposed through Value.
''' </summary>
Public Class frmKeypadAlpha
    ''' <summary>
    ''' Key table searched by intKeyID, not by position, so if an ID appears twice the first entry
    ''' wins. Entries with blnOutputsChar False only supply a button label and insert nothing.
    ''' Letters use the four-string constructor, so Caps alone gives uppercase and Shift plus Caps
    ''' gives lowercase. Symbol keys use the two-string form, so Caps does not change them, and
    ''' keypad keys use a single string.
    ''' </summary>
    Private m_akkKeys() As KeyboardKey = {
        New KeyboardKey(0, False, "Esc"),
        New KeyboardKey(1, False, "F1"),
        New KeyboardKey(2, False, "F2"),
        New KeyboardKey(3, False, "F3"),
        New KeyboardKey(4, False, "F4"),
        New KeyboardKey(5, False, "F5"),
        New KeyboardKey(6, False, "F6"),
        New KeyboardKey(7, False, "F7"),
        New KeyboardKey(8, False, "F8"),
        New KeyboardKey(9, False, "F9"),
        New KeyboardKey(10, False, "F10"),
        New KeyboardKey(11, False, "F11"),
        New KeyboardKey(12, False, "F12"),
        New KeyboardKey(13, False, "Prt Sc"),
        New KeyboardKey(14, False, "Del"),
        New KeyboardKey(15, True, "`", "~"),
        New KeyboardKey(16, True, "1", "!"),
        New KeyboardKey(17, True, "2", "@"),
        New KeyboardKey(18, True, "3", "#"),
        New KeyboardKey(19, True, "4", "$"),
        New KeyboardKey(20, True, "5", "%"),
        New KeyboardKey(21, True, "6", "^"),
        New KeyboardKey(22, True, "7", "&"),
        New KeyboardKey(23, True, "8", "*"),
        New KeyboardKey(24, True, "9", "("),
        New KeyboardKey(25, True, "0", ")"),
        New KeyboardKey(26, True, "-", "_"),
        New KeyboardKey(27, True, "=", "+"),
        New KeyboardKey(28, False, "←"),
        New KeyboardKey(29, False, "⇥"),
        New KeyboardKey(30, True, "q", "Q", "Q", "q"),
        New KeyboardKey(31, True, "w", "W", "W", "w"),
        New KeyboardKey(32, True, "e", "E", "E", "e"),
        New KeyboardKey(33, True, "r", "R", "R", "r"),
        New KeyboardKey(34, True, "t", "T", "T", "t"),
        New KeyboardKey(35, True, "y", "Y", "Y", "y"),
        New KeyboardKey(36, True, "u", "U", "U", "u"),
        New KeyboardKey(37, True, "i", "I", "I", "i"),
        New KeyboardKey(38, True, "o", "O", "O", "o"),
        New KeyboardKey(39, True, "p", "P", "P", "p"),
        New KeyboardKey(40, True, "[", "{"),
        New KeyboardKey(41, True, "]", "}"),
        New KeyboardKey(42, True, "\", "|"),
        New KeyboardKey(43, False, "Caps"),
        New KeyboardKey(44, True, "a", "A", "A", "a"),
        New KeyboardKey(45, True, "s", "S", "S", "s"),
        New KeyboardKey(46, True, "d", "D", "D", "d"),
        New KeyboardKey(47, True, "f", "F", "F", "f"),
        New KeyboardKey(48, True, "g", "G", "G", "g"),
        New KeyboardKey(49, True, "h", "H", "H", "h"),
        New KeyboardKey(50, True, "j", "J", "J", "j"),
        New KeyboardKey(51, True, "k", "K", "K", "k"),
        New KeyboardKey(52, True, "l", "L", "L", "l"),
        New KeyboardKey(53, True, ";", ":"),
        New KeyboardKey(54, True, "'", """"),
        New KeyboardKey(55, False, "↩ Enter"),
        New KeyboardKey(56, False, "SHIFT"),
        New KeyboardKey(57, True, "z", "Z", "Z", "z"),
        New KeyboardKey(58, True, "x", "X", "X", "x"),
        New KeyboardKey(59, True, "c", "C", "C", "c"),
        New KeyboardKey(60, True, "v", "V", "V", "v"),
        New KeyboardKey(61, True, "b", "B", "B", "b"),
        New KeyboardKey(62, True, "n", "N", "N", "n"),
        New KeyboardKey(63, True, "m", "M", "M", "m"),
        New KeyboardKey(64, True, ",", "<"),
        New KeyboardKey(65, True, ".", ">"),
        New KeyboardKey(66, True, "/", "?"),
        New KeyboardKey(67, False, "SHIFT"),
        New KeyboardKey(68, False, "ctrl"),
        New KeyboardKey(69, False, ""),
        New KeyboardKey(70, False, "alt"),
        New KeyboardKey(71, True, " "),
        New KeyboardKey(72, False, "alt"),
        New KeyboardKey(73, False, ""),
        New KeyboardKey(74, False, ""),
        New KeyboardKey(75, False, "ctrl"),
        New KeyboardKey(76, False, "Num Lock"),
        New KeyboardKey(77, True, "/"),
        New KeyboardKey(78, True, "*"),
        New KeyboardKey(79, True, "-"),
        New KeyboardKey(80, True, "7"),
        New KeyboardKey(81, True, "8"),
        New KeyboardKey(82, True, "9"),
        New KeyboardKey(83, True, "+"),
        New KeyboardKey(84, True, "4"),
        New KeyboardKey(85, True, "5"),
        New KeyboardKey(86, True, "6"),
        New KeyboardKey(87, True, "1"),
        New KeyboardKey(88, True, "2"),
        New KeyboardKey(89, True, "3"),
        New KeyboardKey(90, False, "ENT"),
        New KeyboardKey(91, True, "0"),
        New KeyboardKey(92, True, ".")}
    ''' <summary>
    ''' A value type, so GetKey hands back a copy and changing the result never alters the table.
    ''' </summary>
    Private Structure KeyboardKey
        Public intKeyID As Integer
        Public blnOutputsChar As Boolean
        Public strNormal As String
        Public strShift As String
        Public strCaps As String
        Public strShiftCaps As String
        ''' <summary>
        ''' All four states share one text, e.g. "Esc" shows "Esc" whatever Shift and Caps are.
        ''' </summary>
        Public Sub New(ByVal intKeyID As Integer, ByVal blnOutputsChar As Boolean, ByVal strNormal As String)
            Me.intKeyID = intKeyID
            Me.blnOutputsChar = blnOutputsChar
            Me.strNormal = strNormal
            Me.strShift = strNormal
            Me.strCaps = strNormal
            Me.strShiftCaps = strNormal
        End Sub
        ''' <summary>
        ''' Caps copies the normal text and Shift plus Caps copies the shifted text, so for "1"/"!"
        ''' Caps gives "1" and Shift plus Caps gives "!".
        ''' </summary>
        Public Sub New(ByVal intKeyID As Integer, ByVal blnOutputsChar As Boolean, ByVal strNormal As String, ByVal strShift As String)
            Me.intKeyID = intKeyID
            Me.blnOutputsChar = blnOutputsChar
            Me.strNormal = strNormal
            Me.strShift = strShift
            Me.strCaps = strNormal
            Me.strShiftCaps = strShift
        End Sub
        ''' <summary>
        ''' Sets all four states explicitly, which lets letter keys invert case when Shift and Caps
        ''' are both on.
        ''' </summary>
        Public Sub New(ByVal intKeyID As Integer, ByVal blnOutputsChar As Boolean, ByVal strNormal As String, ByVal strShift As String, ByVal strCaps As String, ByVal strShiftCaps As String)
            Me.intKeyID = intKeyID
            Me.blnOutputsChar = blnOutputsChar
            Me.strNormal = strNormal
            Me.strShift = strShift
            Me.strCaps = strCaps
            Me.strShiftCaps = strShiftCaps
        End Sub
        ''' <summary>
        ''' The four branches cover every Shift and Caps combination. For example, the "q" key with
        ''' both flags True returns strShiftCaps, which is "q".
        ''' </summary>
        Public Function GetChar(ByVal blnShifted As Boolean, ByVal blnCapsLock As Boolean) As String
            If Not blnShifted And Not blnCapsLock Then
                Return Me.strNormal
            ElseIf blnShifted And Not blnCapsLock Then
                Return Me.strShift
            ElseIf Not blnShifted And blnCapsLock Then
                Return Me.strCaps
            ElseIf blnShifted And blnCapsLock Then
                Return Me.strShiftCaps
            Else
                Return Nothing
            End If
        End Function
    End Structure
    ''' <summary>
    ''' Parameterless form: the prompt keeps whatever text the designer gave lblPrompt.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Sets the label directly, so unlike the Prompt property setter the form height is left
    ''' unchanged.
    ''' </summary>
    Public Sub New(ByVal strPrompt As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        lblPrompt.Text = strPrompt
    End Sub
    ''' <summary>
    ''' Prefills the box without selecting it, unlike the Value setter, so typing inserts at the
    ''' caret.
    ''' </summary>
    Public Sub New(ByVal strPrompt As String, ByVal strValue As String)
        'Constructor which will take 2 strings - a prompt and the value
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        lblPrompt.Text = strPrompt
        txtText.Text = strValue
    End Sub
    ''' <summary>
    ''' Masks the typed text with the system password character when blnIsPassword is True.
    ''' </summary>
    Public Sub New(ByVal strPrompt As String, ByVal blnIsPassword As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        lblPrompt.Text = strPrompt
        txtText.UseSystemPasswordChar = blnIsPassword
    End Sub
    ''' <summary>
    ''' No field of its own; the state lives entirely in txtText.UseSystemPasswordChar.
    ''' </summary>
    Public Property IsPassword() As Boolean
        Get
            Return txtText.UseSystemPasswordChar
        End Get
        Set(ByVal value As Boolean)
            txtText.UseSystemPasswordChar = value
        End Set
    End Property
    ''' <summary>
    ''' The setter selects all the text, so the next character key replaces the whole value, because
    ''' the click handler removes a selection before inserting.
    ''' </summary>
    Public Property Value() As String
        Get
            Return txtText.Text
        End Get
        Set(ByVal value As String)
            txtText.Text = value
            txtText.SelectAll()
        End Set
    End Property
    ''' <summary>
    ''' Changes the form height as well as the label, so set it after construction if the layout
    ''' depends on it.
    ''' </summary>
    Public Property Prompt() As String
        Get
            Return lblPrompt.Text
        End Get
        Set(ByVal value As String)
            lblPrompt.Text = value
            ' String.IsNullOrEmpty treats Nothing and an empty prompt alike.
            If String.IsNullOrEmpty(value) Then
                'If the prompt is blank, set max height so that all characters can be displayed
                'in the txtText textbox
                Me.Height = 326
            Else
                'If a prompt is supplied, increase the height so that the label text can be shown
                Me.Height = 355
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only the buttons in this Handles list react to clicks. Special buttons are matched by
    ''' reference first, and every other button goes to the key table through its Tag.
    ''' </summary>
    Private Sub butKeypad_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles butDelete.Click, but37.Click, but16.Click, but17.Click, but22.Click, but45.Click, but20.Click, but19.Click, but24.Click, but25.Click, but27.Click, but26.Click, but31.Click, but30.Click, but34.Click, but35.Click, but33.Click, but32.Click, but40.Click, but41.Click, but39.Click, but38.Click, but58.Click, but57.Click, but59.Click, but62.Click, but63.Click, but60.Click, but61.Click, but66.Click, but64.Click, but65.Click, but36.Click, but49.Click, but48.Click, but51.Click, but50.Click, but53.Click, but52.Click, but42.Click, but47.Click, but46.Click, butEnter.Click, but23.Click, but18.Click, but44.Click, but54.Click, butBackspace.Click, butEscape.Click, butTab.Click, but15.Click, but21.Click, but71.Click
        'Handle all form keypad presses

        Dim btnSender As Button
        ' The edits below replace txtText.Text, so each branch restores the caret from this value
        ' captured before any change.
        Dim intSelectionStart As Integer
        Dim strKey As String
        Dim kkKey As KeyboardKey

        btnSender = DirectCast(sender, Button)
        intSelectionStart = txtText.SelectionStart      'Get cursor position in control

        ' Every press restores the normal window background, whatever colour the box had before.
        txtText.BackColor = Color.FromKnownColor(KnownColor.Window)

        'Determine if any special characters are pressed
        If btnSender Is butBackspace AndAlso (intSelectionStart > 0 OrElse txtText.SelectionLength > 0) Then
            'Handle the backspace button
            If txtText.SelectionLength > 0 Then
                'Characters are selected - delete them
                txtText.Text = txtText.Text.Remove(intSelectionStart, txtText.SelectionLength)
                ' Caret goes to the start of the removed range, e.g. "abcdef" with "cd" selected
                ' (start 2, length 2) becomes "abef" with the caret at 2.
                txtText.SelectionStart = intSelectionStart
            ElseIf txtText.SelectionStart > 0 Then
                'Delete just the previous key
                txtText.Text = txtText.Text.Remove(intSelectionStart - 1, 1)
                ' Removes the character left of the caret, e.g. "abc" with the caret at 3 becomes
                ' "ab" with the caret at 2.
                txtText.SelectionStart = intSelectionStart - 1
            End If
        ElseIf btnSender Is butDelete AndAlso Not chkLShift.Checked AndAlso intSelectionStart < txtText.Text.Length Then
            ' Delete only reaches here when Shift is off and the caret is before the end.
            ' Otherwise, and likewise for Backspace at position 0 with no selection, the click
            ' falls to the final Else. There it inserts nothing as long as the button's Tag maps
            ' to a key whose blnOutputsChar is False.
            If txtText.SelectionLength > 0 Then
                'Characters are selected - delete them
                txtText.Text = txtText.Text.Remove(intSelectionStart, txtText.SelectionLength)
                txtText.SelectionStart = intSelectionStart
            Else
                'Delete just the following key
                txtText.Text = txtText.Text.Remove(intSelectionStart, 1)
                ' Forward delete keeps the caret in place, e.g. "abc" with the caret at 1 becomes
                ' "ac" with the caret still at 1.
                txtText.SelectionStart = intSelectionStart
            End If
        ElseIf btnSender Is butEnter Then
            'Handle the Enter button
            Me.DialogResult = Windows.Forms.DialogResult.OK
        ElseIf btnSender Is butEscape Then
            'Handle the ESC key
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Else
            'If the button is not a special-usage button, handle it as a regular character
            kkKey = GetKey(CInt(btnSender.Tag))
            ' The Tag must convert with CInt. A Tag not found in the table yields the ID -1 key,
            ' whose blnOutputsChar is False, so nothing is typed.
            If kkKey.blnOutputsChar Then
                'Get the character for the current button make-up
                strKey = kkKey.GetChar(chkLShift.Checked, chkCaps.Checked)

                ' Removes the selection first so the typed character replaces it rather than being
                ' inserted beside it.
                If txtText.SelectionLength > 0 Then
                    'Text is selected - remove for the re-position continuation
                    txtText.Text = txtText.Text.Remove(intSelectionStart, txtText.SelectionLength)
                    ' Reset from the saved start because assigning Text just moved the selection.
                    txtText.SelectionStart = intSelectionStart
                    txtText.SelectionLength = 0
                End If

                'Add the character into the text and move the cursor
                txtText.Text = txtText.Text.Substring(0, intSelectionStart) & strKey & txtText.Text.Substring(intSelectionStart)
                ' Moves the caret past the inserted text, e.g. "ac" with the caret at 1 plus "b"
                ' becomes "abc" with the caret at 2. Shift stays checked afterwards because
                ' nothing here clears it.
                txtText.SelectionStart = intSelectionStart + strKey.Length
            End If
        End If

        ' Returns focus to the box so the caret stays visible and physical typing continues there
        ' after any button click.
        txtText.Focus()
    End Sub
    ''' <summary>
    ''' Setting chkRShift raises its CheckedChanged only when the value actually changes. Its copy
    ''' back to chkLShift then changes nothing, so the mirroring stops after one round, although
    ''' SetShiftMode runs twice for one click.
    ''' </summary>
    Private Sub chkLShift_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLShift.CheckedChanged
        'Handle the Left Shift Lock checkbox
        chkRShift.Checked = chkLShift.Checked   'Force both shift keys to the same state

        SetShiftMode(chkLShift.Checked, chkCaps.Checked)

        txtText.Focus()
    End Sub
    ''' <summary>
    ''' Mirror of the left Shift handler, and the same one-round echo applies in the other
    ''' direction.
    ''' </summary>
    Private Sub chkRShift_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRShift.CheckedChanged
        'Handle the Right Shift Lock checkbox
        chkLShift.Checked = chkRShift.Checked   'Force both shift keys to the same state

        SetShiftMode(chkRShift.Checked, chkCaps.Checked)

        txtText.Focus()
    End Sub
    ''' <summary>
    ''' Caps does not touch either Shift box; it only relabels the buttons for the new combination.
    ''' </summary>
    Private Sub chkCaps_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCaps.CheckedChanged
        'Handle pushing down the caps key
        SetShiftMode(chkLShift.Checked, chkCaps.Checked)
        txtText.Focus()
    End Sub
    ''' <summary>
    ''' Walks only the form's own Controls collection, so only buttons placed directly on the form
    ''' are relabelled. A button is skipped unless its Tag is numeric.
    ''' </summary>
    Private Sub SetShiftMode(ByVal blnShifted As Boolean, ByVal blnCapsLock As Boolean)
        Dim btnButton As Button
        Dim kkKey As KeyboardKey

        'Loop through all of the buttons and set the shift state
        For Each ctlControl As Object In Me.Controls
            If TypeOf ctlControl Is Button Then
                btnButton = DirectCast(ctlControl, Button)
                If btnButton.Tag IsNot Nothing AndAlso IsNumeric(btnButton.Tag) Then
                    kkKey = GetKey(CInt(btnButton.Tag))
                    ' IDs missing from the table come back as -1, and those buttons keep their
                    ' designer label.
                    If kkKey.intKeyID >= 0 Then
                        ' Button text treats "&" as a mnemonic prefix, so a literal ampersand must
                        ' be doubled. For example, key 22 with Shift on returns "&" and is
                        ' labelled "&&".
                        If kkKey.GetChar(blnShifted, blnCapsLock) = "&" Then
                            btnButton.Text = "&&"
                        Else
                            btnButton.Text = kkKey.GetChar(blnShifted, blnCapsLock)
                        End If
                    End If
                End If
            End If
        Next ctlControl
    End Sub
    ''' <summary>
    ''' Linear search that returns the first entry with a matching ID. If none matches, it returns a
    ''' placeholder with ID -1, an empty label and no output, so callers can test intKeyID or
    ''' blnOutputsChar instead of handling Nothing.
    ''' </summary>
    Private Function GetKey(ByVal intKeyID As Integer) As KeyboardKey
        'Get a keyboard key object based on the intkeyID property
        For Each kkKey As KeyboardKey In m_akkKeys
            If kkKey.intKeyID = intKeyID Then
                Return kkKey
            End If
        Next kkKey
        Return New KeyboardKey(-1, False, "")
    End Function
    Private Sub frmKeypadAlpha_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Handles the physical keyboard. Only Return is intercepted; other typed keys go straight into
    ''' the box and ignore the on-screen Shift and Caps state.
    ''' </summary>
    Private Sub txtText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtText.KeyPress
        'Catch the enter key
        If CStr(e.KeyChar) = vbCr Then
            ' Marking the key handled stops the text box from processing the carriage return
            ' itself, and setting DialogResult closes a form shown with ShowDialog.
            e.Handled = True
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
