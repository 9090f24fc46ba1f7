' Keeps the numeric scope boxes of the Nelder-Mead settings form in one display format, and
' refills the boxes from stored values when the form is activated. The Conic and Cv boxes go
' through the same cycle. Enter saves the current text in Tag and selects it. Keystrokes go to
' DEFINI.InpFloat instead of the default TextBox editing. Return, or leaving the box, re-reads the
' text with Val and rewrites it in a 16-character right-aligned layout, and Escape puts the saved
' Tag text back. Activated uses the same formatting rule, so boxes filled by code look the same as
' boxes edited by the user.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class NelderMeadOptim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Escape is checked on KeyUp: the text kept in Tag is put back and selected, undoing any edit
    ''' made since Tag was stored.
    ''' </summary>
    Private Sub CoefScopeBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoefScopeBox.KeyUp

        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            CoefScopeBox.Text = CoefScopeBox.Tag
            CoefScopeBox.SelectAll()
        End If

    End Sub

    ''' <summary>
    ''' Runs whenever focus leaves the box, so a value typed without pressing Return is still
    ''' normalised. Text that Val cannot read as a number, such as "abc", becomes 0 and is shown as
    ''' 0.000000.
    ''' </summary>
    Private Sub CoefScopeBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CoefScopeBox.Leave
        Dim xValueDbl As Double

        DEFINI.TempText = "" ''' reset vector of formulas elements

        ' validate the foat number 
        xValueDbl = Val(CoefScopeBox.Text)

        ' format the string according to it range
        If xValueDbl = 0# Then
            ' Zero needs its own branch: 0 is below the 0.00001 limit and would otherwise be shown
            ' as 0.000000E+00.
            CoefScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            ' Magnitudes of 100000 or more, or below 0.00001, switch to six-decimal scientific
            ' form: 250000 becomes 2.500000E+05 and 0.000002 becomes 2.000000E-06. The test uses
            ' Abs, so negative values follow the same limits.
            CoefScopeBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            ' Values between the two limits keep six fixed decimals, so 12.5 becomes 12.500000.
            CoefScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        ' Each @ is a character slot filled from the right, so the text is right-aligned in 16
        ' characters: 12.500000 (9 characters) gains 7 leading spaces. Val skips blanks, so the
        ' padded text reads back as the same number on the next pass.
        CoefScopeBox.Text = VB6.Format(CoefScopeBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' A click selects the whole text, so a new value replaces the old one instead of being
    ''' inserted into it.
    ''' </summary>
    Private Sub ConicScopeBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConicScopeBox.Click

        ConicScopeBox.SelectAll()

    End Sub


    Private Sub ConicScopeBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConicScopeBox.Enter

        ' Tag keeps the text as it was on entry, and the Escape check in ConicScopeBox_KeyUp
        ' restores it.
        ConicScopeBox.Tag = ConicScopeBox.Text

        ConicScopeBox.SelectAll()

    End Sub

    Private Sub ConicScopeBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ConicScopeBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Up and Down move the focus. Together with CvScopeBox_KeyDown
        ' they step through the boxes in the order VariScopeBox, CvScopeBox, ThScopeBox,
        ' ConicScopeBox, CoefScopeBox. Change both handlers together if that order changes.
        If KeyCode = System.Windows.Forms.Keys.Up Then
            ThScopeBox.Focus()

        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            CoefScopeBox.Focus()
        Else

            ' Setting Handled here does not set SuppressKeyPress, so character keys still arrive
            ' at ConicScopeBox_KeyPress.
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Every branch ends with KeyAscii = 0, so the default TextBox insertion never runs for this
    ''' box. Return formats the text in place. Any other character is passed to DEFINI.InpFloat with
    ''' the box and a width of 16, the same width as the padding used below.
    ''' </summary>
    Private Sub ConicScopeBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ConicScopeBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim xValueDbl As Double
        Dim keyChar As String = Chr(KeyAscii)


        ' Return applies the same zero, scientific or fixed rule as the Leave handler, so the user
        ' sees the normalised value without moving focus.
        If keyChar = vbCr Then  ''' carriage return pressed = validate
            DEFINI.TempText = "" ''' reset vector of formulas elements

            ' validate the foat number 
            xValueDbl = Val(ConicScopeBox.Text)

            ' format the string according to it range
            If xValueDbl = 0# Then
                ConicScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
            ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
                ConicScopeBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
            Else
                ConicScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
            End If

            ConicScopeBox.Text = VB6.Format(ConicScopeBox.Text, "@@@@@@@@@@@@@@@@")
            ' Zeroing the key turns KeyChar into Chr(0) below, so the carriage return is not
            ' inserted into the text.
            KeyAscii = 0

        Else
            Call DEFINI.InpFloat(ConicScopeBox, 16, keyChar, 0S)
            KeyAscii = 0
        End If


        eventArgs.KeyChar = Chr(KeyAscii)

        ' This is true on every path, so the whole text is selected again after each key.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ConicScopeBox.SelectAll()
        End If
    End Sub


    ''' <summary>
    ''' Escape undoes the edit only while the box has focus; after Leave has reformatted the text,
    ''' Tag still holds the text from the last entry.
    ''' </summary>
    Private Sub ConicScopeBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ConicScopeBox.KeyUp
        ' CIESPECIAL - $CIESPC$ handle an extra entry with ESCape  
        '              to keep old values
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ConicScopeBox.Text = ConicScopeBox.Tag
            ConicScopeBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Same steps as CoefScopeBox_Leave and the Return branch above. Keep all of these in step if
    ''' the display format changes.
    ''' </summary>
    Private Sub ConicScopeBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ConicScopeBox.Leave

        Dim xValueDbl As Double
        DEFINI.TempText = "" ''' reset vector of formulas elements

        ' validate the foat number 
        xValueDbl = Val(ConicScopeBox.Text)

        ' format the string according to it range
        If xValueDbl = 0# Then
            ConicScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            ConicScopeBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            ConicScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        ConicScopeBox.Text = VB6.Format(ConicScopeBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' A click selects all the text, as for ConicScopeBox.
    ''' </summary>
    Private Sub CvScopeBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CvScopeBox.Click

        CvScopeBox.SelectAll()

    End Sub

    Private Sub CvScopeBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CvScopeBox.Enter

        ' This is the snapshot that Escape in CvScopeBox_KeyUp restores.
        CvScopeBox.Tag = CvScopeBox.Text

        CvScopeBox.SelectAll()

    End Sub

    Private Sub CvScopeBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CvScopeBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            VariScopeBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            ThScopeBox.Focus()
        Else

            ' As in ConicScopeBox_KeyDown, character keys still reach CvScopeBox_KeyPress.
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same key handling as ConicScopeBox_KeyPress, applied to CvScopeBox: Return formats the text,
    ''' and every other character goes to DEFINI.InpFloat with width 16.
    ''' </summary>
    Private Sub CvScopeBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CvScopeBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim xValueDbl As Double
        Dim keyChar As String = Chr(KeyAscii)


        If keyChar = vbCr Then  ''' carriage return pressed = validate
            DEFINI.TempText = "" ''' reset vector of formulas elements

            ' validate the foat number 
            xValueDbl = Val(CvScopeBox.Text)

            ' format the string according to it range
            If xValueDbl = 0# Then
                CvScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
            ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
                CvScopeBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
            Else
                CvScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
            End If

            CvScopeBox.Text = VB6.Format(CvScopeBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0

        Else
            Call DEFINI.InpFloat(CvScopeBox, 16, keyChar, 0S)
            KeyAscii = 0
        End If


        eventArgs.KeyChar = Chr(KeyAscii)

        If KeyAscii = 0 Then
            eventArgs.Handled = True
            CvScopeBox.SelectAll()
        End If
    End Sub


    ''' <summary>
    ''' Restores the text stored by CvScopeBox_Enter.
    ''' </summary>
    Private Sub CvScopeBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CvScopeBox.KeyUp
        ' CIESPECIAL - $CIESPC$ handle an extra entry with ESCape  
        '              to keep old values
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            CvScopeBox.Text = CvScopeBox.Tag
            CvScopeBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Same normalisation as the other Leave handlers, so CvScopeBox always ends up in the
    ''' 16-character layout when focus moves on.
    ''' </summary>
    Private Sub CvScopeBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CvScopeBox.Leave
        Dim xValueDbl As Double

        DEFINI.TempText = "" ''' reset vector of formulas elements

        ' validate the foat number 
        xValueDbl = Val(CvScopeBox.Text)

        ' format the string according to it range
        If xValueDbl = 0# Then
            CvScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            CvScopeBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            CvScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        CvScopeBox.Text = VB6.Format(CvScopeBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' Sets the shared Esc_ON flag in ComAnalysis to 1 and does nothing else here. Any effect
    ''' depends on the code that reads Esc_ON.
    ''' </summary>
    Private Sub EscButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EscButton.Click
        ' active the control
        ComAnalysis.Esc_ON = 1


    End Sub

    ''' <summary>
    ''' Activated fires each time the form becomes active, not only the first time, so every box
    ''' listed here is rewritten from its stored value on each activation. The message label is
    ''' cleared first and MessageLabel is called last, so the message it sets from FinishStatus and
    ''' FinishMessage is the one left showing.
    ''' </summary>
    Private Sub NelderMeadOptim_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        Dim xValueDbl As Double

        Label_msg.Text = ""
        ' &H80000005 is an OLE system-colour code, and FromOle maps it to the system window
        ' background colour.
        Label_msg.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)

        ' Focus goes to TextBox_Iters before the other boxes are filled, and setting their Text by
        ' code does not move it.
        TextBox_Iters.Focus()

        ' The iteration limit is written as a whole number and right-aligned in 5 characters, so
        ' 200 shows as "  200".
        TextBox_Iters.Text = VB6.Format(VB6.Format(NM_ItMaxSave, "0"), "@@@@@")


        '  initialize scope boxes
        xValueDbl = Val(CStr(VariabScope))

        ' format the string according to it range
        If xValueDbl = 0# Then
            ' Same three-way rule as in the Leave handlers, applied after the Val(CStr(...)) step
            ' has turned the stored scope value into a Double. The remaining boxes below repeat
            ' the same pattern one by one.
            VariScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            VariScopeBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            VariScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        VariScopeBox.Text = VB6.Format(VariScopeBox.Text, "@@@@@@@@@@@@@@@@")


        xValueDbl = Val(CStr(CvScope))

        ' format the string according to it range
        If xValueDbl = 0# Then
            CvScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            CvScopeBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            CvScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        CvScopeBox.Text = VB6.Format(CvScopeBox.Text, "@@@@@@@@@@@@@@@@")


        xValueDbl = Val(CStr(ThScope))

        ' format the string according to it range
        If xValueDbl = 0# Then
            ThScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            ThScopeBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            ThScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        ThScopeBox.Text = VB6.Format(ThScopeBox.Text, "@@@@@@@@@@@@@@@@")


        xValueDbl = Val(CStr(ConicScope))

        ' format the string according to it range
        If xValueDbl = 0# Then
            ConicScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            ConicScopeBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            ConicScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        ConicScopeBox.Text = VB6.Format(ConicScopeBox.Text, "@@@@@@@@@@@@@@@@")


        xValueDbl = Val(CStr(CoefScope))

        ' format the string according to it range
        If xValueDbl = 0# Then
            CoefScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            CoefScopeBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            CoefScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        CoefScopeBox.Text = VB6.Format(CoefScopeBox.Text, "@@@@@@@@@@@@@@@@")


        xValueDbl = Val(CStr(N1scope))

        ' format the string according to it range
        If xValueDbl = 0# Then
            N1ScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            N1ScopeBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            N1ScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        N1ScopeBox.Text = VB6.Format(N1ScopeBox.Text, "@@@@@@@@@@@@@@@@")


        xValueDbl = Val(CStr(NVscope))

        ' format the string according to it range
        If xValueDbl = 0# Then
            NVScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            NVScopeBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            NVScopeBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        NVScopeBox.Text = VB6.Format(NVScopeBox.Text, "@@@@@@@@@@@@@@@@")

        ' EscIterMaxV uses the 5-character whole-number layout like the iteration box, not the
        ' 16-character decimal one.
        EscIterMaxBox.Text = VB6.Format(VB6.Format(EscIterMaxV, "0"), "@@@@@")

        ' The Escape values are assigned straight to xValueDbl, without the CStr and Val step used
        ' for the scope values above.
        xValueDbl = EscapeHsV

        ' format the string according to it range
        If xValueDbl = 0# Then
            EscapeHsBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            EscapeHsBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            EscapeHsBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        EscapeHsBox.Text = VB6.Format(EscapeHsBox.Text, "@@@@@@@@@@@@@@@@")

        xValueDbl = EscHscaleV

        ' format the string according to it range
        If xValueDbl = 0# Then
            EscHscaleBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            EscHscaleBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            EscHscaleBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        EscHscaleBox.Text = VB6.Format(EscHscaleBox.Text, "@@@@@@@@@@@@@@@@")


        xValueDbl = EscapeWsV

        ' format the string according to it range
        If xValueDbl = 0# Then
            EscapeWsBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            EscapeWsBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            EscapeWsBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        EscapeWsBox.Text = VB6.Format(EscapeWsBox.Text, "@@@@@@@@@@@@@@@@")


        xValueDbl = EscWscaleV

        ' format the string according to it range
        If xValueDbl = 0# Then
            EscWscaleBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            EscWscaleBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            EscWscaleBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        EscWscaleBox.Text = VB6.Format(EscWscaleBox.Text, "@@@@@@@@@@@@@@@@")

        xValueDbl = EscapeDtTV

        ' format the string according to it range
        If xValueDbl = 0# Then
            EscapeDtTBox.Text = VB6.Format(xValueDbl, "0.000000")
        ElseIf (Math.Abs(xValueDbl) >= 100000.0# Or Math.Abs(xValueDbl) < 0.00001) Then
            EscapeDtTBox.Text = VB6.Format(xValueDbl, "0.000000E+00")
        Else
            EscapeDtTBox.Text = VB6.Format(xValueDbl, "0.000000")
        End If


        EscapeDtTBox.Text = VB6.Format(EscapeDtTBox.Text, "@@@@@@@@@@@@@@@@")


        ' change the message state 
        Call MessageLabel(FinishStatus, FinishMessage)


    End Sub


    Private Sub Form_Initialize_Renamed()

    End Sub

End Class
