' Handles keyboard and focus events for the numeric settings text boxes on the optimiser form, so
' that every box follows the same edit cycle. Enter saves the current text in the box's Tag and
' selects it, and Escape on KeyUp puts that Tag text back. Each typed character except the commit
' key goes to InpFloat or InpInt and is then swallowed, so only those helpers change the text
' while typing. Enter (and also Tab for the integer boxes) or leaving the box reformats the value
' and right-aligns it with leading spaces, and clears the form field TempText. Up and Down arrows
' in KeyDown move focus between neighbouring boxes. Option Strict Off lets the Object-typed Tag be
' assigned straight to Text and lets Keys values narrow to Short without casts.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class NelderMeadOptim
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter commits the floating-point value. Any other character goes to InpFloat with a width of
    ''' 16, which matches the 16-character padding applied on commit.
    ''' </summary>
    Private Sub NVScopeBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NVScopeBox.KeyPress
        Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
        Dim x As Double
        If KeyAscii = 13 Then
            TempText = ""
            x = Val(NVScopeBox.Text)
            ' Zero is tested first because Math.Abs(0) < 0.00001 would otherwise send it to the
            ' scientific branch as "0.000000E+00", while this branch shows it as "0.000000". Val
            ' gives 0 for empty or non-numeric text, so a blank box also ends up as "0.000000".
            If x = 0 Then
                NVScopeBox.Text = VB6.Format(x, "0.000000")
            Else
                ' Values of magnitude 100000 or more, or below 0.00001, use six-decimal scientific
                ' form; everything else uses six fixed decimals. For example, 250000 gives
                ' "2.500000E+05", -0.000003 gives "-3.000000E-06", and 42.5 gives "42.500000". The
                ' limits are asymmetric: exactly 100000 goes scientific, but exactly 0.00001 stays
                ' fixed as "0.000010".
                If (Math.Abs(x) >= 100000 Or Math.Abs(x) < 0.00001) Then
                    NVScopeBox.Text = VB6.Format(x, "0.000000E+00")
                Else
                    NVScopeBox.Text = VB6.Format(x, "0.000000")
                End If
            End If
            ' The sixteen @ placeholders right-align the text by adding leading spaces, so
            ' "42.500000" (9 characters) gets 7 spaces in front. Val skips blanks and reads E
            ' notation, so a box committed a second time parses back to the same number and gives
            ' the same text.
            NVScopeBox.Text = VB6.Format(NVScopeBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            ' Because KeyAscii is then zeroed and the event marked handled, the TextBox never
            ' inserts the character itself. Any change to the text while typing comes from
            ' InpFloat.
            Call InpFloat(NVScopeBox, 16, (VB.Chr(KeyAscii)), 0S)
            KeyAscii = 0
        End If
        ' KeyAscii is always 0 by this point, so the key is always suppressed and the whole text
        ' is selected again after each keystroke.
        eventArgs.KeyChar = VB.Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            NVScopeBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Escape puts back the text held in Tag, which throws away edits made since that value was
    ''' stored.
    ''' </summary>
    Private Sub NVScopeBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NVScopeBox.KeyUp
        If e.KeyCode = Keys.Escape Then
            NVScopeBox.Text = NVScopeBox.Tag
            NVScopeBox.SelectAll()
        End If

    End Sub

    ''' <summary>
    ''' Gives the same formatting as the Enter branch of NVScopeBox_KeyPress, so a value is
    ''' normalised even when the user tabs or clicks away without pressing Enter.
    ''' </summary>
    Private Sub NVScopeBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NVScopeBox.Leave
        Dim x As Double
        TempText = ""
        x = Val(NVScopeBox.Text)
        If x = 0 Then
            NVScopeBox.Text = VB6.Format(x, "0.000000")
        Else
            If (Math.Abs(x) >= 100000 Or Math.Abs(x) < 0.00001) Then
                NVScopeBox.Text = VB6.Format(x, "0.000000E+00")
            Else
                NVScopeBox.Text = VB6.Format(x, "0.000000")
            End If
        End If
        NVScopeBox.Text = VB6.Format(NVScopeBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub TextBox_Iters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Iters.Click
        TextBox_Iters.SelectAll()

    End Sub

    ''' <summary>
    ''' Saves the text as it stood on entry, so that Escape in KeyUp can restore it.
    ''' </summary>
    Private Sub TextBox_Iters_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Iters.Enter
        TextBox_Iters.Tag = TextBox_Iters.Text
        TextBox_Iters.SelectAll()
    End Sub

    ''' <summary>
    ''' Down moves to VariScopeBox. Up is left unhandled here, so the control gets it.
    ''' </summary>
    Private Sub TextBox_Iters_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TextBox_Iters.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            VariScopeBox.Focus()
        Else
            ' Every key other than Up and Down is marked handled at the KeyDown stage. Character
            ' input is still processed separately in the KeyPress handler.
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Integer box: both Enter and Tab commit here, and every other character goes to InpInt with a
    ''' width of 4.
    ''' </summary>
    Private Sub TextBox_Iters_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_Iters.KeyPress
        Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
        Dim BS, CR, HT As String
        BS = VB.Chr(8)
        CR = VB.Chr(13)
        HT = VB.Chr(9) ' Horizontal tab
        If KeyAscii = 13 Or KeyAscii = 9 Then
            TempText = ""
            ' Only pads the text to five characters with leading spaces ("25" becomes "   25").
            ' Unlike the float boxes, the text is not parsed or reformatted.
            TextBox_Iters.Text = VB6.Format(TextBox_Iters.Text, "@@@@@")
            KeyAscii = 0
        Else
            ' As in the float boxes, the character is suppressed after the helper runs, so InpInt
            ' is the only thing that edits the text.
            Call InpInt(TextBox_Iters, 4, (VB.Chr(KeyAscii)))
            KeyAscii = 0
        End If
        eventArgs.KeyChar = VB.Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            TextBox_Iters.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Restores the text saved in Tag by TextBox_Iters_Enter.
    ''' </summary>
    Private Sub TextBox_Iters_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox_Iters.KeyUp
        If e.KeyCode = Keys.Escape Then
            TextBox_Iters.Text = TextBox_Iters.Tag
            TextBox_Iters.SelectAll()
        End If

    End Sub
    ''' <summary>
    ''' Same padding as the Enter/Tab branch of the KeyPress handler, applied when focus leaves.
    ''' </summary>
    Private Sub TextBox_Iters_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox_Iters.Leave
        TempText = ""
        TextBox_Iters.Text = VB6.Format(TextBox_Iters.Text, "@@@@@")
    End Sub

    Private Sub ThScopeBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThScopeBox.Click
        ThScopeBox.SelectAll()

    End Sub

    ''' <summary>
    ''' Stores the current text for Escape to restore and selects it, so the first typed character
    ''' meets a full selection.
    ''' </summary>
    Private Sub ThScopeBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThScopeBox.Enter
        ThScopeBox.Tag = ThScopeBox.Text
        ThScopeBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up moves to CvScopeBox and Down to ConicScopeBox; all other keys are marked handled.
    ''' </summary>
    Private Sub ThScopeBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ThScopeBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            CvScopeBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            ConicScopeBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same commit-and-filter logic as NVScopeBox_KeyPress, applied to ThScopeBox: Enter formats to
    ''' six decimals or scientific form and pads to 16, and other characters go through InpFloat.
    ''' </summary>
    Private Sub ThScopeBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ThScopeBox.KeyPress
        Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
        Dim x As Double
        If KeyAscii = 13 Then
            TempText = ""
            x = Val(ThScopeBox.Text)
            If x = 0 Then
                ThScopeBox.Text = VB6.Format(x, "0.000000")
            Else
                If (Math.Abs(x) >= 100000 Or Math.Abs(x) < 0.00001) Then
                    ThScopeBox.Text = VB6.Format(x, "0.000000E+00")
                Else
                    ThScopeBox.Text = VB6.Format(x, "0.000000")
                End If
            End If
            ThScopeBox.Text = VB6.Format(ThScopeBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            Call InpFloat(ThScopeBox, 16, (VB.Chr(KeyAscii)), 0S)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = VB.Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ThScopeBox.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Escape restores the text stored by ThScopeBox_Enter.
    ''' </summary>
    Private Sub ThScopeBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ThScopeBox.KeyUp
        If e.KeyCode = Keys.Escape Then
            ThScopeBox.Text = ThScopeBox.Tag
            ThScopeBox.SelectAll()
        End If

    End Sub
    ''' <summary>
    ''' Normalises the value on leaving, using the same thresholds as the Enter branch (100000 and
    ''' 0.00001, with zero special-cased).
    ''' </summary>
    Private Sub ThScopeBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ThScopeBox.Leave
        Dim x As Double
        TempText = ""
        x = Val(ThScopeBox.Text)
        If x = 0 Then
            ThScopeBox.Text = VB6.Format(x, "0.000000")
        Else
            If (Math.Abs(x) >= 100000 Or Math.Abs(x) < 0.00001) Then
                ThScopeBox.Text = VB6.Format(x, "0.000000E+00")
            Else
                ThScopeBox.Text = VB6.Format(x, "0.000000")
            End If
        End If
        ThScopeBox.Text = VB6.Format(ThScopeBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub VariScopeBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VariScopeBox.Click
        VariScopeBox.SelectAll()

    End Sub

    ''' <summary>
    ''' Saves the text on entry for the Escape handler below.
    ''' </summary>
    Private Sub VariScopeBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles VariScopeBox.Enter
        VariScopeBox.Tag = VariScopeBox.Text
        VariScopeBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up returns to TextBox_Iters, mirroring that box's Down key, and Down moves on to CvScopeBox.
    ''' </summary>
    Private Sub VariScopeBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VariScopeBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            TextBox_Iters.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            CvScopeBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Float entry for VariScopeBox: Enter commits the formatted, right-aligned value, and any
    ''' other character is routed to InpFloat and then swallowed.
    ''' </summary>
    Private Sub VariScopeBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VariScopeBox.KeyPress
        Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
        Dim x As Double
        If KeyAscii = 13 Then
            TempText = ""
            x = Val(VariScopeBox.Text)
            If x = 0 Then
                VariScopeBox.Text = VB6.Format(x, "0.000000")
            Else
                If (Math.Abs(x) >= 100000 Or Math.Abs(x) < 0.00001) Then
                    VariScopeBox.Text = VB6.Format(x, "0.000000E+00")
                Else
                    VariScopeBox.Text = VB6.Format(x, "0.000000")
                End If
            End If
            VariScopeBox.Text = VB6.Format(VariScopeBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            Call InpFloat(VariScopeBox, 16, (VB.Chr(KeyAscii)), 0S)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = VB.Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VariScopeBox.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Escape undoes edits back to the value saved when focus entered.
    ''' </summary>
    Private Sub VariScopeBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles VariScopeBox.KeyUp
        If e.KeyCode = Keys.Escape Then
            VariScopeBox.Text = VariScopeBox.Tag
            VariScopeBox.SelectAll()
        End If

    End Sub
    ''' <summary>
    ''' Reformats on leaving, so a box left without Enter still shows the canonical six-decimal or
    ''' scientific text.
    ''' </summary>
    Private Sub VariScopeBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VariScopeBox.Leave
        Dim x As Double
        TempText = ""
        x = Val(VariScopeBox.Text)
        If x = 0 Then
            VariScopeBox.Text = VB6.Format(x, "0.000000")
        Else
            If (Math.Abs(x) >= 100000 Or Math.Abs(x) < 0.00001) Then
                VariScopeBox.Text = VB6.Format(x, "0.000000E+00")
            Else
                VariScopeBox.Text = VB6.Format(x, "0.000000")
            End If
        End If
        VariScopeBox.Text = VB6.Format(VariScopeBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub


    Private Sub _RanButton_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RanButton_0.CheckedChanged

    End Sub

    Private Sub TextBox_Iters_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Iters.TextChanged

    End Sub

    Private Sub _RanButton_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RanButton_1.CheckedChanged

    End Sub
    Private Sub EscIterMaxBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscIterMaxBox.Click
        EscIterMaxBox.SelectAll()
    End Sub
    ''' <summary>
    ''' Saves the integer text on entry for the Escape handler.
    ''' </summary>
    Private Sub EscIterMaxBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscIterMaxBox.Enter
        EscIterMaxBox.Tag = EscIterMaxBox.Text
        EscIterMaxBox.SelectAll()
    End Sub
    ''' <summary>
    ''' Up goes back to whichever of the two RanButton options is checked (button 0 if checked,
    ''' otherwise button 1), and Down moves to EscapeHsBox.
    ''' </summary>
    Private Sub EscIterMaxBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EscIterMaxBox.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            If RanButton(0).Checked Then
                RanButton(0).Focus()
            Else
                RanButton(1).Focus()
            End If

        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            EscapeHsBox.Focus()
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Integer entry like TextBox_Iters: Enter or Tab pads the text to five characters, and other
    ''' characters pass through InpInt with a width of 4.
    ''' </summary>
    Private Sub EscIterMaxBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles EscIterMaxBox.KeyPress
        Dim KeyAscii As Short = VB.Asc(e.KeyChar)
        Dim BS, CR, HT As String
        BS = VB.Chr(8)
        CR = VB.Chr(13)
        HT = VB.Chr(9) ' Horizontal tab
        If KeyAscii = 13 Or KeyAscii = 9 Then
            TempText = ""
            EscIterMaxBox.Text = VB6.Format(EscIterMaxBox.Text, "@@@@@")
            KeyAscii = 0
        Else
            Call InpInt(EscIterMaxBox, 4, (VB.Chr(KeyAscii)))
            KeyAscii = 0
        End If
        e.KeyChar = VB.Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
            EscIterMaxBox.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Pads to five characters on leaving, as the Enter/Tab branch does.
    ''' </summary>
    Private Sub EscIterMaxBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscIterMaxBox.Leave
        TempText = ""
        EscIterMaxBox.Text = VB6.Format(EscIterMaxBox.Text, "@@@@@")
    End Sub
    ''' <summary>
    ''' Saves the text for Escape to restore and selects it for overtyping.
    ''' </summary>
    Private Sub EscapeHsBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscapeHsBox.Enter
        EscapeHsBox.Tag = EscapeHsBox.Text
        EscapeHsBox.SelectAll()

    End Sub

    ''' <summary>
    ''' Up returns to EscIterMaxBox and Down moves to EscHscaleBox; other keys are marked handled.
    ''' </summary>
    Private Sub EscapeHsBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EscapeHsBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            EscIterMaxBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            EscHscaleBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Float entry with the same formatting rules as the other scope boxes; for example, 0.000005
    ''' commits as "5.000000E-06" padded to 16 characters.
    ''' </summary>
    Private Sub EscapeHsBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EscapeHsBox.KeyPress
        Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
        Dim x As Double
        If KeyAscii = 13 Then
            TempText = ""
            x = Val(EscapeHsBox.Text)
            If x = 0 Then
                EscapeHsBox.Text = VB6.Format(x, "0.000000")
            Else
                If (Math.Abs(x) >= 100000 Or Math.Abs(x) < 0.00001) Then
                    EscapeHsBox.Text = VB6.Format(x, "0.000000E+00")
                Else
                    EscapeHsBox.Text = VB6.Format(x, "0.000000")
                End If
            End If
            EscapeHsBox.Text = VB6.Format(EscapeHsBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            Call InpFloat(EscapeHsBox, 16, (VB.Chr(KeyAscii)), 0S)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = VB.Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            EscapeHsBox.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Escape restores the text saved by EscapeHsBox_Enter.
    ''' </summary>
    Private Sub EscapeHsBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EscapeHsBox.KeyUp
        If e.KeyCode = Keys.Escape Then
            EscapeHsBox.Text = EscapeHsBox.Tag
            EscapeHsBox.SelectAll()
        End If

    End Sub
    ''' <summary>
    ''' Normalises the value when focus leaves, so the text matches what Enter would produce.
    ''' </summary>
    Private Sub EscapeHsBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EscapeHsBox.Leave
        Dim x As Double
        TempText = ""
        x = Val(EscapeHsBox.Text)
        If x = 0 Then
            EscapeHsBox.Text = VB6.Format(x, "0.000000")
        Else
            If (Math.Abs(x) >= 100000 Or Math.Abs(x) < 0.00001) Then
                EscapeHsBox.Text = VB6.Format(x, "0.000000E+00")
            Else
                EscapeHsBox.Text = VB6.Format(x, "0.000000")
            End If
        End If
        EscapeHsBox.Text = VB6.Format(EscapeHsBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub EscWscaleBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscWscaleBox.Click
        EscWscaleBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Saves the text on entry for the Escape handler.
    ''' </summary>
    Private Sub EscWscaleBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscWscaleBox.Enter
        EscWscaleBox.Tag = EscWscaleBox.Text
        EscWscaleBox.SelectAll()

    End Sub

    ''' <summary>
    ''' Up moves to EscapeWsBox and Down to EscapeDtTBox.
    ''' </summary>
    Private Sub EscWscaleBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EscWscaleBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            EscapeWsBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            EscapeDtTBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter commits a formatted float padded to 16 characters, and other characters go through
    ''' InpFloat; 99999.5 stays fixed as "99999.500000" because it is below the 100000 threshold.
    ''' </summary>
    Private Sub EscWscaleBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EscWscaleBox.KeyPress
        Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
        Dim x As Double
        If KeyAscii = 13 Then
            TempText = ""
            x = Val(EscWscaleBox.Text)
            If x = 0 Then
                EscWscaleBox.Text = VB6.Format(x, "0.000000")
            Else
                If (Math.Abs(x) >= 100000 Or Math.Abs(x) < 0.00001) Then
                    EscWscaleBox.Text = VB6.Format(x, "0.000000E+00")
                Else
                    EscWscaleBox.Text = VB6.Format(x, "0.000000")
                End If
            End If
            EscWscaleBox.Text = VB6.Format(EscWscaleBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            Call InpFloat(EscWscaleBox, 16, (VB.Chr(KeyAscii)), 0S)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = VB.Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            EscWscaleBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Escape restores the text stored in Tag on entry.
    ''' </summary>
    Private Sub EscWscaleBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EscWscaleBox.KeyUp
        If e.KeyCode = Keys.Escape Then
            EscWscaleBox.Text = EscWscaleBox.Tag
            EscWscaleBox.SelectAll()
        End If

    End Sub

    ''' <summary>
    ''' Applies the commit formatting on leaving, so the value is consistent however the user exits
    ''' the box.
    ''' </summary>
    Private Sub EscWscaleBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EscWscaleBox.Leave
        Dim x As Double
        TempText = ""
        x = Val(EscWscaleBox.Text)
        If x = 0 Then
            EscWscaleBox.Text = VB6.Format(x, "0.000000")
        Else
            If (Math.Abs(x) >= 100000 Or Math.Abs(x) < 0.00001) Then
                EscWscaleBox.Text = VB6.Format(x, "0.000000E+00")
            Else
                EscWscaleBox.Text = VB6.Format(x, "0.000000")
            End If
        End If
        EscWscaleBox.Text = VB6.Format(EscWscaleBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub EscHscaleBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscHscaleBox.Click
        EscHscaleBox.SelectAll()

    End Sub

    ''' <summary>
    ''' Saves the text on entry so that it can be restored later.
    ''' </summary>
    Private Sub EscHscaleBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscHscaleBox.Enter
        EscHscaleBox.Tag = EscHscaleBox.Text
        EscHscaleBox.SelectAll()

    End Sub

    ''' <summary>
    ''' Up moves to EscapeHsBox, matching that box's Down key, and Down moves to EscapeWsBox.
    ''' </summary>
    Private Sub EscHscaleBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EscHscaleBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            EscapeHsBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            EscapeWsBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

End Class
