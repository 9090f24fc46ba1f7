Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Dialog that edits the global lens drawing settings. Boxes are normalised on Enter and on
''' leaving, and values reach the globals only through OKbutton_Click after validation.
''' </summary>
Friend Class LensDrawOption
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A click can drop the caret inside the padded text, so the whole value is selected again. The
    ''' next typed character is then handed to InpFloat with everything highlighted, the same state
    ''' the Enter event leaves.
    ''' </summary>
    Private Sub AfterLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AfterLast.Click
        AfterLast.SelectAll()
    End Sub

    ''' <summary>
    ''' Escape in AfterLast_KeyUp puts this saved text back. Load and Leave format the box, so the
    ''' saved value is normally the padded 16-character form and not raw typing.
    ''' </summary>
    Private Sub AfterLast_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles AfterLast.Enter
        AfterLast.Tag = AfterLast.Text 'Enter時の値を保存
        AfterLast.SelectAll()
    End Sub

    Private Sub AfterLast_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles AfterLast.KeyDown
        ' KeyCode keeps only the key itself, with modifiers stripped, so Shift+Down still counts
        ' as Down and moves focus.
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)
        ' Up and Down step focus in the order StartSurf, LastSurf, BeforeStart, AfterLast,
        ' LensPLscale, DrawZoomFactorBox, DrawMoveFactorBox, then whichever ray button is checked.
        If KeyCode = System.Windows.Forms.Keys.Down Then
            ' Exit Sub skips the Handled line below, so the arrow key is left to the framework
            ' after focus has moved.
            LensPLscale.Focus()
            Exit Sub
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            BeforeStart.Focus()
            Exit Sub
        End If
        ' Handled here does not stop KeyPress from firing, unlike SuppressKeyPress. Printable keys
        ' and Enter therefore still reach AfterLast_KeyPress, which does all the editing.
        eventArgs.Handled = True
    End Sub

    Private Sub AfterLast_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AfterLast.KeyPress
        ' KeyAscii is the character code of the pressed key. Setting it to 0 below is how each
        ' branch marks the key as consumed.
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        ' vbCr is Chr(13), the character Enter produces, so this branch runs for Enter and every
        ' other character goes to InpFloat.
        Select Case Chr(KeyAscii)
            Case vbCr
                Dim CTemp As Double
                ' TempText is cleared both here and in the box's Leave handler, before the value
                ' is reformatted.
                TempText = ""
                ' Val skips spaces and stops at the first character it cannot read. The padded
                ' text "       12.500000" therefore reads as 12.5, and a box with no number gives
                ' 0.
                CTemp = Val(AfterLast.Text)
                ' Zero is tested first because Abs(0) < 0.00001 would otherwise put it in exponent
                ' form. Sizes of 1E+05 and up, or below 1E-05, use exponent form: 123456 gives
                ' 1.234560E+05 and 0.000002 gives 2.000000E-06. Anything else gets six decimals,
                ' so 12.5 gives 12.500000.
                If CTemp = 0 Then
                    AfterLast.Text = VB6.Format(CTemp, "0.000000")
                ElseIf System.Math.Abs(CTemp) >= 1.0E+05 Or System.Math.Abs(CTemp) < 0.00001 Then
                    AfterLast.Text = VB6.Format(CTemp, "0.000000E+00")
                Else
                    AfterLast.Text = VB6.Format(CTemp, "0.000000")
                End If
                ' Right-aligns the text in 16 characters, so 12.500000 gets 7 leading spaces. The
                ' 16 matches the length passed to InpFloat.
                AfterLast.Text = VB6.Format(AfterLast.Text, "@@@@@@@@@@@@@@@@")
                ' Confirming a space with Enter resets the scale box to 0 (automatic), so the
                ' scale is worked out again for the new range. Leaving the box by Tab or mouse
                ' does not reset it.
                LensPLscale.Text = "0.000000"
                LensPLscale.Text = VB6.Format(LensPLscale.Text, "@@@@@@@@@@@@@@@@")
                ' Zero marks the Enter key as consumed, so KeyChar becomes Chr(0) and the TextBox
                ' adds no line break.
                KeyAscii = 0
            Case Else
                ' Typed characters are handed to InpFloat and then swallowed, so the TextBox does
                ' not insert them itself.
                InpFloat(AfterLast, 16, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        ' KeyChar is written back from KeyAscii. Both branches set KeyAscii to 0, so the framework
        ' never inserts the typed character itself.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ' The value is reselected after each key, including after InpFloat has changed the
            ' text. The box always shows its whole content highlighted.
            AfterLast.SelectAll()
        End If
    End Sub

    Private Sub AfterLast_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AfterLast.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Escape restores the text saved on Enter, undoing every edit made since the box got
            ' focus.
            AfterLast.Text = CStr(AfterLast.Tag)
            ' Reselecting after the restore lets the user type straight over the old value again.
            AfterLast.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Same normalisation as the Enter key in KeyPress, but without resetting the scale box.
    ''' </summary>
    Private Sub AfterLast_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AfterLast.Leave
        Dim TCom As Double
        TempText = ""
        ' Val of the padded text gives the plain number. A box left empty, or holding only spaces,
        ' reads as 0 and is shown as 0.000000.
        TCom = Val(AfterLast.Text)
        If TCom = 0 Then
            AfterLast.Text = VB6.Format(TCom, "0.000000")
        ElseIf System.Math.Abs(TCom) >= 1.0E+05 Or System.Math.Abs(TCom) < 0.00001 Then
            AfterLast.Text = VB6.Format(TCom, "0.000000E+00")
        Else
            AfterLast.Text = VB6.Format(TCom, "0.000000")
        End If
        ' The padding makes the Leave result match the Enter result, so Val reads the same number
        ' whichever way the box was left.
        AfterLast.Text = VB6.Format(AfterLast.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub BeforeStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BeforeStart.Click
        ' Same reselection as AfterLast_Click, for the object-side space box.
        BeforeStart.SelectAll()
    End Sub

    Private Sub BeforeStart_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BeforeStart.Enter
        ' Saves the text on focus for BeforeStart_KeyUp's Escape. Because the value was formatted
        ' earlier, Escape brings back the padded form.
        BeforeStart.Tag = BeforeStart.Text 'Enter時の値を保存
        BeforeStart.SelectAll()
    End Sub

    Private Sub BeforeStart_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BeforeStart.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)
        ' BeforeStart sits between LastSurf (Up) and AfterLast (Down) in the arrow order.
        If KeyCode = System.Windows.Forms.Keys.Down Then
            AfterLast.Focus()
            Exit Sub
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            LastSurf.Focus()
            Exit Sub
        End If
        ' As in AfterLast_KeyDown, only Up and Down skip this. Typed characters still reach
        ' BeforeStart_KeyPress.
        eventArgs.Handled = True
    End Sub

    Private Sub BeforeStart_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BeforeStart.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        Select Case Chr(KeyAscii)
            Case vbCr
                Dim CTemp As Double
                TempText = ""
                ' Formatting follows the same three cases as AfterLast_KeyPress. For example,
                ' 0.000002 becomes 2.000000E-06 and 250 becomes 250.000000, each then padded to 16
                ' characters.
                CTemp = Val(BeforeStart.Text)
                If CTemp = 0 Then
                    BeforeStart.Text = VB6.Format(CTemp, "0.000000")
                ElseIf System.Math.Abs(CTemp) >= 1.0E+05 Or System.Math.Abs(CTemp) < 0.00001 Then
                    BeforeStart.Text = VB6.Format(CTemp, "0.000000E+00")
                Else
                    BeforeStart.Text = VB6.Format(CTemp, "0.000000")
                End If
                BeforeStart.Text = VB6.Format(BeforeStart.Text, "@@@@@@@@@@@@@@@@")
                ' Confirming the object-side space with Enter also writes 0 into the scale box. OK
                ' then treats the scale as automatic, subject to the LenScaSave rule.
                LensPLscale.Text = "0.000000"
                LensPLscale.Text = VB6.Format(LensPLscale.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                ' The arguments match AfterLast's: 16, the typed character, and 1. This box takes
                ' the same typing as the image-side space box.
                InpFloat(BeforeStart, 16, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ' Keeps the value highlighted after every consumed key, as in AfterLast_KeyPress.
            BeforeStart.SelectAll()
        End If
    End Sub

    Private Sub BeforeStart_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BeforeStart.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Tag is restored as a string. If the box never got focus, Tag holds whatever it held
            ' before and CStr converts it.
            BeforeStart.Text = CStr(BeforeStart.Tag)
            BeforeStart.SelectAll()
        End If
    End Sub

    Private Sub BeforeStart_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BeforeStart.Leave
        Dim TCom As Double
        TempText = ""
        ' A leading number in mixed text is kept: "3.5mm" reads as 3.5 and is shown as 3.500000.
        TCom = Val(BeforeStart.Text)
        If TCom = 0 Then
            BeforeStart.Text = VB6.Format(TCom, "0.000000")
        ElseIf System.Math.Abs(TCom) >= 1.0E+05 Or System.Math.Abs(TCom) < 0.00001 Then
            BeforeStart.Text = VB6.Format(TCom, "0.000000E+00")
        Else
            BeforeStart.Text = VB6.Format(TCom, "0.000000")
        End If
        ' Right-aligns to 16 characters, the same length InpFloat is given for this box.
        BeforeStart.Text = VB6.Format(BeforeStart.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' Clears GraphReportLensFlag and LensDrawCallFlag and re-enables GraphReport before closing.
    ''' Because GraphReportLensFlag is then 0, FormClosed takes the branch that re-enables MIVIRO.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        GraphReportLensFlag = 0
        GraphReport.Enabled = True
        LensDrawCallFlag = 0
        ' No box value is written to the globals here. Box values reach them only through
        ' OKbutton_Click, so Cancel leaves the stored spaces, surfaces, scale and factors as they
        ' were.
        Close()
    End Sub

    Private Sub CloseButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CloseButton.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)
        ' Up leads back to the scale box, and Left swaps to OK. Other keys are not marked handled
        ' and keep their default behaviour.
        If KeyCode = System.Windows.Forms.Keys.Up Then
            LensPLscale.Focus()
            Exit Sub
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            OKbutton.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub DumPlotOff_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' CheckedChanged fires both when a button becomes checked and when it is cleared. Only the
        ' checked side writes, so LenDummyPlot is set once per switch.
        If eventSender.Checked Then
            LenDummyPlot = 0 'False
        End If
    End Sub

    Private Sub DumPlotOff_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub DumPlotOn_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Mirrors DumPlotOff_CheckedChanged: checking the On button stores 1 at once, without
        ' waiting for OK.
        If eventSender.Checked Then
            LenDummyPlot = 1 'True
        End If
    End Sub

    Private Sub DumPlotOn_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub EntPlotOff_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' As with the dummy-plot pair, only the newly checked button writes LenEPplot, here as 0.
        If eventSender.Checked Then
            LenEPplot = 0 'False
        End If
    End Sub

    Private Sub EntPlotOff_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub EntPlotOn_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Checking the On button stores 1 in LenEPplot straight away; OK does not read these
        ' buttons again.
        If eventSender.Checked Then
            LenEPplot = 1 'True
        End If
    End Sub

    Private Sub EntPlotOn_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub LastSurf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LastSurf.Click
        ' Reselects the surface number on click, so a new digit replaces it through InpInt.
        LastSurf.SelectAll()
    End Sub

    Private Sub LastSurf_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LastSurf.Enter
        ' Saves the last-surface text for Escape in LastSurf_KeyUp. Load pads it to 5 characters,
        ' so that is normally the form saved.
        LastSurf.Tag = LastSurf.Text 'Enter時の値を保存
        LastSurf.SelectAll()
    End Sub

    Private Sub LastSurf_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles LastSurf.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)
        ' LastSurf sits between StartSurf (Up) and BeforeStart (Down) in the arrow order.
        If KeyCode = System.Windows.Forms.Keys.Down Then
            BeforeStart.Focus()
            Exit Sub
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            StartSurf.Focus()
            Exit Sub
        End If
        ' Marking other keys handled here still lets LastSurf_KeyPress see typed digits.
        eventArgs.Handled = True
    End Sub

    Private Sub LastSurf_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles LastSurf.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        Dim KeystrokeString As String
        KeystrokeString = Chr(KeyAscii)
        Dim BS As String
        BS = Chr(8)
        Select Case KeystrokeString
            Case vbCr
                ' Only pads to 5 characters; rounding to a whole number happens in Leave.
                LastSurf.Text = VB6.Format(LastSurf.Text, "@@@@@")
                Dim CTemp As Short = CShort(Val(LastSurf.Text))
                TempText = ""
                KeyAscii = 0
                ' A new last surface changes the drawn range, so the scale box is set back to 0
                ' and the automatic scale is worked out again when OK is pressed.
                LensPLscale.Text = "0.000000"
                LensPLscale.Text = VB6.Format(LensPLscale.Text, "@@@@@@@@@@@@@@@@")
            Case Else
                ' Surface numbers go through InpInt with 4 as its second argument, whereas the
                ' decimal boxes use InpFloat with 16.
                InpInt(LastSurf, 4, KeystrokeString)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ' Reselection keeps the whole number highlighted after each key, as in the decimal
            ' boxes.
            LastSurf.SelectAll()
        End If
    End Sub

    Private Sub LastSurf_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LastSurf.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Escape brings back the number the box held when it got focus, undoing typed digits
            ' and any Enter padding.
            LastSurf.Text = CStr(LastSurf.Tag)
            LastSurf.SelectAll()
        End If
    End Sub

    Private Sub LastSurf_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LastSurf.Leave
        ' Cleared here as in the Enter branch of LastSurf_KeyPress.
        TempText = ""
        ' Rounds to a whole number, then right-aligns it in 5 characters, so 7 becomes four spaces
        ' followed by 7.
        LastSurf.Text = VB6.Format(VB6.Format(LastSurf.Text, "0"), "@@@@@")
    End Sub

    Private Sub LensPLscale_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LensPLscale.Click
        ' Reselects the scale text on click, ready for InpFloat to replace it.
        LensPLscale.SelectAll()
    End Sub

    Private Sub LensPLscale_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LensPLscale.Enter
        ' Saves the scale text for Escape. After Load this is normally the padded 0.000000 that
        ' means automatic.
        LensPLscale.Tag = LensPLscale.Text 'Enter時の値を保存
        LensPLscale.SelectAll()
    End Sub

    Private Sub LensPLscale_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles LensPLscale.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)
        ' The scale box sits between AfterLast (Up) and DrawZoomFactorBox (Down).
        If KeyCode = System.Windows.Forms.Keys.Down Then
            DrawZoomFactorBox.Focus()
            Exit Sub
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            AfterLast.Focus()
            Exit Sub
        End If
        ' Other keys are marked handled but still reach LensPLscale_KeyPress.
        eventArgs.Handled = True
    End Sub

    Private Sub LensPLscale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles LensPLscale.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        Select Case Chr(KeyAscii)
            ' Unlike the surface and space boxes, Enter here only normalises its own text and does
            ' not write 0 into itself. A typed scale lasts until another box's Enter resets it.
            Case vbCr
                Dim CTemp As Double
                TempText = ""
                ' A scale of 250 is shown as 250.000000, and 150000 as 1.500000E+05. Both are read
                ' back by Val in OKbutton_Click as the same number.
                CTemp = Val(LensPLscale.Text)
                If CTemp = 0 Then
                    LensPLscale.Text = VB6.Format(CTemp, "0.000000")
                ElseIf System.Math.Abs(CTemp) >= 1.0E+05 Or System.Math.Abs(CTemp) < 0.00001 Then
                    LensPLscale.Text = VB6.Format(CTemp, "0.000000E+00")
                Else
                    LensPLscale.Text = VB6.Format(CTemp, "0.000000")
                End If
                LensPLscale.Text = VB6.Format(LensPLscale.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                ' The scale box passes 1 as the last InpFloat argument, like the space boxes.
                InpFloat(LensPLscale, 16, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            LensPLscale.SelectAll()
        End If
    End Sub

    Private Sub LensPLscale_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LensPLscale.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Escape returns the text saved on focus. This can undo an edit back to the automatic
            ' value 0.000000.
            LensPLscale.Text = CStr(LensPLscale.Tag)
            LensPLscale.SelectAll()
        End If
    End Sub

    Private Sub LensPLscale_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LensPLscale.Leave
        Dim TCom As Double
        TempText = ""
        ' Normalising on Leave means OK always reads a formatted number from this box. An
        ' unreadable entry becomes 0, the automatic scale.
        TCom = Val(LensPLscale.Text)
        If TCom = 0 Then
            LensPLscale.Text = VB6.Format(TCom, "0.000000")
        ElseIf System.Math.Abs(TCom) >= 1.0E+05 Or System.Math.Abs(TCom) < 0.00001 Then
            LensPLscale.Text = VB6.Format(TCom, "0.000000E+00")
        Else
            LensPLscale.Text = VB6.Format(TCom, "0.000000")
        End If
        ' The result is padded to 16 characters like the other decimal boxes.
        LensPLscale.Text = VB6.Format(LensPLscale.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, moving focus to the box at fault.
    ''' </summary>
    Private Sub OKbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKbutton.Click
        ' ErrorMSG builds two-line messages with vbCrLf for the stop and telecentric errors. The
        ' other checks pass literal text.
        Dim ErrorMSG As String
        ' Trial mode refuses all changes; nothing is validated or stored.
        If TrialFlag = 1 Then
            If Language = "ENG" Then
                ' MsgBox style 0 shows only an OK button, so each check's message is informational
                ' and the handler then returns.
                MsgBox("Not available for unregistered user.", 0, AppName)
            Else
                MsgBox("未登録版では再設定できません。", 0, AppName)
            End If
            Exit Sub
        End If

        ' Rejects an entrance pupil within 1E-06 of the object surface before any field is read.
        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                ErrorMSG = "Invalid STOP position."
                ErrorMSG = ErrorMSG & vbCrLf & "Object surface and Entrance Pupil have the same position."
            Else
                ErrorMSG = "絞り面の指定が不適切です"
                ErrorMSG = ErrorMSG & vbCrLf & "入射瞳が物体面に重なります"
            End If
            ' 0 + 0 is still style 0, a plain message with an OK button.
            MsgBox(ErrorMSG, 0 + 0, AppName)
            SCY1 = 0 '暴走回避のため
            Exit Sub
        End If

        Dim TempSS As Short
        ' CShort throws for a number outside -32768 to 32767 instead of reaching the range check.
        TempSS = CShort(Val(StartSurf.Text))
        ' Entrance counts as telecentric when Th(0)+Th(1) is within 1E-05 of zero and Rn(1,1) is
        ' within 1E-05 of 1. The same test picks the scale rule further down, so the two must
        ' change together.
        If System.Math.Abs(Th(0) + Th(1)) < 0.00001 And System.Math.Abs(Rn(1, 1) - 1) < 0.00001 Then
            ' A valid start here is 2 to Msurf-2; with Msurf = 10 that is 2 to 8.
            If TempSS <= 1 Or TempSS > Msurf - 2 Then
                If Language = "ENG" Then
                    ErrorMSG = "'Start surf number' must be >=2 and <(Image surf number-1)."
                    ErrorMSG = ErrorMSG & vbCrLf & "for telecentric ray entrance system."
                Else
                    ErrorMSG = "入射光テレセン系で、開始面番号は"
                    ErrorMSG = ErrorMSG & vbCrLf & "2以上で(レンズ最終面番号)より小さくなければならない。"
                End If
                MsgBox(ErrorMSG, 0 + 0, AppName)
                ' Moving focus raises StartSurf_Enter, which saves the rejected value as the
                ' Escape target, and the value is selected for retyping.
                StartSurf.Focus()
                Exit Sub
            End If
        Else
            ' A valid start here is 1 to Msurf-2; with Msurf = 10 that is 1 to 8. Val of an empty
            ' box gives 0, which fails this check.
            If TempSS < 1 Or TempSS >= Msurf - 1 Then
                If Language = "ENG" Then
                    MsgBox("'Start surf number' must be >=1 and <(Image surf number-1).", 0 + 0, AppName)
                Else
                    MsgBox("開始面番号は1以上で(レンズ最終面番号-1)より小さくなければならない。", 0 + 0, AppName)
                End If
                ' Focus returns to StartSurf so the user can fix it before pressing OK again.
                StartSurf.Focus()
                Exit Sub
            End If
        End If

        Dim TempES As Short
        ' Read the same way as the start surface, so a value out of the Short range raises an
        ' error before the range check.
        TempES = CShort(Val(LastSurf.Text))
        ' The last surface must lie from start+1 to Msurf-1; start 3 with Msurf 10 allows 4 to 9.
        If TempES <= TempSS Or TempES > Msurf - 1 Then
            If Language = "ENG" Then
                MsgBox("'Last surf number' must be >'Start surf number' and <(Image surf number).", 0 + 0, AppName)
            Else
                MsgBox("終了面番号は開始面番号より大きく像面番号より小さくなければならない", 0 + 0, AppName)
            End If
            ' Only the last surface is refocused. A start surface that has already passed its
            ' check is left as it is.
            LastSurf.Focus()
            Exit Sub
        End If

        ' Both bounds are exclusive, so 0.5 passes while 0 and 1.0 are rejected. The same rule
        ' applies to the move factor below.
        If Val(DrawZoomFactorBox.Text) <= 0 Or Val(DrawZoomFactorBox.Text) >= 1 Then
            If Language = "ENG" Then
                MsgBox("'Change rate for [Zoom] scale'　must be >0.0 and <1.0 .", 0 + 0, AppName)
            Else
                MsgBox("スケール変化率は、0.0より大きく、 1.0より小さいことが必要です。", 0 + 0, AppName)
            End If
            ' Each failure stops at the first bad box, so fixing the zoom factor may reveal a
            ' move-factor error on the next OK.
            DrawZoomFactorBox.Focus()
            Exit Sub
        End If

        If Val(DrawMoveFactorBox.Text) <= 0 Or Val(DrawMoveFactorBox.Text) >= 1 Then
            If Language = "ENG" Then
                MsgBox("'Change rate for [Move] distance'　must be >0.0 and <1.0 .", 0 + 0, AppName)
            Else
                MsgBox("移動変化量は、0.0より大きく、1.0より小さいことが必要です。", 0 + 0, AppName)
            End If
            ' The move factor is checked last, after both surface numbers and the zoom factor have
            ' passed.
            DrawMoveFactorBox.Focus()
            Exit Sub
        End If

        ' Globals are written only after every check has passed, so a rejected OK leaves the
        ' previous settings untouched.
        LenStaSurf = CShort(Val(StartSurf.Text))
        ' Val is read again from the boxes rather than reusing TempSS and TempES. For valid input
        ' this gives the same whole numbers.
        LenEndSurf = CShort(Val(LastSurf.Text))
        LenBeforeU = Val(BeforeStart.Text)
        LenAfterU = Val(AfterLast.Text)
        ' The Usaved copies are written together with LenBeforeU and LenAfterU. Load reads
        ' LenBeforeU and LenAfterU back into the boxes next time.
        LenBeforeUsaved = LenBeforeU
        LenAfterUsaved = LenAfterU
        ' A scale typed as text that Val cannot read arrives here as 0 and is handled by the
        ' automatic-scale rule below.
        LenSca = Val(LensPLscale.Text)

        ' A scale of 0 means automatic, but automatic is kept only when the whole lens is drawn.
        ' That is start 2 (telecentric entrance) or start 1 (otherwise), through Msurf-1. For any
        ' narrower range the saved scale LenScaSave is used instead.
        If LenSca = 0 Then
            If System.Math.Abs(Th(0) + Th(1)) < 0.00001 And System.Math.Abs(Rn(1, 1) - 1) < 0.00001 Then
                If LenStaSurf <> 2 Or LenEndSurf <> Msurf - 1 Then
                    ' With Msurf 10 and a telecentric entrance, start 2 to end 9 keeps 0
                    ' (automatic), while start 3 to end 9 takes LenScaSave.
                    LenSca = LenScaSave
                End If
            Else
                If LenStaSurf <> 1 Or LenEndSurf <> Msurf - 1 Then
                    ' With Msurf 10 and a non-telecentric entrance, start 1 to end 9 keeps 0, and
                    ' start 1 to end 8 takes LenScaSave.
                    LenSca = LenScaSave
                End If
            End If
        End If
        ' Both factors are stored only here, after they passed the exclusive range checks above.
        DrawZoomFactor = Val(DrawZoomFactorBox.Text)
        DrawMoveFactor = Val(DrawMoveFactorBox.Text)

        ' If neither button is checked, the previous LenRayPlot is kept.
        If RaysOn.Checked Then
            LenRayPlot = 1
        ElseIf RaysOff.Checked Then
            LenRayPlot = 0
        End If
        ' If neither highlight button is checked, LDhilight keeps its previous value, as with the
        ' ray buttons.
        If LDhilightOｎ.Checked = True Then
            LDhilight = 1
        ElseIf LDhilightOff.Checked = True Then
            LDhilight = 0
        End If

        ' On the graph report path, FormClosed clears GraphReportFlag. Its value is captured here
        ' and written back after both forms are closed, before GraphReport is shown again.
        If GraphReportLensFlag <> 0 Then
            Dim p5 As Short
            p5 = CShort(GraphReportFlag)
            ' Closing this form runs FormClosed at once. On this path that clears GraphReportFlag
            ' and leaves MIVIRO and LensDrawG as they are.
            Close()
            GraphReport.Close()
            GraphReportFlag = p5
            ' Each OK taken through the graph report path raises GraphReportExeCount by one before
            ' GraphReport is shown again.
            GraphReportExeCount = CShort(GraphReportExeCount + 1)
            GRMMTF = GRMMTF
            ' FftDirectFlag follows GRMMTF: 0 when GRMMTF is 0, and 1 for any other value.
            If GRMMTF = 0 Then
                FftDirectFlag = 0
            Else
                FftDirectFlag = 1
            End If
            ' Show followed by Focus brings GraphReport back in front after it was closed above.
            GraphReport.Show()
            GraphReport.Focus()
            Exit Sub
        End If

        ' Without a drawn lens the settings are only stored; nothing is redrawn.
        If LensDrawnFlag <> 1 Then
            ' FormClosed runs here. With GraphReportLensFlag 0 it enables MIVIRO again, and
            ' LensDrawG only when LensDrawnFlag is 1.
            Close()
            Exit Sub
        End If
        ' LensDrawG is closed and shown again so it draws with the settings just stored.
        Close()
        LensDrawG.Close()
        ' Setting Owner to MIVIRO before Show keeps the redrawn LensDrawG above the main form, and
        ' it closes when the main form closes.
        LensDrawG.Owner = MIVIRO
        LensDrawG.Show()
        Exit Sub

    End Sub

    Private Sub OKbutton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OKbutton.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)
        ' Up leads to the scale box and Left to Cancel. Together with CloseButton_KeyDown, Left
        ' switches between the two buttons.
        If KeyCode = System.Windows.Forms.Keys.Up Then
            LensPLscale.Focus()
            Exit Sub
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            CloseButton.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub RaysOff_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Clearing RaysOn raises its CheckedChanged, but its Checked test fails there, so the pair
        ' does not loop. Setting RaysOff.Checked to True again raises nothing because its value
        ' does not change.
        If eventSender.Checked Then
            LenRayPlot = 0 'False
            RaysOn.Checked = False
            RaysOff.Checked = True
        End If
    End Sub

    Private Sub RaysOff_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub RaysOn_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Mirrors RaysOff_CheckedChanged: LenRayPlot becomes 1 at once and the Off button is
        ' cleared explicitly.
        If eventSender.Checked Then
            LenRayPlot = 1 'True
            RaysOn.Checked = True
            RaysOff.Checked = False
        End If
    End Sub

    Private Sub RaysOn_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub StartSurf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartSurf.Click
        ' Reselects the start number on click so InpInt replaces it.
        StartSurf.SelectAll()
    End Sub

    Private Sub StartSurf_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartSurf.Enter
        ' Saves the start-surface text for Escape in StartSurf_KeyUp.
        StartSurf.Tag = StartSurf.Text 'Enter時の値を保存
        StartSurf.SelectAll()
    End Sub

    Private Sub StartSurf_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles StartSurf.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)
        ' StartSurf is first in the arrow order, so only Down moves focus. Up falls through to the
        ' Handled line below.
        If KeyCode = System.Windows.Forms.Keys.Down Then
            LastSurf.Focus()
            Exit Sub
        End If
        eventArgs.Handled = True
    End Sub

    Private Sub StartSurf_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles StartSurf.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        Dim KeystrokeString As String
        KeystrokeString = Chr(KeyAscii)
        Dim BS As String
        BS = Chr(8)
        Select Case KeystrokeString
            Case vbCr
                ' Enter only pads to 5 characters. Rounding to a whole number waits for
                ' StartSurf_Leave, so "3.6" stays as typed until the box is left.
                StartSurf.Text = VB6.Format(StartSurf.Text, "@@@@@")
                TempText = ""
                KeyAscii = 0
                ' As with LastSurf, a new start surface resets the scale box to 0 (automatic).
                LensPLscale.Text = "0.000000"
                LensPLscale.Text = VB6.Format(LensPLscale.Text, "@@@@@@@@@@@@@@@@")
            Case Else
                ' Same InpInt call as LastSurf, with 4 as the second argument.
                InpInt(StartSurf, 4, KeystrokeString)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            StartSurf.SelectAll()
        End If
    End Sub

    Private Sub StartSurf_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles StartSurf.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Escape restores the start number saved when the box got focus.
            StartSurf.Text = CStr(StartSurf.Tag)
            StartSurf.SelectAll()
        End If
    End Sub

    Private Sub StartSurf_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StartSurf.Leave
        TempText = ""
        ' Format with "0" rounds, so 3.6 becomes 4 before padding to 5 characters. OK then reads
        ' 4.
        StartSurf.Text = VB6.Format(VB6.Format(StartSurf.Text, "0"), "@@@@@")
    End Sub

    ''' <summary>
    ''' Undoes the disabling done in Load. When GraphReportLensFlag is set, only GraphReportFlag is
    ''' cleared, and MIVIRO and LensDrawG are not re-enabled here.
    ''' </summary>
    Private Sub LensDrawOption_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        LensDrawCallFlag = 0
        ' GraphReport is enabled again on both branches, whichever way the dialog was opened.
        GraphReport.Enabled = True

        If GraphReportLensFlag <> 0 Then
            GraphReportFlag = 0
        Else
            MIVIRO.Enabled = True
            ' LensDrawG is enabled again only when LensDrawnFlag is 1, matching Load, which
            ' disabled it only in that case.
            If LensDrawnFlag = 1 Then
                LensDrawG.Enabled = True
            End If
        End If
    End Sub
    Private Sub LensDrawOption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
    End Sub

    Private Sub LensDrawOption_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ヘルプ呼び出しのための追加
        Dim DIR1 As System.IO.FileInfo
        ' FileInfo of the running executable gives its folder, which the help path below is built
        ' from.
        DIR1 = New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        ' The help file is looked for in the hlp folder beside the executable.
        Me.HelpProvider1.HelpNamespace = DIR1.Directory.FullName + "\hlp\" + "MIVIRO.chm"
        ' Help is opened by topic ID, with the ID passed as the keyword string.
        Me.HelpProvider1.SetHelpNavigator(Me, Windows.Forms.HelpNavigator.TopicId)
        Me.HelpProvider1.SetHelpKeyword(Me, "12008")
        ' MIVIRO, and LensDrawG when a lens is drawn, stay disabled while this dialog is open;
        ' FormClosed enables them again.
        MIVIRO.Enabled = False  '選択開始
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = False  '選択開始
        End If
        ' The language test is exact: "ENG" gives English labels, and any other value, including
        ' an empty one, gives Japanese.
        If Language = "ENG" Then
            Me.Text = "Lens Drawing Option"
            CloseMenu.Text = "Close" '閉じる
            HelpMenu.Text = "Help" 'ヘルプ
            Label9.Text = "Indicate drawing condition for lens and rays."
            Label1.Text = "Start surf number"
            Label2.Text = "Last surf number"
            Label3.Text = "Ray Draw Space at Obj(mm): 0 means Auto"
            Label4.Text = "Ray Draw Space at Image(mm): 0 means Auto"
            Label8.Text = "Scale size: 0 means Auto"
            Label6.Text = "Change rate for [Zoom] scale"
            Label7.Text = "Change rate for [Move] distance"
            Label5.Text = "Display of raytrace path"
            RaysOn.Text = "ON"
            RaysOff.Text = "OFF"
            Label10.Text = "Hilight display of selected surface"
            LDhilightOｎ.Text = "ON"
            LDhilightOff.Text = "OFF"
            OKbutton.Text = "OK"
            CloseButton.Text = "Cancel"
        Else
            Me.Text = "光路図描画条件"
            CloseMenu.Text = "閉じる" '閉じる
            HelpMenu.Text = "ヘルプ" 'ヘルプ
            Label9.Text = "光路図描画の表示条件を変更設定することができます。"
            Label1.Text = "開始面番号"
            Label2.Text = "終了面番号"
            Label3.Text = "物体空間スペース(mm): 0なら自動セット"
            Label4.Text = "像空間スペース(mm): 0なら自動セット"
            Label8.Text = "描画スケール: 0なら自動セット"
            Label6.Text = "[拡大/縮小]時のスケール変化率"
            Label7.Text = "移動]時の移動量（描画領域ｻｲｽﾞ比)"
            Label5.Text = "光路表示"
            RaysOn.Text = "あり"
            RaysOff.Text = "なし"
            Label10.Text = "レンズエディタのセル選択面の強調表示"
            LDhilightOｎ.Text = "あり"
            LDhilightOff.Text = "なし"
            OKbutton.Text = "OK"
            CloseButton.Text = "閉じる"
        End If

        ' TopMost keeps the dialog in front of the disabled main form and drawing window while it
        ' is open.
        Me.TopMost = True

        ' The stored start surface is shown padded to 5 characters, the same form StartSurf_Leave
        ' produces.
        StartSurf.Text = VB6.Format(LenStaSurf, "@@@@@")
        StartSurf.Enabled = True
        ' Surface numbers cannot be edited when GraphReportLensFlag is set or LensDrawCallFlag is
        ' 0.
        If GraphReportLensFlag <> 0 Then
            StartSurf.Enabled = False
        End If
        LastSurf.Text = VB6.Format(LenEndSurf, "@@@@@")
        LastSurf.Enabled = True
        If GraphReportLensFlag <> 0 Then
            LastSurf.Enabled = False
        End If
        ' This runs after the GraphReportLensFlag checks, so a zero LensDrawCallFlag disables both
        ' surface boxes even when GraphReportLensFlag is 0.
        If LensDrawCallFlag = 0 Then
            StartSurf.Enabled = False
            LastSurf.Enabled = False
        End If

        ' The shown spaces come from LenBeforeU and LenAfterU, which OK writes.
        LenBefore = LenBeforeU
        If LenBefore = 0 Then
            BeforeStart.Text = VB6.Format(LenBefore, "0.000000")
        ElseIf System.Math.Abs(LenBefore) >= 1.0E+05 Or System.Math.Abs(LenBefore) < 0.00001 Then
            BeforeStart.Text = VB6.Format(LenBefore, "0.000000E+00")
        Else
            ' "######0.000000" gives the same digits as the handlers' "0.000000" for values in
            ' this range. For example, 12.5 shows as 12.500000 either way.
            BeforeStart.Text = VB6.Format(LenBefore, "######0.000000")
        End If
        BeforeStart.Text = VB6.Format(BeforeStart.Text, "@@@@@@@@@@@@@@@@")
        LenAfter = LenAfterU
        If LenAfter = 0 Then
            AfterLast.Text = VB6.Format(LenAfter, "0.000000")
        ElseIf System.Math.Abs(LenAfter) >= 1.0E+05 Or System.Math.Abs(LenAfter) < 0.00001 Then
            AfterLast.Text = VB6.Format(LenAfter, "0.000000E+00")
        Else
            ' The image-side space is formatted with the same three cases as the object side, then
            ' padded to 16 characters.
            AfterLast.Text = VB6.Format(LenAfter, "######0.000000")
        End If
        AfterLast.Text = VB6.Format(AfterLast.Text, "@@@@@@@@@@@@@@@@")
        ' The scale box always opens at 0 whatever LenSca holds. OK with an untouched box
        ' therefore asks for the automatic scale, subject to the LenScaSave rule in
        ' OKbutton_Click.
        LensPLscale.Text = VB6.Format("0.000000", "@@@@@@@@@@@@@@@@")
        ' DrawScaleFactor goes back to 1 each time the dialog opens, whether it is later closed
        ' with OK or Cancel.
        DrawScaleFactor = 1 '描画スケール変化率の初期化
        ' A stored factor of 0 is shown as 0.000000, and OK rejects it until a value between 0 and
        ' 1 is entered.
        If DrawZoomFactor = 0 Then
            DrawZoomFactorBox.Text = VB6.Format(DrawZoomFactor, "0.000000")
        ElseIf System.Math.Abs(DrawZoomFactor) >= 1.0E+05 Or System.Math.Abs(DrawZoomFactor) < 0.00001 Then
            DrawZoomFactorBox.Text = VB6.Format(DrawZoomFactor, "0.000000E+00")
        Else
            DrawZoomFactorBox.Text = VB6.Format(DrawZoomFactor, "0.000000")
        End If
        ' The zoom factor is padded to 16 characters like the other decimal boxes. For example,
        ' 0.5 is shown as 0.500000 with leading spaces.
        DrawZoomFactorBox.Text = VB6.Format(DrawZoomFactorBox.Text, "@@@@@@@@@@@@@@@@")
        If DrawMoveFactor = 0 Then
            DrawMoveFactorBox.Text = VB6.Format(DrawMoveFactor, "0.000000")
        ElseIf System.Math.Abs(DrawMoveFactor) >= 1.0E+05 Or System.Math.Abs(DrawMoveFactor) < 0.00001 Then
            DrawMoveFactorBox.Text = VB6.Format(DrawMoveFactor, "0.000000E+00")
        Else
            DrawMoveFactorBox.Text = VB6.Format(DrawMoveFactor, "0.000000")
        End If
        ' The move factor uses the same formatting. A stored value of 0.25 appears as 0.250000,
        ' right-aligned.
        DrawMoveFactorBox.Text = VB6.Format(DrawMoveFactorBox.Text, "@@@@@@@@@@@@@@@@")

        ' For any value other than 0 or 1 the designer default, OFF, stays checked.
        If LenRayPlot = 1 Then
            RaysOn.Checked = True
            RaysOff.Checked = False
        ElseIf LenRayPlot = 0 Then
            RaysOn.Checked = False
            RaysOff.Checked = True
        End If
        ' As with rays, any other value leaves the designer default OFF checked.
        If LDhilight = 1 Then
            ' Unlike the ray buttons, only the matching highlight button is checked here; the
            ' other one is not cleared in code.
            LDhilightOｎ.Checked = True
        ElseIf LDhilight = 0 Then
            LDhilightOff.Checked = True
        End If
    End Sub

    Private Sub MenuStrip1_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        ' Closes the form whichever item was clicked, without touching GraphReportLensFlag.
        Close()
    End Sub

    Private Sub HelpMenu_Click(sender As Object, e As System.EventArgs) Handles HelpMenu.Click
        ' Sends an F1 press then release so HelpProvider1 opens the topic set in Load.
        Call Win7IntFace.KeybdEvent(&H70, 0, &H0, 0)          '// F1キー
        Call Win7IntFace.KeybdEvent(&H70, 0, &H2, 0)          '// F1キー
    End Sub

    Private Sub CloseMenu_Click(sender As Object, e As System.EventArgs) Handles CloseMenu.Click
        ' Unlike CloseButton_Click, this leaves GraphReportLensFlag as it is, so FormClosed takes
        ' the branch chosen by its current value.
        Close()
    End Sub

    Private Sub GroupBox1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles GroupBox1.KeyDown
        Dim KeyCode As Short
        Dim Shift As Short
        Dim Tab As Boolean
        Dim Right As Boolean
        Dim Left As Boolean
    End Sub

    Private Sub GroupBox2_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles GroupBox2.KeyDown
        Dim KeyCode As Short
        Dim Shift As Short
        Dim Tab As Boolean
        Dim Right As Boolean
        Dim Left As Boolean
    End Sub

    Private Sub DrawMoveFactorBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrawMoveFactorBox.Click
        ' Reselects the move factor on click so InpFloat replaces it.
        DrawMoveFactorBox.SelectAll()
    End Sub

    Private Sub DrawZoomFactorBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrawZoomFactorBox.Click
        ' Reselects the zoom factor on click so InpFloat replaces it.
        DrawZoomFactorBox.SelectAll()
    End Sub

    Private Sub DrawMoveFactorBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrawMoveFactorBox.Enter
        ' Saves the move-factor text for Escape in DrawMoveFactorBox_KeyUp.
        DrawMoveFactorBox.Tag = DrawMoveFactorBox.Text 'Enter時の値を保存
        DrawMoveFactorBox.SelectAll()
    End Sub

    Private Sub DrawZoomFactorBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrawZoomFactorBox.Enter
        ' Saves the zoom-factor text for Escape in DrawZoomFactorBox_KeyUp.
        DrawZoomFactorBox.Tag = DrawZoomFactorBox.Text 'Enter時の値を保存
        DrawZoomFactorBox.SelectAll()
    End Sub

    Private Sub DrawMoveFactorBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrawMoveFactorBox.KeyDown
        Dim KeyCode As Short = CShort(e.KeyCode)
        Dim Shift As Short = CShort(e.KeyData \ &H10000)
        If KeyCode = System.Windows.Forms.Keys.Down Then
            ' Down moves to whichever ray button is checked. If neither is checked, focus stays in
            ' this box.
            If RaysOn.Checked = True Then
                RaysOn.Focus()
            ElseIf RaysOff.Checked = True Then
                RaysOff.Focus()
            End If
            Exit Sub
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            DrawZoomFactorBox.Focus()
            Exit Sub
        End If
        ' Other keys are marked handled but still reach DrawMoveFactorBox_KeyPress.
        e.Handled = True

    End Sub

    Private Sub DrawZoomFactorBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrawZoomFactorBox.KeyDown
        Dim KeyCode As Short = CShort(e.KeyCode)
        Dim Shift As Short = CShort(e.KeyData \ &H10000)
        ' The zoom box sits between LensPLscale (Up) and DrawMoveFactorBox (Down).
        If KeyCode = System.Windows.Forms.Keys.Down Then
            DrawMoveFactorBox.Focus()
            Exit Sub
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            LensPLscale.Focus()
            Exit Sub
        End If
        e.Handled = True
    End Sub

    Private Sub DrawZoomFactorBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DrawZoomFactorBox.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim KeystrokeString As String
        KeystrokeString = Chr(KeyAscii)
        Dim BS As String
        BS = Chr(8)
        Select Case KeystrokeString
            Case vbCr
                Dim CTemp As Double
                TempText = ""
                ' The zoom factor's Enter branch formats as the others do. For example, 0.8
                ' becomes 0.800000 and 0 stays 0.000000, which OK later rejects.
                CTemp = Val(DrawZoomFactorBox.Text)
                If CTemp = 0 Then
                    DrawZoomFactorBox.Text = VB6.Format(CTemp, "0.000000")
                ElseIf System.Math.Abs(CTemp) >= 1.0E+05 Or System.Math.Abs(CTemp) < 0.00001 Then
                    DrawZoomFactorBox.Text = VB6.Format(CTemp, "0.000000E+00")
                Else
                    DrawZoomFactorBox.Text = VB6.Format(CTemp, "0.000000")
                End If
                DrawZoomFactorBox.Text = VB6.Format(DrawZoomFactorBox.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                ' The last InpFloat argument is 0 here but 1 for the space and scale boxes.
                ' Entering a factor does not reset the scale box.
                InpFloat(DrawZoomFactorBox, 16, KeystrokeString, 0)
                KeyAscii = 0
        End Select
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
            DrawZoomFactorBox.SelectAll()
        End If
    End Sub

    Private Sub DrawMoveFactorBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DrawMoveFactorBox.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim KeystrokeString As String
        KeystrokeString = Chr(KeyAscii)
        Dim BS As String
        BS = Chr(8)
        Select Case KeystrokeString
            Case vbCr
                Dim CTemp As Double
                TempText = ""
                ' Same normalisation as the zoom box. A factor such as 0.000001 is shown as
                ' 1.000000E-06, and Val reads it back unchanged.
                CTemp = Val(DrawMoveFactorBox.Text)
                If CTemp = 0 Then
                    DrawMoveFactorBox.Text = VB6.Format(CTemp, "0.000000")
                ElseIf System.Math.Abs(CTemp) >= 1.0E+05 Or System.Math.Abs(CTemp) < 0.00001 Then
                    DrawMoveFactorBox.Text = VB6.Format(CTemp, "0.000000E+00")
                Else
                    DrawMoveFactorBox.Text = VB6.Format(CTemp, "0.000000")
                End If
                DrawMoveFactorBox.Text = VB6.Format(DrawMoveFactorBox.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                ' Passes 0 as the last InpFloat argument, like the zoom box, and leaves the scale
                ' box untouched.
                InpFloat(DrawMoveFactorBox, 16, KeystrokeString, 0)
                KeyAscii = 0
        End Select
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
            DrawMoveFactorBox.SelectAll()

        End If
    End Sub

    Private Sub DrawMoveFactorBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrawMoveFactorBox.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Escape restores the move factor saved when the box got focus.
            DrawMoveFactorBox.Text = CStr(DrawMoveFactorBox.Tag)
            DrawMoveFactorBox.SelectAll()
        End If
    End Sub

    Private Sub DrawZoomFactorBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrawZoomFactorBox.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Escape restores the zoom factor saved when the box got focus.
            DrawZoomFactorBox.Text = CStr(DrawZoomFactorBox.Tag)
            DrawZoomFactorBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Same normalisation as the Enter key; the factor is range-checked only when OK is pressed.
    ''' </summary>
    Private Sub DrawZoomFactorBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrawZoomFactorBox.Leave
        Dim TCom As Double
        TempText = ""
        ' An entry of 1.5 is shown as 1.500000 here. It is only refused, with focus returned to
        ' this box, when OK is pressed.
        TCom = Val(DrawZoomFactorBox.Text)
        If TCom = 0 Then
            DrawZoomFactorBox.Text = VB6.Format(TCom, "0.000000")
        ElseIf System.Math.Abs(TCom) >= 1.0E+05 Or System.Math.Abs(TCom) < 0.00001 Then
            DrawZoomFactorBox.Text = VB6.Format(TCom, "0.000000E+00")
        Else
            DrawZoomFactorBox.Text = VB6.Format(TCom, "0.000000")
        End If
        DrawZoomFactorBox.Text = VB6.Format(DrawZoomFactorBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub Label1_ContextMenuChanged(sender As Object, e As System.EventArgs) Handles Label1.ContextMenuChanged

    End Sub
End Class
