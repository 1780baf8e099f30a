<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The two on-screen keypads, typed on as the operator would.
''' </summary>
Public Class KeypadTests

    <Fact>
    Public Sub AlphaKeypadTypesShiftsAndEdits()
        UiThread.Run(Sub()
                         Using frm As New frmKeypadAlpha("Name")
                             frm.Show()
                             frm.but59.PerformClick()          ' c
                             frm.but30.PerformClick()          ' q
                             ' Checking the left shift also checks the right shift, and shift
                             ' relabels the letter keys, so but59 now shows "C".
                             frm.chkLShift.Checked = True
                             Assert.True(frm.chkRShift.Checked)
                             Assert.Equal("C", frm.but59.Text)
                             frm.but44.PerformClick()          ' A
                             frm.but16.PerformClick()          ' !
                             frm.chkLShift.Checked = False
                             frm.chkCaps.Checked = True
                             frm.but45.PerformClick()          ' S
                             frm.but17.PerformClick()          ' caps leaves digits alone: 2
                             frm.chkLShift.Checked = True
                             ' Shift while caps lock is on turns the letter back to lower case,
                             ' giving "d".
                             frm.but46.PerformClick()          ' shift with caps: d
                             frm.chkLShift.Checked = False
                             frm.chkCaps.Checked = False
                             ' Trace: c and q plain, A and ! shifted, S and 2 under caps, d with
                             ' shift and caps together, giving "cqA!S2d".
                             Assert.Equal("cqA!S2d", frm.Value)

                             ' Backspace and delete without a selection.
                             frm.butBackspace.PerformClick()
                             ' With no selection, backspace removes one character before the
                             ' caret, here the last one.
                             Assert.Equal("cqA!S2", frm.Value)
                             frm.txtText.SelectionStart = 1
                             frm.txtText.SelectionLength = 0
                             frm.butDelete.PerformClick()
                             ' Delete at caret 1 removes the character after it, the "q".
                             Assert.Equal("cA!S2", frm.Value)
                             ' The caret stays where it was rather than moving to the end of the
                             ' text.
                             Assert.Equal(1, frm.txtText.SelectionStart)
                             frm.txtText.SelectionStart = 0
                             frm.butBackspace.PerformClick()
                             ' Backspace at position 0 has nothing before it, so the value is
                             ' unchanged.
                             Assert.Equal("cA!S2", frm.Value)

                             ' With a selection, backspace and delete remove it and a key replaces it.
                             frm.txtText.Select(1, 2)
                             ' Select(1, 2) covers "A!", and backspace removes the whole
                             ' selection, not one character: "cA!S2" becomes "cS2".
                             frm.butBackspace.PerformClick()
                             Assert.Equal("cS2", frm.Value)
                             frm.txtText.Select(0, 1)
                             frm.butDelete.PerformClick()
                             Assert.Equal("S2", frm.Value)
                             frm.Value = "old"
                             ' After Value is assigned, the next key replaces the whole text, so
                             ' "old" becomes "c".
                             frm.but59.PerformClick()
                             Assert.Equal("c", frm.Value)

                             frm.butEscape.PerformClick()
                             ' Escape and Enter set the form's DialogResult, which is read back
                             ' here without ShowDialog.
                             Assert.Equal(DialogResult.Cancel, frm.DialogResult)
                             frm.butEnter.PerformClick()
                             Assert.Equal(DialogResult.OK, frm.DialogResult)
                         End Using
                     End Sub)
    End Sub

    <Fact>
    Public Sub NumericKeypadTypesDigitsAndEdits()
        UiThread.Run(Sub()
                         ' The second argument is the starting text, "12".
                         Using frm As New frmKeypadNumberic("Weight", "12")
                             frm.Show()
                             frm.txtText.SelectionStart = 1
                             ' Trace: the caret sits between 1 and 2, so 5 is inserted there,
                             ' giving "152".
                             frm.but20.PerformClick()          ' 5 at the caret
                             Assert.Equal("152", frm.Value)
                             frm.txtText.SelectionStart = 3
                             frm.but65.PerformClick()          ' .
                             frm.but25.PerformClick()          ' 0
                             ' The caret at 3 is the end of "152", so "." and "0" append to give
                             ' "152.0".
                             Assert.Equal("152.0", frm.Value)
                             frm.butBackspace.PerformClick()
                             Assert.Equal("152.", frm.Value)
                             frm.txtText.Select(0, 2)
                             ' Select(0, 2) covers "15", and backspace removes it, leaving "2.".
                             frm.butBackspace.PerformClick()
                             Assert.Equal("2.", frm.Value)
                             frm.butDelete.PerformClick()
                             ' Delete after that clears the remaining "2.", leaving an empty
                             ' string.
                             Assert.Equal("", frm.Value)
                             frm.Value = "9"
                             frm.but16.PerformClick()          ' the selected value is replaced
                             ' The "9" assigned as Value is replaced by the key, not appended to.
                             Assert.Equal("1", frm.Value)
                             frm.butEnter.PerformClick()
                             Assert.Equal(DialogResult.OK, frm.DialogResult)
                         End Using
                     End Sub)
    End Sub

End Class
