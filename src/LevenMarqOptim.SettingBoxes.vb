' Keyboard and focus handling for the numeric setting boxes on the optimisation form. A box's
' Enter handler copies its text into Tag, and Escape on key-up puts that text back, so edits can
' be undone until the box is left. Typed characters are passed to InpInt for whole-number boxes or
' InpFloat for decimal boxes. On Enter, and on Tab for whole-number boxes, or when focus leaves,
' the text is rewritten in a normalized, right-aligned form. Up and Down arrows move focus along a
' fixed chain of boxes, skipping hidden ones. Committing a value clears the form-level TempText.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Math

Partial Friend Class LevenMarqOptim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter or Tab commits the whole-number entry. Every other character is passed to InpInt with
    ''' 4 as its second argument.
    ''' </summary>
    Private Sub DlsIterMax_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DlsIterMax.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim teclas As String = Chr(KeyAscii)
        Dim KeyEnter As String = vbCr
        Dim KeyTab As String = vbTab
        Dim KeyBackSp As String = vbBack

        ' TempText is form-level state shared by every box in this form, and it is cleared
        ' whenever a value is committed.
        If teclas = KeyEnter Or teclas = KeyTab Then TempText = ""

        If (teclas = KeyEnter Or teclas = KeyTab) Then
            ' VB6 "@" placeholders fill from the right, so shorter text is padded on the left. For
            ' example, "25" becomes three spaces followed by "25". The text is not parsed as a
            ' number here, only aligned.
            DlsIterMax.Text = VB6.Format(DlsIterMax.Text, "@@@@@")
            KeyAscii = 0
        Else
            InpInt(DlsIterMax, 4, teclas)
            ' Both branches zero KeyAscii, so the TextBox's own insertion of the character never
            ' runs. Only what InpInt does to the box changes its text during this keystroke.
            KeyAscii = 0
        End If

        'Move Data Out of TouchUp Event
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ' The whole text is reselected after every keystroke, not only after a commit.
            DlsIterMax.SelectAll()
        End If

    End Sub

    ''' <summary>
    ''' Escape is handled on key-up, after KeyPress has already passed the character to InpInt. The
    ''' Tag text then overwrites whatever that produced.
    ''' </summary>
    Private Sub DlsIterMax_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DlsIterMax.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            DlsIterMax.Text = CStr(DlsIterMax.Tag)
            DlsIterMax.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same five-column alignment as Enter, so the value ends up normalized however focus
    ''' leaves, whether by mouse, arrow keys or Tab.
    ''' </summary>
    Private Sub DlsIterMax_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DlsIterMax.Leave
        TempText = ""
        DlsIterMax.Text = VB6.Format(DlsIterMax.Text, "@@@@@")
    End Sub

    ''' <summary>
    ''' Clicking selects the whole value, so typing replaces it rather than inserting into it.
    ''' </summary>
    Private Sub IterImproveBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IterImproveBox.Click
        IterImproveBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Snapshot of the value on arrival, which the KeyUp handler restores on Escape. It is retaken
    ''' on each focus entry, so Escape only undoes edits made since the box last gained focus.
    ''' </summary>
    Private Sub IterImproveBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles IterImproveBox.Enter
        IterImproveBox.Tag = IterImproveBox.Text
        IterImproveBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up goes to MuValBox. Down depends on GEflag: 1 goes to EscIterMaxBox and 0 goes to
    ''' LMexeButton. With any other GEflag value, Down falls into the last branch and focus stays
    ''' here.
    ''' </summary>
    Private Sub IterImproveBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles IterImproveBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Integer division by &H10000 keeps only the modifier bits of KeyData. Shift gives 1,
        ' Control gives 2, Alt gives 4, and all three together give 7.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            MuValBox.Focus()
        ElseIf (GEflag = 1 And KeyCode = System.Windows.Forms.Keys.Down) Then
            EscIterMaxBox.Focus()
        ElseIf (GEflag = 0 And KeyCode = System.Windows.Forms.Keys.Down) Then
            LMexeButton.Focus()
        Else
            ' Non-arrow keys are marked handled so the box's default key-down processing does not
            ' act on them. KeyPress is still raised for character keys, because SuppressKeyPress
            ' is left unset.
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter commits the decimal entry. Every other character goes to InpFloat with 16 and 0 as its
    ''' extra arguments.
    ''' </summary>
    Private Sub IterImproveBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IterImproveBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim teclas As String = Chr(KeyAscii)
        Dim KeyEnter As String = vbCr

        If teclas = KeyEnter Then
            TempText = ""
            ' Val reads the leading numeric part and ignores blanks, so the left-padded text from
            ' an earlier commit parses back correctly. Text with no leading number gives 0.
            Dim TestVal As Double = VB.Val(IterImproveBox.Text)
            ' Zero is tested first because Abs(0) < 0.00001 would otherwise choose the exponent
            ' form and show "0.000000E+00".
            If TestVal = 0 Then
                IterImproveBox.Text = VB6.Format(TestVal, "0.000000")
            ElseIf Abs(TestVal) >= 100000 Or Abs(TestVal) < 0.00001 Then
                IterImproveBox.Text = VB6.Format(TestVal, "0.000000E+00")
            Else
                IterImproveBox.Text = VB6.Format(TestVal, "0.000000")
            End If
            ' Both formats produce at most 14 characters; for example, -99999.9999999 rounds to
            ' "-100000.000000". The sixteen placeholders therefore always pad on the left, which
            ' keeps the column right-aligned.
            IterImproveBox.Text = VB6.Format(IterImproveBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            ' Every branch consumes the keystroke, as in the whole-number handler, so the box text
            ' changes here only through InpFloat.
            InpFloat(IterImproveBox, 16, teclas, 0)
            KeyAscii = 0
        End If

        'Move Data Out of TouchUp Event
        eventArgs.KeyChar = Chr(KeyAscii)
        ' This condition is always met, because both branches above set KeyAscii to 0.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            IterImproveBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Restores the text saved by the Enter handler and reselects it so the next keystroke replaces
    ''' it.
    ''' </summary>
    Private Sub IterImproveBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles IterImproveBox.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            IterImproveBox.Text = CStr(IterImproveBox.Tag)
            IterImproveBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Repeats the Enter-key formatting so a value left by mouse or arrow key is normalized the
    ''' same way. Any change to the rule has to be made in both places, and in every other decimal
    ''' box.
    ''' </summary>
    Private Sub IterImproveBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IterImproveBox.Leave
        TempText = ""
        Dim TestVal As Double = VB.Val(IterImproveBox.Text)
        If TestVal = 0 Then
            IterImproveBox.Text = VB6.Format(TestVal, "0.000000")
        ElseIf Abs(TestVal) >= 100000 Or Abs(TestVal) < 0.00001 Then
            IterImproveBox.Text = VB6.Format(TestVal, "0.000000E+00")
        Else
            IterImproveBox.Text = VB6.Format(TestVal, "0.000000")
        End If
        IterImproveBox.Text = VB6.Format(IterImproveBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' Selects the whole value on click, so a new entry replaces it.
    ''' </summary>
    Private Sub DampIniBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DampIniBox.Click
        DampIniBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Saves the value on arrival for the Escape handler below.
    ''' </summary>
    Private Sub DampIniBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DampIniBox.Enter
        DampIniBox.Tag = DampIniBox.Text
        DampIniBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up goes to DlsIterMax and Down goes to DampScaleBox. Other keys are marked handled, as in
    ''' IterImproveBox.
    ''' </summary>
    Private Sub DampIniBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DampIniBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            DlsIterMax.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            DampScaleBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same commit and InpFloat pattern as IterImproveBox_KeyPress, using the same 16 and 0
    ''' arguments.
    ''' </summary>
    Private Sub DampIniBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DampIniBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim teclas As String = Chr(KeyAscii)
        Dim KeyEnter As String = vbCr

        If teclas = KeyEnter Then
            TempText = ""
            Dim TestVal As Double = VB.Val(DampIniBox.Text)
            ' Zero keeps the fixed form, for the same reason as in IterImproveBox.
            If TestVal = 0 Then
                DampIniBox.Text = VB6.Format(TestVal, "0.000000")
            ElseIf Abs(TestVal) >= 100000 Or Abs(TestVal) < 0.00001 Then
                DampIniBox.Text = VB6.Format(TestVal, "0.000000E+00")
            Else
                DampIniBox.Text = VB6.Format(TestVal, "0.000000")
            End If
            ' Right-aligns the formatted number in sixteen columns.
            DampIniBox.Text = VB6.Format(DampIniBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            InpFloat(DampIniBox, 16, teclas, 0)
            KeyAscii = 0
        End If

        'Move Data Out of TouchUp Event
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            DampIniBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Escape brings back the value saved on entry.
    ''' </summary>
    Private Sub DampIniBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DampIniBox.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            DampIniBox.Text = CStr(DampIniBox.Tag)
            DampIniBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Normalizes the value when focus leaves, exactly as Enter does.
    ''' </summary>
    Private Sub DampIniBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DampIniBox.Leave
        TempText = ""
        Dim TestVal As Double = VB.Val(DampIniBox.Text)
        If TestVal = 0 Then
            DampIniBox.Text = VB6.Format(TestVal, "0.000000")
        ElseIf Abs(TestVal) >= 100000 Or Abs(TestVal) < 0.00001 Then
            DampIniBox.Text = VB6.Format(TestVal, "0.000000E+00")
        Else
            DampIniBox.Text = VB6.Format(TestVal, "0.000000")
        End If
        DampIniBox.Text = VB6.Format(DampIniBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' Selects the whole value on click.
    ''' </summary>
    Private Sub EscIterMaxBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscIterMaxBox.Click
        EscIterMaxBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Saves the value on arrival for Escape. EscIterMaxBox has no KeyUp handler in this file, so
    ''' Escape restores nothing for it here.
    ''' </summary>
    Private Sub EscIterMaxBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscIterMaxBox.Enter
        EscIterMaxBox.Tag = EscIterMaxBox.Text
        EscIterMaxBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up mirrors MuValBox's Down chain, going to IterImproveBox when it is shown and otherwise
    ''' straight to MuValBox. Down goes to EscapeHsBox.
    ''' </summary>
    Private Sub EscIterMaxBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EscIterMaxBox.KeyDown
        Dim KeyCode As Short = CShort(e.KeyCode)
        Dim Shift As Short = CShort(e.KeyData \ &H10000)

        If KeyCode = System.Windows.Forms.Keys.Up Then
            ' The visibility check keeps arrow navigation from targeting a hidden box, which could
            ' not take focus.
            If IterImproveBox.Visible Then
                IterImproveBox.Focus()
            Else
                MuValBox.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            EscapeHsBox.Focus()
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Whole-number box handled like DlsIterMax: Enter or Tab right-aligns the text in five
    ''' columns, and other characters go to InpInt with 4.
    ''' </summary>
    Private Sub EscIterMaxBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles EscIterMaxBox.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim teclas As String = Chr(KeyAscii)
        Dim KeyBackSp As String = vbBack
        Dim KeyEnter As String = vbCr
        Dim KeyTab As String = vbTab

        ' Clears the shared TempText on commit.
        If teclas = KeyEnter Or teclas = KeyTab Then TempText = ""

        If (teclas = KeyEnter Or teclas = KeyTab) Then
            EscIterMaxBox.Text = VB6.Format(EscIterMaxBox.Text, "@@@@@")
            KeyAscii = 0
        Else
            InpInt(EscIterMaxBox, 4, teclas)
            KeyAscii = 0
        End If

        'Move Data Out of TouchUp Event
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
            EscIterMaxBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Normalizes the value to five right-aligned columns when focus leaves.
    ''' </summary>
    Private Sub EscIterMaxBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscIterMaxBox.Leave
        TempText = ""
        EscIterMaxBox.Text = VB6.Format(EscIterMaxBox.Text, "@@@@@")
    End Sub

    ''' <summary>
    ''' Selects the whole value on click.
    ''' </summary>
    Private Sub EscapeHsBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscapeHsBox.Click
        EscapeHsBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Saves the value on arrival for Escape.
    ''' </summary>
    Private Sub EscapeHsBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscapeHsBox.Enter
        EscapeHsBox.Tag = EscapeHsBox.Text
        EscapeHsBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up goes to EscIterMaxBox and Down goes to EscHscaleBox.
    ''' </summary>
    Private Sub EscapeHsBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EscapeHsBox.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)

        If KeyCode = System.Windows.Forms.Keys.Up Then
            EscIterMaxBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            EscHscaleBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Decimal box with the same commit rules as IterImproveBox.
    ''' </summary>
    Private Sub EscapeHsBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EscapeHsBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim teclas As String = Chr(KeyAscii)
        Dim KeyEnter As String = vbCr

        If teclas = KeyEnter Then
            TempText = ""
            Dim TestVal As Double = VB.Val(EscapeHsBox.Text)
            ' Zero shows as "0.000000", not in exponent form.
            If TestVal = 0 Then
                EscapeHsBox.Text = VB6.Format(TestVal, "0.000000")
            ElseIf Abs(TestVal) >= 100000 Or Abs(TestVal) < 0.00001 Then
                EscapeHsBox.Text = VB6.Format(TestVal, "0.000000E+00")
            Else
                EscapeHsBox.Text = VB6.Format(TestVal, "0.000000")
            End If
            ' Right-aligns the value in sixteen columns.
            EscapeHsBox.Text = VB6.Format(EscapeHsBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            InpFloat(EscapeHsBox, 16, teclas, 0)
            KeyAscii = 0
        End If

        'Move Data Out of TouchUp Event
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            EscapeHsBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Escape restores the value saved on entry.
    ''' </summary>
    Private Sub EscapeHsBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EscapeHsBox.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            EscapeHsBox.Text = CStr(EscapeHsBox.Tag)
            EscapeHsBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Normalizes the value on leaving, the same way Enter does.
    ''' </summary>
    Private Sub EscapeHsBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EscapeHsBox.Leave
        TempText = ""
        Dim TestVal As Double = VB.Val(EscapeHsBox.Text)
        If TestVal = 0 Then
            EscapeHsBox.Text = VB6.Format(TestVal, "0.000000")
        ElseIf Abs(TestVal) >= 100000 Or Abs(TestVal) < 0.00001 Then
            EscapeHsBox.Text = VB6.Format(TestVal, "0.000000E+00")
        Else
            EscapeHsBox.Text = VB6.Format(TestVal, "0.000000")
        End If
        EscapeHsBox.Text = VB6.Format(EscapeHsBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' Selects the whole value on click.
    ''' </summary>
    Private Sub EscWscaleBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscWscaleBox.Click
        EscWscaleBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Saves the value on arrival for Escape.
    ''' </summary>
    Private Sub EscWscaleBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscWscaleBox.Enter
        EscWscaleBox.Tag = EscWscaleBox.Text
        EscWscaleBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up goes to EscapeWsBox and Down goes to EscapeDtTBox.
    ''' </summary>
    Private Sub EscWscaleBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EscWscaleBox.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)

        If KeyCode = System.Windows.Forms.Keys.Up Then
            EscapeWsBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            EscapeDtTBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Decimal box with the same commit rules as IterImproveBox.
    ''' </summary>
    Private Sub EscWscaleBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EscWscaleBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim teclas As String = Chr(KeyAscii)
        Dim KeyEnter As String = vbCr

        If teclas = KeyEnter Then
            TempText = ""
            Dim TestVal As Double = VB.Val(EscWscaleBox.Text)
            ' Zero is checked before the magnitude test.
            If TestVal = 0 Then
                EscWscaleBox.Text = VB6.Format(TestVal, "0.000000")
            ElseIf Abs(TestVal) >= 100000 Or Abs(TestVal) < 0.00001 Then
                EscWscaleBox.Text = VB6.Format(TestVal, "0.000000E+00")
            Else
                EscWscaleBox.Text = VB6.Format(TestVal, "0.000000")
            End If
            ' Right-aligns the value in sixteen columns.
            EscWscaleBox.Text = VB6.Format(EscWscaleBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            InpFloat(EscWscaleBox, 16, teclas, 0)
            KeyAscii = 0
        End If

        'Move Data Out of TouchUp Event
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            EscWscaleBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Escape restores the value saved on entry.
    ''' </summary>
    Private Sub EscWscaleBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EscWscaleBox.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            EscWscaleBox.Text = CStr(EscWscaleBox.Tag)
            EscWscaleBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Normalizes the value on leaving, the same way Enter does.
    ''' </summary>
    Private Sub EscWscaleBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EscWscaleBox.Leave
        TempText = ""
        Dim TestVal As Double = VB.Val(EscWscaleBox.Text)
        If TestVal = 0 Then
            EscWscaleBox.Text = VB6.Format(TestVal, "0.000000")
        ElseIf Abs(TestVal) >= 100000 Or Abs(TestVal) < 0.00001 Then
            EscWscaleBox.Text = VB6.Format(TestVal, "0.000000E+00")
        Else
            EscWscaleBox.Text = VB6.Format(TestVal, "0.000000")
        End If
        EscWscaleBox.Text = VB6.Format(EscWscaleBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' Selects the whole value on click.
    ''' </summary>
    Private Sub EscHscaleBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscHscaleBox.Click
        EscHscaleBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Saves the value on arrival for Escape.
    ''' </summary>
    Private Sub EscHscaleBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscHscaleBox.Enter
        EscHscaleBox.Tag = EscHscaleBox.Text
        EscHscaleBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up goes to EscapeHsBox and Down goes to EscapeWsBox.
    ''' </summary>
    Private Sub EscHscaleBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EscHscaleBox.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)

        If KeyCode = System.Windows.Forms.Keys.Up Then
            EscapeHsBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            EscapeWsBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Decimal box with the same commit rules as IterImproveBox.
    ''' </summary>
    Private Sub EscHscaleBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EscHscaleBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim teclas As String = Chr(KeyAscii)
        Dim KeyEnter As String = vbCr

        If teclas = KeyEnter Then
            TempText = ""
            Dim TestVal As Double = VB.Val(EscHscaleBox.Text)
            ' Zero keeps the fixed form.
            If TestVal = 0 Then
                EscHscaleBox.Text = VB6.Format(TestVal, "0.000000")
            ElseIf Abs(TestVal) >= 100000 Or Abs(TestVal) < 0.00001 Then
                EscHscaleBox.Text = VB6.Format(TestVal, "0.000000E+00")
            Else
                EscHscaleBox.Text = VB6.Format(TestVal, "0.000000")
            End If
            ' Right-aligns the value in sixteen columns.
            EscHscaleBox.Text = VB6.Format(EscHscaleBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            InpFloat(EscHscaleBox, 16, teclas, 0)
            KeyAscii = 0
        End If

        'Move Data Out of TouchUp Event
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            EscHscaleBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Escape restores the value saved on entry.
    ''' </summary>
    Private Sub EscHscaleBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EscHscaleBox.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            EscHscaleBox.Text = CStr(EscHscaleBox.Tag)
            EscHscaleBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Normalizes the value on leaving, the same way Enter does.
    ''' </summary>
    Private Sub EscHscaleBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EscHscaleBox.Leave
        TempText = ""
        Dim TestVal As Double = VB.Val(EscHscaleBox.Text)
        If TestVal = 0 Then
            EscHscaleBox.Text = VB6.Format(TestVal, "0.000000")
        ElseIf Abs(TestVal) >= 100000 Or Abs(TestVal) < 0.00001 Then
            EscHscaleBox.Text = VB6.Format(TestVal, "0.000000E+00")
        Else
            EscHscaleBox.Text = VB6.Format(TestVal, "0.000000")
        End If
        EscHscaleBox.Text = VB6.Format(EscHscaleBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' Selects the whole value on click.
    ''' </summary>
    Private Sub MuValBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MuValBox.Click
        MuValBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Saves the value on arrival.
    ''' </summary>
    Private Sub MuValBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MuValBox.Enter
        MuValBox.Tag = MuValBox.Text
        MuValBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up goes to DampScaleBox. Down takes the first visible box of IterImproveBox and
    ''' EscIterMaxBox, and goes to LMexeButton if neither is shown. This chooses by visibility,
    ''' whereas IterImproveBox_KeyDown chooses by GEflag.
    ''' </summary>
    Private Sub MuValBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MuValBox.KeyDown
        Dim KeyCode As Short = CShort(e.KeyCode)
        Dim Shift As Short = CShort(e.KeyData \ &H10000)

        If KeyCode = System.Windows.Forms.Keys.Up Then
            DampScaleBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            If IterImproveBox.Visible Then
                IterImproveBox.Focus()
            Else
                If EscIterMaxBox.Visible Then
                    EscIterMaxBox.Focus()
                Else
                    LMexeButton.Focus()
                End If
            End If
        Else
            e.Handled = True
        End If
    End Sub

End Class
