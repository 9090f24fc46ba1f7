Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form

    Private Sub SPDwaveNbrBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SPDwaveNbrBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier flags sit at &H10000 and above in KeyData, so integer division leaves 1 for
        ' Shift, 2 for Ctrl and 4 for Alt, summed. For example, Ctrl+Shift gives &H30000 \ &H10000
        ' = 3.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Keys other than Down, Up and Right are marked handled below, so the box skips its own
        ' processing of them. Modes not listed under a key leave focus where it is.
        If KeyCode = System.Windows.Forms.Keys.Down Then
            If RayInterFace = 2 Then
                OptionButton(0).Focus()
            ElseIf RayInterFace = 3 Then
                OptionButton(2).Focus()
            ElseIf RayInterFace = 4 Then
                OptionButton(2).Focus()
            ElseIf RayInterFace = 5 Or RayInterFace = 51 Then
                OptionButton(2).Focus()
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
                ' In modes 6, 61 and 7, focus moves to whichever of the five option buttons is
                ' checked. If none is checked, focus stays here.
                If OptionButton(0).Checked Then
                    OptionButton(0).Focus()
                ElseIf OptionButton(1).Checked Then
                    OptionButton(1).Focus()
                ElseIf OptionButton(2).Checked Then
                    OptionButton(2).Focus()
                ElseIf OptionButton(3).Checked Then
                    OptionButton(3).Focus()
                ElseIf OptionButton(4).Checked Then
                    OptionButton(4).Focus()
                End If
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            If RayInterFace = 3 Then
                Parm1Box.Focus()
            ElseIf RayInterFace = 4 Then
                Parm1Box.Focus()
            ElseIf RayInterFace = 5 Or RayInterFace = 51 Then
                Parm1Box.Focus()
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
                Parm1Box.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            If RayInterFace = 4 Then
                Num2Box.Focus()
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
                Num2Box.Focus()
            End If
        Else
            '  cancel all other cursor control keys
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub SPDwaveNbrBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SPDwaveNbrBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim chrKeyInput, chrBackSpace, chrReturn, chrTab As String
        chrKeyInput = VB.Chr(KeyAscii)
        chrBackSpace = Chr(8)
        chrReturn = Chr(13)
        chrTab = Chr(9)

        ' Return or Tab rewrites the entry right-aligned in five characters, so "12" becomes "
        ' 12".
        If chrKeyInput = chrReturn Or chrKeyInput = chrTab Then
            TempText = ""   '  reset string temp

            '  reformat the input string

            SPDwaveNbrBox.Text = VB6.Format(SPDwaveNbrBox.Text, "@@@@@")

            KeyAscii = 0    '  reset key
        Else
            ' Every key other than Return or Tab goes through InpInt and is then marked handled,
            ' so the TextBox never inserts the character itself. The text changes only through
            ' InpInt or the reformatting above.
            Call InpInt(SPDwaveNbrBox, 4, chrKeyInput)
            KeyAscii = 0 ' reset key
        End If

        ' Chr(0) together with Handled = True keeps the original keystroke out of the box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            '  cancel invalid ascii character
            eventArgs.Handled = True     ' Bell

            SPDwaveNbrBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Leave repeats the Return formatting so the box ends up in the same form however focus leaves
    ''' it.
    ''' </summary>
    Private Sub SPDwaveNbrBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SPDwaveNbrBox.Leave
        ' TempText is cleared on every Return and Leave in each box, so nothing one box left in it
        ' carries into the next.
        TempText = ""   '  reset string temp

        '  reformat the input string

        SPDwaveNbrBox.Text = VB6.Format(SPDwaveNbrBox.Text, "@@@@@")
    End Sub

    ''' <summary>
    ''' This repeats the Return handling, so RayObj4V and the display are updated even when the user
    ''' tabs or clicks away without pressing Return.
    ''' </summary>
    Private Sub RayObjY4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayObjY4.Leave

        TempText = ""   '  reset string temp

        ' Val skips the spaces added by the padding, so a reformatted box reads back the same
        ' number, and text without a leading number reads as 0. RayObj4V keeps the full parsed
        ' value while the box shows it rounded: 1.23456789 is stored as entered but displayed as
        ' "1.234568".
        RayObj4V = Val(RayObjY4.Text)

        ' Zero is tested first because it would otherwise fall into the below-0.00001 branch and
        ' be shown in exponent form. Values from 0.00001 up to just under 100000 are shown fixed
        ' with six decimals, so 12.5 becomes "12.500000". Values outside that range use exponent
        ' form, so 123456 becomes "1.234560E+05" and 0.000001 becomes "1.000000E-06".
        If RayObj4V = 0.0# Then
            RayObjY4.Text = VB6.Format(RayObj4V, "0.000000")
        ElseIf Math.Abs(RayObj4V) >= 100000.0# Or Math.Abs(RayObj4V) < 0.00001 Then
            RayObjY4.Text = VB6.Format(RayObj4V, "0.000000E+00")
        Else
            RayObjY4.Text = VB6.Format(RayObj4V, "#####0.000000")
        End If

        '  Center the input in the box
        '  calculate the number of preceding spaces - assume constant width font

        RayObjY4.Text = VB6.Format(RayObjY4.Text, "@@@@@@@@@@@@@@@@")

    End Sub

    Private Sub RayObjY4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RayObjY4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        Dim chrKeyInput, chrReturn As String
        chrKeyInput = VB.Chr(KeyAscii)
        chrReturn = Chr(13)

        If chrKeyInput = chrReturn Then
            TempText = ""   '  reset string temp

            RayObj4V = Val(RayObjY4.Text)

            If RayObj4V = 0.0# Then
                RayObjY4.Text = VB6.Format(RayObj4V, "0.000000")
            ElseIf Math.Abs(RayObj4V) >= 100000.0# Or Math.Abs(RayObj4V) < 0.00001 Then
                RayObjY4.Text = VB6.Format(RayObj4V, "0.000000E+00")
            Else
                RayObjY4.Text = VB6.Format(RayObj4V, "#####0.000000")
            End If
            ' The @ placeholders fill from the right, so shorter text is padded with leading
            ' spaces to 16 characters. For example, "12.500000" (9 characters) gets 7 spaces, and
            ' every format above fits within the 16.
            RayObjY4.Text = VB6.Format(RayObjY4.Text, "@@@@@@@@@@@@@@@@")

            KeyAscii = 0    '  reset key
        Else
            ' As with the other boxes, the key is always marked handled after InpFloat, so only
            ' InpFloat or the Return formatting changes the text.
            Call InpFloat(RayObjY4, 16, chrKeyInput, 1)
            KeyAscii = 0 ' reset key
        End If

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            '  cancel invalid ascii character
            e.Handled = True
        End If
    End Sub

    Private Sub RayObjY4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayObjY4.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        '  the up and down are to prevent a user cursor lockup

        If KeyCode = System.Windows.Forms.Keys.Left Then
            ' This box goes by EvalInterFace rather than RayInterFace. Left and Right move only in
            ' mode 7, while Down always goes to Parm1Box whatever the mode.
            If EvalInterFace = 7 Then
                RayObjZ.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            If EvalInterFace = 7 Then
                RayObjY5.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            Parm1Box.Focus()
        Else
            '  cancel all other cursor control keys
            e.Handled = True
        End If
    End Sub

    Private Sub RayObjZ_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayObjZ.Enter
        ' Tag keeps the text as it was when the box gained focus.
        RayObjZ.Tag = RayObjZ.Text      ' save existing entry
        RayObjZ.SelectAll() ' Select text when Tabbed
    End Sub

    Private Sub RayObjY4_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayObjY4.Enter
        RayObjY4.Tag = RayObjY4.Text      ' save existing entry
        RayObjY4.SelectAll() ' Select text when Tabbed
    End Sub

    Private Sub RayObjZ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayObjZ.Click
        '  deletes the default entry 0.0 in box on first click of the mouse
        RayObjZ.SelectAll()
    End Sub

    Private Sub RayObjY4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayObjY4.Click
        '  deletes the default entry 0.0 in box on first click of the mouse
        RayObjY4.SelectAll()
    End Sub

    Private Sub RayObjX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RayObjX.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        Dim chrKeyInput, chrReturn As String
        chrKeyInput = VB.Chr(KeyAscii)
        chrReturn = Chr(13)

        If chrKeyInput = chrReturn Then
            Dim InpVal As Double

            TempText = ""   '  reset string temp

            InpVal = Val(RayObjX.Text)

            '  Format the number: F, E, etc.

            If InpVal = 0.0# Then
                RayObjX.Text = VB6.Format(InpVal, "0.000000")
            ElseIf Math.Abs(InpVal) >= 100000.0# Or Math.Abs(InpVal) < 0.00001 Then
                RayObjX.Text = VB6.Format(InpVal, "0.000000E+00")
            Else
                RayObjX.Text = VB6.Format(InpVal, "#####0.000000")
            End If

            '  Center the input in the box
            '  calculate the number of preceding spaces - assume constant width font

            RayObjX.Text = VB6.Format(RayObjX.Text, "@@@@@@@@@@@@@@@@")

            KeyAscii = 0    '  reset key
        Else
            Call InpFloat(RayObjX, 15, chrKeyInput, 1)
            KeyAscii = 0 ' reset key
        End If

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            '  cancel invalid ascii character
            e.Handled = True     ' Bell
            ' Invalid keystrokes end with a SelectAll, so the next key typed replaces the whole
            ' entry.
            RayObjX.SelectAll()
        End If
    End Sub

    Private Sub RayObjY5_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayObjY5.Enter
        RayObjY5.Tag = RayObjY5.Text      ' save existing entry
        RayObjY5.SelectAll() ' Select text when Tabbed
    End Sub

    Private Sub RayObjY5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayObjY5.Click
        '  deletes the default entry 0.0 in box on first click of the mouse
        RayObjY5.SelectAll()
    End Sub

    Private Sub RayObjY5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayObjY5.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        '  the up and down are to prevent a user cursor lockup

        If KeyCode = System.Windows.Forms.Keys.Left Then
            ' Left leads back to RayObjY4 in mode 7; Right has no target from this box.
            If EvalInterFace = 7 Then
                RayObjY4.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then

        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            Parm1Box.Focus()
        Else
            '  cancel all other cursor control keys
            e.Handled = True
        End If
    End Sub

    Private Sub RayObjY5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RayObjY5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        Dim chrKeyInput, chrReturn As String
        chrKeyInput = VB.Chr(KeyAscii)
        chrReturn = Chr(13)

        If chrKeyInput = chrReturn Then
            TempText = ""   '  reset string temp

            RayObj5V = Val(RayObjY5.Text)

            If RayObj5V = 0.0# Then
                RayObjY5.Text = VB6.Format(RayObj5V, "0.000000")
            ElseIf Math.Abs(RayObj5V) >= 100000.0# Or Math.Abs(RayObj5V) < 0.00001 Then
                RayObjY5.Text = VB6.Format(RayObj5V, "0.000000E+00")
            Else
                RayObjY5.Text = VB6.Format(RayObj5V, "#####0.000000")
            End If
            '  center the input

            RayObjY5.Text = VB6.Format(RayObjY5.Text, "@@@@@@@@@@@@@@@@")

            KeyAscii = 0    '  reset key
        Else
            Call InpFloat(RayObjY5, 16, chrKeyInput, 1)
            KeyAscii = 0 ' reset key
        End If

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            '  cancel invalid ascii character
            e.Handled = True     ' Bell
        End If
    End Sub

    Private Sub RayObjY5_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayObjY5.Leave
        TempText = ""   '  reset string temp

        ' RayObj5V is set from the box on both Return and Leave, so it matches the last entry
        ' however the box was left.
        RayObj5V = Val(RayObjY5.Text)

        If RayObj5V = 0.0# Then
            RayObjY5.Text = VB6.Format(RayObj5V, "0.000000")
        ElseIf Math.Abs(RayObj5V) >= 100000.0# Or Math.Abs(RayObj5V) < 0.00001 Then
            RayObjY5.Text = VB6.Format(RayObj5V, "0.000000E+00")
        Else
            RayObjY5.Text = VB6.Format(RayObj5V, "#####0.000000")
        End If
        '  center the input

        RayObjY5.Text = VB6.Format(RayObjY5.Text, "@@@@@@@@@@@@@@@@")
    End Sub
    Private Sub Arg2Box_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Arg2Box.Click
        '  delete existing entry
        Arg2Box.SelectAll()
    End Sub

    Private Sub Arg2Box_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Arg2Box.Enter
        ' The text at entry is kept in Tag so that Escape, handled in KeyUp, can put it back.
        Arg2Box.Tag = Arg2Box.Text
        Arg2Box.SelectAll() ' Select text when Tabbed
    End Sub

    Private Sub Arg2Box_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Arg2Box.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Down Then
            ' Arg2Box navigates only in modes 6, 61, 7 and 51. Up goes to Num3Box in the first
            ' three but to SPDwaveNbrBox in 51.
            If RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
                ExeButton.Focus()
            ElseIf RayInterFace = 51 Then
                ExeButton.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            If RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
                Num3Box.Focus()
            ElseIf RayInterFace = 51 Then
                SPDwaveNbrBox.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            ' Left goes to the checked option button in the same four modes.
            If RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 51 Or RayInterFace = 7 Then
                If OptionButton(0).Checked Then
                    OptionButton(0).Focus()
                ElseIf OptionButton(1).Checked Then
                    OptionButton(1).Focus()
                ElseIf OptionButton(2).Checked Then
                    OptionButton(2).Focus()
                ElseIf OptionButton(3).Checked Then
                    OptionButton(3).Focus()
                ElseIf OptionButton(4).Checked Then
                    OptionButton(4).Focus()
                End If
            End If
        Else
            '  cancel all other cursor control keys
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Arg2Box_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Arg2Box.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' numerical entry - declare vars
        Dim InpVal As Double

        ' check for return

        Dim chrKeyInput, chrReturn As String
        chrKeyInput = VB.Chr(KeyAscii)
        chrReturn = Chr(13)

        If chrKeyInput = chrReturn Then
            TempText = ""   '  reset string temp

            ' re-determine format

            InpVal = Val(Arg2Box.Text)

            '  Format the number: F, E, etc.

            If InpVal = 0.0# Then
                Arg2Box.Text = VB6.Format(InpVal, "0.000000")
            ElseIf Math.Abs(InpVal) >= 100000.0# Or Math.Abs(InpVal) < 0.00001 Then
                Arg2Box.Text = VB6.Format(InpVal, "0.000000E+00")
            Else
                Arg2Box.Text = VB6.Format(InpVal, "#####0.000000")
            End If

            '  Center the input in the box
            '  calculate the number of preceding spaces - assume constant width font

            Arg2Box.Text = VB6.Format(Arg2Box.Text, "@@@@@@@@@@@@@@@@")

            KeyAscii = 0    '  reset key
        Else
            ' This box passes 0 as the last InpFloat argument, where the coordinate boxes pass 1.
            Call InpFloat(Arg2Box, 16, chrKeyInput, 0)
            KeyAscii = 0 ' reset key
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            '  cancel invalid ascii character
            eventArgs.Handled = True     ' Bell

            Arg2Box.SelectAll()
        End If
    End Sub

    Private Sub Arg2Box_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Arg2Box.KeyUp
        '  restore the tagged text if the ESC key is pressed

        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Arg2Box.Text = CStr(Arg2Box.Tag)
            Arg2Box.SelectAll()
        End If
    End Sub

    Private Sub Arg2Box_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Arg2Box.Leave
        Dim InpVal As Double

        TempText = ""   ' Reset so that BackSpace won't affect other values

        InpVal = Val(Arg2Box.Text)

        '  Format the number: F, E, etc.

        If InpVal = 0.0# Then
            Arg2Box.Text = VB6.Format(InpVal, "0.000000")
        ElseIf Math.Abs(InpVal) >= 100000.0# Or Math.Abs(InpVal) < 0.00001 Then
            Arg2Box.Text = VB6.Format(InpVal, "0.000000E+00")
        Else
            Arg2Box.Text = VB6.Format(InpVal, "#####0.000000")
        End If

        '  Center the input in the box
        '  calculate the number of preceding spaces - assume constant width font

        Arg2Box.Text = VB6.Format(Arg2Box.Text, "@@@@@@@@@@@@@@@@")
    End Sub
End Class
