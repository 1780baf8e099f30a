''' <summary>
''' A dialog that collects a text value through on-screen keypad buttons. The constructors and the
''' Prompt, Value and IsPassword properties read and write the prompt label and the text box. Button
''' clicks go to butKeypad_Click. For ordinary keys it maps the button's Tag to an entry in
''' m_akkKeys through GetKey and splices that key's unshifted string into txtText at the caret,
''' replacing any selection first. The Enter button, or a carriage return typed in the text box,
''' sets DialogResult to OK, which closes the form when it is shown modally. SetShiftMode relabels
''' tagged buttons from the same key table for a given Shift and Caps Lock state.
''' </summary>
Public Class frmKeypadNumberic


    '---------------------------------------------------------------------------
    ' Purpose: Provides a standard on-screen keyboard form which can be used
    '          anywhere in the application.
    '
    ' NOTE: All of the alpha characters are using the following algorithm:
    '
    '   if(blnCapsLock) return blnShift ? strShiftCaps : strCaps;
    '       else        return blnShift ? strShift : strNormal; 
    '
    '    .. in other words, if Caps Lock is on, the key returns only strCaps
    '    unless the user chooses to press the Shift key in which case they 
    '    get strShiftCaps.
    '---------------------------------------------------------------------------
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Sets only the prompt label; unlike the Prompt property setter, it leaves the form height as
    ''' designed.
    ''' </summary>
    Public Sub New(ByVal strPrompt As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lblPrompt.Text = strPrompt

    End Sub
    ''' <summary>
    ''' Seeds the text box with strValue but does not call SelectAll as the Value setter does, so
    ''' the seeded text is not automatically replaced by the first keypad press.
    ''' </summary>
    Public Sub New(ByVal strPrompt As String, ByVal strValue As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lblPrompt.Text = strPrompt
        txtText.Text = strValue

    End Sub

    ''' <summary>
    ''' A Boolean second argument picks this overload and a String picks the value overload, so a
    ''' caller cannot seed both a value and password mode through one constructor.
    ''' </summary>
    Public Sub New(ByVal strPrompt As String, ByVal blnIsPassword As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lblPrompt.Text = strPrompt
        txtText.UseSystemPasswordChar = blnIsPassword

    End Sub

    ''' <summary>
    ''' One entry of the key table: an ID matched against a button's Tag, whether the key types
    ''' anything, and the string for each Shift/Caps Lock combination.
    ''' </summary>
    Private Structure KeyboardKey

        ''' <summary>
        ''' GetKey compares this against CInt(button.Tag); -1 marks the blank key that GetKey
        ''' returns when no entry matches.
        ''' </summary>
        Public intKeyID As Integer

        ' Can the key output a character?  If so, which one?
        Public blnOutputsChar As Boolean

        ' What characters does this key have for different combinations of
        ' Shift/Caps Lock. Casing is default keboard behavior 
        Public strNormal As String
        Public strShift As String
        Public strCaps As String
        Public strShiftCaps As String

        ' Constructors ... creates a key object with either one state
        ' or different states to dipslay depending on the circumstances

        Public Sub New(ByVal intKeyID As Integer, ByVal blnOutputsChar As Boolean, ByVal strNormal As String)
            Me.intKeyID = intKeyID
            Me.blnOutputsChar = blnOutputsChar
            Me.strNormal = strNormal
            ' A single-state key copies strNormal into all four states, so GetChar returns the
            ' same string under any modifier combination.
            strShift = strNormal
            strCaps = strNormal
            strShiftCaps = strNormal
        End Sub

        ''' <summary>
        ''' Two-state keys ignore Caps Lock: the caps state mirrors normal and shift-caps mirrors
        ''' shift, so key 16 gives "1" or "!" depending only on Shift.
        ''' </summary>
        Public Sub New(ByVal intKeyID As Integer, ByVal blnOutputsChar As Boolean, ByVal strNormal As String, ByVal strShift As String)
            Me.intKeyID = intKeyID
            Me.blnOutputsChar = blnOutputsChar
            Me.strNormal = strNormal
            Me.strShift = strShift
            strCaps = strNormal
            strShiftCaps = strShift
        End Sub

        ''' <summary>
        ''' Used for letters; key 30 holds "q", "Q", "Q", "q", so Shift combined with Caps Lock
        ''' gives lowercase.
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
        ''' Picks one of the four stored strings from the modifier pair; each Boolean combination
        ''' has its own test.
        ''' </summary>
        Public Function GetChar(ByVal blnShifted As Boolean, ByVal blnCapsLock As Boolean) As String
            If Not blnShifted AndAlso Not blnCapsLock Then Return strNormal
            If blnShifted AndAlso Not blnCapsLock Then Return strShift
            If Not blnShifted AndAlso blnCapsLock Then Return strCaps
            If blnShifted AndAlso blnCapsLock Then Return strShiftCaps
            Return Nothing
        End Function

    End Structure

    ''' <summary>
    ''' Masking is stored only on the text box, so this reads back whatever this setter or the
    ''' password constructor last applied.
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
    ''' Value
    ''' </summary>
    Public Property Value() As String
        Get
            Return txtText.Text
        End Get

        Set(ByVal value As String)
            ' SelectAll after seeding makes the first keypad press replace the whole value,
            ' because butKeypad_Click removes a selection before inserting.
            txtText.Text = value
            txtText.SelectAll()
        End Set
    End Property

    Public Property Prompt() As String
        Get
            Return lblPrompt.Text
        End Get

        Set(ByVal value As String)
            lblPrompt.Text = value
            ' Nothing or an empty prompt gives the shorter 326-pixel form, and any other text
            ' gives 355.
            If String.IsNullOrEmpty(value) Then
                Me.Height = 326
            Else
                Me.Height = 355
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lookup goes by intKeyID, not array position. GetKey scans linearly and returns the first
    ''' match, so IDs must stay unique. Entries with blnOutputsChar False type nothing through
    ''' butKeypad_Click and serve only as labels.
    ''' </summary>
    Private m_akkKeys() As KeyboardKey = { _
    New KeyboardKey(0, False, "Esc"), _
    New KeyboardKey(1, False, "F1"), _
    New KeyboardKey(2, False, "F2"), _
    New KeyboardKey(3, False, "F3"), _
    New KeyboardKey(4, False, "F4"), _
    New KeyboardKey(5, False, "F5"), _
    New KeyboardKey(6, False, "F6"), _
    New KeyboardKey(7, False, "F7"), _
    New KeyboardKey(8, False, "F8"), _
    New KeyboardKey(9, False, "F9"), _
    New KeyboardKey(10, False, "F10"), _
    New KeyboardKey(11, False, "F11"), _
    New KeyboardKey(12, False, "F12"), _
    New KeyboardKey(13, False, "Prt Sc"), _
    New KeyboardKey(14, False, "Del"), _
    New KeyboardKey(15, True, "`", "~"), _
    New KeyboardKey(16, True, "1", "!"), _
    New KeyboardKey(17, True, "2", "@"), _
    New KeyboardKey(18, True, "3", "#"), _
    New KeyboardKey(19, True, "4", "$"), _
    New KeyboardKey(20, True, "5", "%"), _
    New KeyboardKey(21, True, "6", "^"), _
    New KeyboardKey(22, True, "7", "&"), _
    New KeyboardKey(23, True, "8", "*"), _
    New KeyboardKey(24, True, "9", "("), _
    New KeyboardKey(25, True, "0", ")"), _
    New KeyboardKey(26, True, "-", "_"), _
    New KeyboardKey(27, True, "=", "+"), _
    New KeyboardKey(28, False, "←"), _
    New KeyboardKey(29, False, "⇥"), _
    New KeyboardKey(30, True, "q", "Q", "Q", "q"), _
    New KeyboardKey(31, True, "w", "W", "W", "w"), _
    New KeyboardKey(32, True, "e", "E", "E", "e"), _
    New KeyboardKey(33, True, "r", "R", "R", "r"), _
    New KeyboardKey(34, True, "t", "T", "T", "t"), _
    New KeyboardKey(35, True, "y", "Y", "Y", "y"), _
    New KeyboardKey(36, True, "u", "U", "U", "u"), _
    New KeyboardKey(37, True, "i", "I", "I", "i"), _
    New KeyboardKey(38, True, "o", "O", "O", "o"), _
    New KeyboardKey(39, True, "p", "P", "P", "p"), _
    New KeyboardKey(40, True, "[", "{"), _
    New KeyboardKey(41, True, "]", "}"), _
    New KeyboardKey(42, True, "\", "|"), _
    New KeyboardKey(43, False, "Caps"), _
    New KeyboardKey(44, True, "a", "A", "A", "a"), _
    New KeyboardKey(45, True, "s", "S", "S", "s"), _
    New KeyboardKey(46, True, "d", "D", "D", "d"), _
    New KeyboardKey(47, True, "f", "F", "F", "f"), _
    New KeyboardKey(48, True, "g", "G", "G", "g"), _
    New KeyboardKey(49, True, "h", "H", "H", "h"), _
    New KeyboardKey(50, True, "j", "J", "J", "j"), _
    New KeyboardKey(51, True, "k", "K", "K", "k"), _
    New KeyboardKey(52, True, "l", "L", "L", "l"), _
    New KeyboardKey(53, True, ";", ":"), _
    New KeyboardKey(54, True, "'", """"), _
    New KeyboardKey(55, False, "↩ Enter"), _
    New KeyboardKey(56, False, "SHIFT"), _
    New KeyboardKey(57, True, "z", "Z", "Z", "z"), _
    New KeyboardKey(58, True, "x", "X", "X", "x"), _
    New KeyboardKey(59, True, "c", "C", "C", "c"), _
    New KeyboardKey(60, True, "v", "V", "V", "v"), _
    New KeyboardKey(61, True, "b", "B", "B", "b"), _
    New KeyboardKey(62, True, "n", "N", "N", "n"), _
    New KeyboardKey(63, True, "m", "M", "M", "m"), _
    New KeyboardKey(64, True, ",", "<"), _
    New KeyboardKey(65, True, ".", ">"), _
    New KeyboardKey(66, True, "/", "?"), _
    New KeyboardKey(67, False, "SHIFT"), _
    New KeyboardKey(68, False, "ctrl"), _
    New KeyboardKey(69, False, ""), _
    New KeyboardKey(70, False, "alt"), _
    New KeyboardKey(71, True, " "), _
    New KeyboardKey(72, False, "alt"), _
    New KeyboardKey(73, False, ""), _
    New KeyboardKey(74, False, ""), _
    New KeyboardKey(75, False, "ctrl"), _
    New KeyboardKey(76, False, "Num Lock"), _
    New KeyboardKey(77, True, "/"), _
    New KeyboardKey(78, True, "*"), _
    New KeyboardKey(79, True, "-"), _
    New KeyboardKey(80, True, "7"), _
    New KeyboardKey(81, True, "8"), _
    New KeyboardKey(82, True, "9"), _
    New KeyboardKey(83, True, "+"), _
    New KeyboardKey(84, True, "4"), _
    New KeyboardKey(85, True, "5"), _
    New KeyboardKey(86, True, "6"), _
    New KeyboardKey(87, True, "1"), _
    New KeyboardKey(88, True, "2"), _
    New KeyboardKey(89, True, "3"), _
    New KeyboardKey(90, False, "ENT"), _
    New KeyboardKey(91, True, "0"), _
    New KeyboardKey(92, True, ".") _
    }

    ''' <summary>
    ''' Enter, Backspace and Delete are recognised by object reference; every other handled button
    ''' is resolved through its Tag and the key table.
    ''' </summary>
    Private Sub butKeypad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
       but16.Click, _
       but17.Click, _
       but18.Click, _
       but19.Click, _
       but20.Click, _
       but21.Click, _
       but22.Click, _
       but23.Click, _
       but24.Click, _
       but25.Click, _
       but65.Click, _
       butEnter.Click, _
       butBackspace.Click, _
       butDelete.Click

        Dim butSender As Button = CType(sender, Button)
        ' Captured before any edit, because the later assignments to txtText.Text replace the text
        ' and the caret has to be restored explicitly from this value.
        Dim intCursorPosition = txtText.SelectionStart

        ' Each press restores the standard window background colour of the text box.
        txtText.BackColor = Color.FromKnownColor(KnownColor.Window)

        If butSender Is butBackspace Then
            ' With a selection, Backspace removes only the selected range: "12345" with the caret
            ' at 1 and length 2 becomes "145", with the caret left at 1.
            If txtText.SelectionLength > 0 Then
                ' remove the selection
                txtText.Text = txtText.Text.Remove(intCursorPosition, txtText.SelectionLength)
                txtText.SelectionStart = intCursorPosition
            Else
                ' Without a selection, the character before the caret is removed ("123" with the
                ' caret at 3 becomes "12", caret 2); at position 0 nothing changes.
                If txtText.SelectionStart > 0 Then
                    txtText.Text = txtText.Text.Remove(intCursorPosition - 1, 1)
                    txtText.SelectionStart = intCursorPosition - 1
                End If
            End If
        ElseIf butSender Is butDelete Then
            ' This button clears the entire text rather than one character.
            txtText.Text = ""
        ElseIf butSender Is butEnter Then
            ' The caller reads the entered text back through Value after the dialog closes with
            ' OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else  ' all other keys return content
            ' The Tag must convert to an Integer. An ID missing from the table yields the blank
            ' key, whose blnOutputsChar is False, so nothing is typed.
            Dim kkkCurrentKey As KeyboardKey = GetKey(CInt(butSender.Tag))
            If kkkCurrentKey.blnOutputsChar Then

                ' Always takes the unshifted, no-caps string; the numeric-pad entries are
                ' single-state, so their output is the same in every state anyway.
                Dim strValue = kkkCurrentKey.GetChar(False, False)

                ' Typing over a selection removes it first, so the new character replaces the
                ' selected text.
                If txtText.SelectionLength > 0 Then
                    ' remove the selection
                    txtText.Text = txtText.Text.Remove(intCursorPosition, txtText.SelectionLength)
                    txtText.SelectionStart = intCursorPosition
                    txtText.SelectionLength = 0
                End If
                ' Inserts at the caret and advances past the insert: "123" with the caret at 1 and
                ' key "9" gives "1923" with the caret at 2.
                txtText.Text = txtText.Text.Substring(0, intCursorPosition) & strValue & txtText.Text.Substring(intCursorPosition)
                txtText.SelectionStart = intCursorPosition + strValue.Length
            End If
        End If

        ' Return focus to text box
        txtText.Focus()

    End Sub

    ''' <summary>
    ''' Only direct children of the form are scanned, so buttons inside panels or other containers
    ''' are not relabelled.
    ''' </summary>
    Private Sub SetShiftMode(ByVal blnShifted As Boolean, ByVal blnCapsLock As Boolean)

        For Each ctlCurrent In Me.Controls
            If TypeOf ctlCurrent Is Button Then  ' all others are not buttons
                Dim butCurrent As Button = CType(ctlCurrent, Button)
                If Not butCurrent.Tag Is Nothing AndAlso IsNumeric(butCurrent.Tag) Then

                    Dim kkkCurrentKey = GetKey(CInt(butCurrent.Tag))

                    ' Skips the blank key returned for unknown IDs, so those buttons keep their
                    ' designed labels.
                    If kkkCurrentKey.intKeyID >= 0 Then
                        ' A lone "&" in button text is read as a mnemonic prefix and would not
                        ' show; doubling it displays a literal ampersand.
                        If kkkCurrentKey.GetChar(blnShifted, blnCapsLock) = "&" Then
                            butCurrent.Text = "&&"
                        Else
                            butCurrent.Text = kkkCurrentKey.GetChar(blnShifted, blnCapsLock)
                        End If
                    End If
                End If
            End If
        Next ctlCurrent


    End Sub


    ''' <summary>
    ''' Linear search over m_akkKeys; because KeyboardKey is a Structure, the caller receives a
    ''' copy, and changes to it do not touch the table.
    ''' </summary>
    Private Function GetKey(ByVal intKeyID As Integer) As KeyboardKey

        For Each kkkCurrent In m_akkKeys
            If kkkCurrent.intKeyID = intKeyID Then
                Return kkkCurrent
            End If
        Next kkkCurrent

        ' Return a blank key if this isn't
        ' a valid one.
        Return New KeyboardKey(-1, False, "")

    End Function

    Private Sub frmKeypadAlpha_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub txtText_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
       txtText.KeyPress

        ' Marking the key press as handled keeps the carriage return out of the text box before
        ' the dialog closes with OK.
        If e.KeyChar = vbCr Then
            e.Handled = True
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

End Class
