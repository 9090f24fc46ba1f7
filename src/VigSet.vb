Imports MIVIRO.DEFINI
Imports MIVIRO.ComAnalysis
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class VigSet

    ''' <summary>
    ''' Selecting all on click means the next keystroke starts from a fully selected value. Every
    ''' box below repeats this pattern.
    ''' </summary>
    Private Sub ObjY1_Click(sender As System.Object, e As System.EventArgs) Handles ObjY1.Click
        ObjY1.SelectAll()
    End Sub
    ''' <summary>
    ''' Tag takes a snapshot of the text when focus arrives. Escape in KeyUp restores exactly this
    ''' snapshot, so it reverts to the value shown on entry, not to the last value committed with
    ''' Enter.
    ''' </summary>
    Private Sub ObjY1_Enter(sender As System.Object, e As System.EventArgs) Handles ObjY1.Enter
        ' Tag is an Object, so it keeps the text string as it stood on arrival, and KeyUp turns it
        ' back into a string with CStr. Enter fires again each time focus returns, so once Leave
        ' has reformatted the box, the formatted text becomes the next snapshot.
        ObjY1.Tag = ObjY1.Text
        ObjY1.SelectAll()
    End Sub
    ''' <summary>
    ''' Arrow keys move focus through a grid of five rows (object points 1 to 5) and four columns
    ''' (ObjY, VigYL, VigYU, VigXU). Up, Down and Right leave Handled false. Every key not tested
    ''' here gets Handled set.
    ''' </summary>
    Private Sub ObjY1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ObjY1.KeyDown
        ' KeyCode leaves out the modifier bits, so Shift+Down or Ctrl+Right compares equal to the
        ' plain arrow and moves focus the same way. The numbers tested are the standard Windows
        ' virtual-key codes: 37 Left, 38 Up, 39 Right, 40 Down.
        Dim KeyCode As Short = eventArgs.KeyCode
        ' The modifier flags sit above the low 16 bits of KeyData (Shift &H10000, Control &H20000,
        ' Alt &H40000), so integer division by &H10000 leaves their sum, built from 1, 2 and 4.
        ' For Ctrl+Shift+Down, KeyData is &H30000 plus 40, and this gives 3.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Row 1 has nothing above it, so Up is an empty branch here. The ObjY column does not test
        ' Left, so Left falls to the Else.
        If KeyCode = 38 Then         'UP key
        ElseIf KeyCode = 40 Then     'DOWN key
            ' Changing focus raises Leave on this box, which reformats it, and Enter on ObjY2,
            ' which stores ObjY2's current text in its Tag.
            ObjY2.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            ' Right stays on row 1 and goes to the VigYL column, whose values SetteiButton_Click
            ' checks as Y-Min. VigYL1's Left branch brings focus back here.
            VigYL1.Focus()
        Else
            ' Only Handled is set here, not SuppressKeyPress, so a character key such as a digit
            ' still raises KeyPress and reaches InpFloat there. Enter also ends up in this Else,
            ' and its vbCr then drives the reformat in KeyPress.
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Every key reaching this handler ends up swallowed. The TextBox never inserts a typed
    ''' character itself, so any change to the text while typing comes from InpFloat.
    ''' </summary>
    Private Sub ObjY1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ObjY1.KeyPress
        ' KeyAscii carries the character code through the Select. Clearing it to 0 further down is
        ' what later turns KeyChar into Chr(0).
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        ' Only vbCr is picked out, so Enter is the one key whose handling does not go through
        ' InpFloat.
        Select Case Chr(KeyAscii)
            ' Enter reformats the value in place and keeps focus in this box; it does not advance
            ' to another field.
            Case vbCr 'ENTER Key
                ' TempText is emptied here and at the start of Leave, so both ways of committing a
                ' value begin with TempText empty.
                TempText = ""
                ' Val reads leading numeric characters and stops at the first one it cannot parse.
                ' Empty or non-numeric text yields 0, which is then shown as "0.000".
                Number = Val(ObjY1.Text)
                ' Zero is tested first because 0 also satisfies Abs < 0.001 and would otherwise be
                ' shown as "0.000E+00".
                If Number = 0 Then
                    ' Any text that evaluates to zero, such as "0", "0.0000", "" or "abc", takes
                    ' this branch and shows as "0.000".
                    ObjY1.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    ' Scientific form covers two bands: 1000 and above, and nonzero values below
                    ' 0.001 in magnitude. For example, 1000 gives "1.000E+03", 2500 gives
                    ' "2.500E+03" and 0.0005 gives "5.000E-04". Val understands the exponent, so
                    ' "5.000E-04" reads back as 0.0005.
                    ObjY1.Text = VB6.Format(Number, "0.000E+00")
                Else
                    ' Values from 0.001 up to just under 1000 keep three decimals after rounding,
                    ' so 12.3456 becomes "12.346" and 0.001 itself stays "0.001". The longest
                    ' texts the branches produce are short, such as "-1000.000" (nine characters)
                    ' for -999.9996 or "-1.797E+308" (eleven) near the Double limit, so each fits
                    ' the 12-character field.
                    ObjY1.Text = VB6.Format(Number, "0.000")
                End If
                ' The @ mask right-aligns the text in 12 characters, so "0.500" becomes seven
                ' spaces followed by "0.500". Val skips the leading spaces, so padded text reads
                ' back as the same number.
                ObjY1.Text = VB6.Format(ObjY1.Text, "@@@@@@@@@@@@")
                ' KeyAscii is 0 on both branches. Every keystroke is therefore marked handled and
                ' the whole text is reselected afterwards.
                KeyAscii = 0
            ' Case Else takes control characters too, so Escape arrives here as Chr(27) and goes
            ' to InpFloat before KeyUp writes the Tag snapshot over whatever InpFloat did.
            Case Else
                ' Every character other than Enter, including Backspace, is passed to InpFloat
                ' together with this box and 12.
                InpFloat(ObjY1, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        ' Returning Chr(0) with Handled set stops the default insertion of the typed character.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ObjY1.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' The restore runs on KeyUp, after KeyDown has marked Escape handled and KeyPress has passed
    ''' Chr(27) to InpFloat. It is therefore the last step of the keystroke, and its text is what
    ''' remains.
    ''' </summary>
    Private Sub ObjY1_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles ObjY1.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' The restored text is not reformatted or padded again until Enter or Leave runs, so
            ' it shows exactly as it did on arrival.
            ObjY1.Text = CStr(ObjY1.Tag)
            ObjY1.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Leave applies the same formatting as Enter. Moving away by mouse, Tab or arrow therefore
    ''' always leaves a normalized, right-aligned value, and SetteiButton_Click reads these texts
    ''' back with Val.
    ''' </summary>
    Private Sub ObjY1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ObjY1.Leave
        Dim Number As Double
        TempText = ""
        ' Val skips the leading spaces added by the padding, so leaving a box that already holds a
        ' formatted value produces the same string again. Repeated Leave events do not change the
        ' text.
        Number = Val(ObjY1.Text)
        If Number = 0 Then
            ObjY1.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            ObjY1.Text = VB6.Format(Number, "0.000E+00")
        Else
            ObjY1.Text = VB6.Format(Number, "0.000")
        End If
        ' The padding is applied to the formatted string, so the 12-character width holds
        ' whichever branch produced it. A value of 2500 ends as three spaces followed by
        ' "2.500E+03".
        ObjY1.Text = VB6.Format(ObjY1.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub ObjY2_Click(sender As System.Object, e As System.EventArgs) Handles ObjY2.Click
        ObjY2.SelectAll()
    End Sub
    Private Sub ObjY2_Enter(sender As System.Object, e As System.EventArgs) Handles ObjY2.Enter
        ObjY2.Tag = ObjY2.Text
        ObjY2.SelectAll()
    End Sub
    Private Sub ObjY2_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ObjY2.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            ' Rows 2 to 4 in each of the four columns have both vertical moves. From ObjY2, Up
            ' reaches ObjY1 and Down reaches ObjY3.
            ObjY1.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            ObjY3.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            ' Right keeps the row number: ObjY2 goes to VigYL2 and never to a box in another row.
            VigYL2.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub ObjY2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ObjY2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' Typing 1 and pressing Enter shows "1.000", which Val later reads back as exactly
                ' 1. That is the object height SetteiButton_Click matches when it picks the
                ' full-field row.
                Number = Val(ObjY2.Text)
                If Number = 0 Then
                    ObjY2.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    ObjY2.Text = VB6.Format(Number, "0.000E+00")
                Else
                    ObjY2.Text = VB6.Format(Number, "0.000")
                End If
                ObjY2.Text = VB6.Format(ObjY2.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                ' The box itself is passed, not its text, together with the fixed arguments 12 and
                ' 1. KeyAscii is cleared on the next line whatever InpFloat does with the
                ' character.
                InpFloat(ObjY2, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ObjY2.SelectAll()
        End If
    End Sub
    Private Sub ObjY2_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles ObjY2.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Tag still holds the same snapshot after a restore, so pressing Escape again shows
            ' the same text.
            ObjY2.Text = CStr(ObjY2.Tag)
            ObjY2.SelectAll()
        End If
    End Sub
    Private Sub ObjY2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ObjY2.Leave
        Dim Number As Double
        TempText = ""
        ' Leaving rounds the shown text itself. A height typed as 0.7071 becomes "0.707", and
        ' SetteiButton_Click later reads 0.707, not 0.7071.
        Number = Val(ObjY2.Text)
        If Number = 0 Then
            ObjY2.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            ObjY2.Text = VB6.Format(Number, "0.000E+00")
        Else
            ObjY2.Text = VB6.Format(Number, "0.000")
        End If
        ObjY2.Text = VB6.Format(ObjY2.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub ObjY3_Click(sender As System.Object, e As System.EventArgs) Handles ObjY3.Click
        ObjY3.SelectAll()
    End Sub
    Private Sub ObjY3_Enter(sender As System.Object, e As System.EventArgs) Handles ObjY3.Enter
        ObjY3.Tag = ObjY3.Text
        ObjY3.SelectAll()
    End Sub
    Private Sub ObjY3_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ObjY3.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            ObjY2.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            ObjY4.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            ' Right from row 3 lands on VigYL3, which Load fills from VigYLV(3), so a move along a
            ' row stays within one stored index.
            VigYL3.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub ObjY3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ObjY3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' Because of this rounding, heights typed as 0.7071 and 0.7072 both become "0.707"
                ' once committed. The duplicate check in SetteiButton_Click then refuses them.
                Number = Val(ObjY3.Text)
                If Number = 0 Then
                    ObjY3.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    ObjY3.Text = VB6.Format(Number, "0.000E+00")
                Else
                    ObjY3.Text = VB6.Format(Number, "0.000")
                End If
                ObjY3.Text = VB6.Format(ObjY3.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(ObjY3, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ObjY3.SelectAll()
        End If
    End Sub
    Private Sub ObjY3_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles ObjY3.KeyUp
        If e.KeyCode = Keys.Escape Then
            ObjY3.Text = CStr(ObjY3.Tag)
            ObjY3.SelectAll()
        End If
    End Sub
    Private Sub ObjY3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ObjY3.Leave
        Dim Number As Double
        TempText = ""
        ' A negative height such as -0.5 formats as "-0.500". The duplicate check compares signed
        ' values, so -0.5 in one row and 0.5 in another are both kept.
        Number = Val(ObjY3.Text)
        If Number = 0 Then
            ObjY3.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            ObjY3.Text = VB6.Format(Number, "0.000E+00")
        Else
            ObjY3.Text = VB6.Format(Number, "0.000")
        End If
        ObjY3.Text = VB6.Format(ObjY3.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub ObjY4_Click(sender As System.Object, e As System.EventArgs) Handles ObjY4.Click
        ObjY4.SelectAll()
    End Sub
    Private Sub ObjY4_Enter(sender As System.Object, e As System.EventArgs) Handles ObjY4.Enter
        ObjY4.Tag = ObjY4.Text
        ObjY4.SelectAll()
    End Sub
    Private Sub ObjY4_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ObjY4.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            ObjY3.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            ' ObjY4 is the last box in its column whose Down stays in the grid. From ObjY5, Down
            ' leaves for SetteiButton.
            ObjY5.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            VigYL4.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub ObjY4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ObjY4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' Heights of 1000 or more switch to scientific form, so 1500 shows "1.500E+03".
                ' Nothing in this handler limits the range.
                Number = Val(ObjY4.Text)
                If Number = 0 Then
                    ObjY4.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    ObjY4.Text = VB6.Format(Number, "0.000E+00")
                Else
                    ObjY4.Text = VB6.Format(Number, "0.000")
                End If
                ObjY4.Text = VB6.Format(ObjY4.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(ObjY4, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ObjY4.SelectAll()
        End If
    End Sub
    Private Sub ObjY4_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles ObjY4.KeyUp
        If e.KeyCode = Keys.Escape Then
            ObjY4.Text = CStr(ObjY4.Tag)
            ObjY4.SelectAll()
        End If
    End Sub
    Private Sub ObjY4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ObjY4.Leave
        Dim Number As Double
        TempText = ""
        ' A tiny height such as 0.0004 formats as "4.000E-04". Only an exact zero counts as axial
        ' in the duplicate check, so this row is treated as off-axis.
        Number = Val(ObjY4.Text)
        If Number = 0 Then
            ObjY4.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            ObjY4.Text = VB6.Format(Number, "0.000E+00")
        Else
            ObjY4.Text = VB6.Format(Number, "0.000")
        End If
        ObjY4.Text = VB6.Format(ObjY4.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub ObjY5_Click(sender As System.Object, e As System.EventArgs) Handles ObjY5.Click
        ObjY5.SelectAll()
    End Sub
    Private Sub ObjY5_Enter(sender As System.Object, e As System.EventArgs) Handles ObjY5.Enter
        ' The snapshot is taken however focus arrives, whether by mouse, Tab or an arrow from
        ' ObjY4, so Escape returns to the text ObjY5 showed on entry.
        ObjY5.Tag = ObjY5.Text
        ObjY5.SelectAll()
    End Sub
    ''' <summary>
    ''' Down from the last row moves to SetteiButton, so the arrow path ends at the Setup button.
    ''' VigYL5, VigYU5 and VigXU5 do the same.
    ''' </summary>
    Private Sub ObjY5_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ObjY5.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            ObjY4.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            SetteiButton.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            ' Right from the last row reaches VigYL5, whose own Down also leads to SetteiButton.
            VigYL5.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub ObjY5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ObjY5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' Text such as "1.2.3" reads as 1.2 because Val stops at the second point, so it
                ' shows "1.200". "1,5" reads as 1, since Val accepts only the period as the
                ' decimal point.
                Number = Val(ObjY5.Text)
                If Number = 0 Then
                    ObjY5.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    ObjY5.Text = VB6.Format(Number, "0.000E+00")
                Else
                    ObjY5.Text = VB6.Format(Number, "0.000")
                End If
                ObjY5.Text = VB6.Format(ObjY5.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(ObjY5, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ObjY5.SelectAll()
        End If
    End Sub
    Private Sub ObjY5_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles ObjY5.KeyUp
        If e.KeyCode = Keys.Escape Then
            ObjY5.Text = CStr(ObjY5.Tag)
            ObjY5.SelectAll()
        End If
    End Sub
    Private Sub ObjY5_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ObjY5.Leave
        Dim Number As Double
        TempText = ""
        ' A row whose height is left at "0.000" is the axial case that the duplicate check skips,
        ' but its other three boxes must still pass the range checks.
        Number = Val(ObjY5.Text)
        If Number = 0 Then
            ObjY5.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            ObjY5.Text = VB6.Format(Number, "0.000E+00")
        Else
            ObjY5.Text = VB6.Format(Number, "0.000")
        End If
        ObjY5.Text = VB6.Format(ObjY5.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigYL1_Click(sender As System.Object, e As System.EventArgs) Handles VigYL1.Click
        VigYL1.SelectAll()
    End Sub
    Private Sub VigYL1_Enter(sender As System.Object, e As System.EventArgs) Handles VigYL1.Enter
        ' When focus arrives by Right from ObjY1, ObjY1 has just been formatted by its own Leave.
        ' This Tag takes VigYL1's text as Load or an earlier Leave left it.
        VigYL1.Tag = VigYL1.Text
        VigYL1.SelectAll()
    End Sub
    ''' <summary>
    ''' Left returns to the ObjY box of the same row. Up is empty because this is row 1.
    ''' </summary>
    Private Sub VigYL1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigYL1.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
        ElseIf KeyCode = 40 Then     'DOWN key
            ' Down walks the Y-Min column. VigYL2 to VigYL4 continue it, and VigYL5 ends at
            ' SetteiButton.
            VigYL2.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            VigYU1.Focus()
        ElseIf KeyCode = 37 Then     'LEFT key
            ObjY1.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigYL1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigYL1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' As Y-Min examples, -0.25 shows "-0.250" and -1 shows "-1.000", which is the
                ' lowest value the Setup check accepts.
                Number = Val(VigYL1.Text)
                If Number = 0 Then
                    VigYL1.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigYL1.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigYL1.Text = VB6.Format(Number, "0.000")
                End If
                VigYL1.Text = VB6.Format(VigYL1.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigYL1, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigYL1.SelectAll()
        End If
    End Sub
    Private Sub VigYL1_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigYL1.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigYL1.Text = CStr(VigYL1.Tag)
            VigYL1.SelectAll()
        End If
    End Sub
    Private Sub VigYL1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigYL1.Leave
        Dim Number As Double
        TempText = ""
        ' -0.0005 falls in the scientific band and shows "-5.000E-04". It reads back as -0.0005
        ' and passes the Y-Min check because it is below 0.
        Number = Val(VigYL1.Text)
        If Number = 0 Then
            VigYL1.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigYL1.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigYL1.Text = VB6.Format(Number, "0.000")
        End If
        VigYL1.Text = VB6.Format(VigYL1.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigYL2_Click(sender As System.Object, e As System.EventArgs) Handles VigYL2.Click
        VigYL2.SelectAll()
    End Sub
    Private Sub VigYL2_Enter(sender As System.Object, e As System.EventArgs) Handles VigYL2.Enter
        VigYL2.Tag = VigYL2.Text
        VigYL2.SelectAll()
    End Sub
    Private Sub VigYL2_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigYL2.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            VigYL1.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            VigYL3.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            VigYU2.Focus()
        ElseIf KeyCode = 37 Then     'LEFT key
            ObjY2.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigYL2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigYL2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' A positive Y-Min such as 0.3 shows as "0.300" without any complaint here. Only
                ' SetteiButton_Click enforces the sign.
                Number = Val(VigYL2.Text)
                If Number = 0 Then
                    VigYL2.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigYL2.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigYL2.Text = VB6.Format(Number, "0.000")
                End If
                VigYL2.Text = VB6.Format(VigYL2.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigYL2, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigYL2.SelectAll()
        End If
    End Sub
    Private Sub VigYL2_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigYL2.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigYL2.Text = CStr(VigYL2.Tag)
            VigYL2.SelectAll()
        End If
    End Sub
    Private Sub VigYL2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigYL2.Leave
        Dim Number As Double
        TempText = ""
        ' Leaving decides borderline values. -1.0004 becomes "-1.000" and then passes the -1
        ' limit, while -1.0006 becomes "-1.001" and is refused.
        Number = Val(VigYL2.Text)
        If Number = 0 Then
            VigYL2.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigYL2.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigYL2.Text = VB6.Format(Number, "0.000")
        End If
        VigYL2.Text = VB6.Format(VigYL2.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigYL3_Click(sender As System.Object, e As System.EventArgs) Handles VigYL3.Click
        VigYL3.SelectAll()
    End Sub
    Private Sub VigYL3_Enter(sender As System.Object, e As System.EventArgs) Handles VigYL3.Enter
        VigYL3.Tag = VigYL3.Text
        VigYL3.SelectAll()
    End Sub
    Private Sub VigYL3_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigYL3.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            VigYL2.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            VigYL4.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            VigYU3.Focus()
        ElseIf KeyCode = 37 Then     'LEFT key
            ObjY3.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigYL3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigYL3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' An entry of "-" alone reads as 0 and shows "0.000", a Y-Min that Setup refuses.
                Number = Val(VigYL3.Text)
                If Number = 0 Then
                    VigYL3.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigYL3.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigYL3.Text = VB6.Format(Number, "0.000")
                End If
                VigYL3.Text = VB6.Format(VigYL3.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigYL3, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigYL3.SelectAll()
        End If
    End Sub
    Private Sub VigYL3_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigYL3.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigYL3.Text = CStr(VigYL3.Tag)
            VigYL3.SelectAll()
        End If
    End Sub
    Private Sub VigYL3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigYL3.Leave
        Dim Number As Double
        TempText = ""
        Number = Val(VigYL3.Text)
        If Number = 0 Then
            VigYL3.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigYL3.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigYL3.Text = VB6.Format(Number, "0.000")
        End If
        VigYL3.Text = VB6.Format(VigYL3.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigYL4_Click(sender As System.Object, e As System.EventArgs) Handles VigYL4.Click
        VigYL4.SelectAll()
    End Sub
    Private Sub VigYL4_Enter(sender As System.Object, e As System.EventArgs) Handles VigYL4.Enter
        VigYL4.Tag = VigYL4.Text
        VigYL4.SelectAll()
    End Sub
    Private Sub VigYL4_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigYL4.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            VigYL3.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            VigYL5.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            VigYU4.Focus()
        ElseIf KeyCode = 37 Then     'LEFT key
            ObjY4.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigYL4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigYL4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' Entries below -1 are formatted normally, so -2 shows "-2.000". The limit of -1
                ' is checked only when Setup is clicked.
                Number = Val(VigYL4.Text)
                If Number = 0 Then
                    VigYL4.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigYL4.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigYL4.Text = VB6.Format(Number, "0.000")
                End If
                VigYL4.Text = VB6.Format(VigYL4.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigYL4, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigYL4.SelectAll()
        End If
    End Sub
    Private Sub VigYL4_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigYL4.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigYL4.Text = CStr(VigYL4.Tag)
            VigYL4.SelectAll()
        End If
    End Sub
    Private Sub VigYL4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigYL4.Leave
        Dim Number As Double
        TempText = ""
        Number = Val(VigYL4.Text)
        If Number = 0 Then
            VigYL4.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigYL4.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigYL4.Text = VB6.Format(Number, "0.000")
        End If
        VigYL4.Text = VB6.Format(VigYL4.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigYL5_Click(sender As System.Object, e As System.EventArgs) Handles VigYL5.Click
        VigYL5.SelectAll()
    End Sub
    Private Sub VigYL5_Enter(sender As System.Object, e As System.EventArgs) Handles VigYL5.Enter
        VigYL5.Tag = VigYL5.Text
        VigYL5.SelectAll()
    End Sub
    Private Sub VigYL5_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigYL5.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            VigYL4.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            SetteiButton.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            VigYU5.Focus()
        ElseIf KeyCode = 37 Then     'LEFT key
            ' Left from the last Y-Min box returns to ObjY5, the height of the same row.
            ObjY5.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigYL5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigYL5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                Number = Val(VigYL5.Text)
                If Number = 0 Then
                    VigYL5.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigYL5.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigYL5.Text = VB6.Format(Number, "0.000")
                End If
                VigYL5.Text = VB6.Format(VigYL5.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigYL5, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigYL5.SelectAll()
        End If
    End Sub
    Private Sub VigYL5_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigYL5.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigYL5.Text = CStr(VigYL5.Tag)
            VigYL5.SelectAll()
        End If
    End Sub
    Private Sub VigYL5_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigYL5.Leave
        Dim Number As Double
        TempText = ""
        Number = Val(VigYL5.Text)
        If Number = 0 Then
            VigYL5.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigYL5.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigYL5.Text = VB6.Format(Number, "0.000")
        End If
        VigYL5.Text = VB6.Format(VigYL5.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigYU1_Click(sender As System.Object, e As System.EventArgs) Handles VigYU1.Click
        VigYU1.SelectAll()
    End Sub
    Private Sub VigYU1_Enter(sender As System.Object, e As System.EventArgs) Handles VigYU1.Enter
        VigYU1.Tag = VigYU1.Text
        VigYU1.SelectAll()
    End Sub
    Private Sub VigYU1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigYU1.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
        ElseIf KeyCode = 40 Then     'DOWN key
            VigYU2.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            ' Right goes to VigXU1 in the last column, whose Right branch is empty.
            VigXU1.Focus()
        ElseIf KeyCode = 37 Then     'LEFT key
            VigYL1.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigYU1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigYU1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' A Y-Max of 0 shows here as "0.000" and, unlike a Y-Min of 0, is accepted by
                ' SetteiButton_Click.
                Number = Val(VigYU1.Text)
                If Number = 0 Then
                    VigYU1.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigYU1.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigYU1.Text = VB6.Format(Number, "0.000")
                End If
                VigYU1.Text = VB6.Format(VigYU1.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigYU1, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigYU1.SelectAll()
        End If
    End Sub
    Private Sub VigYU1_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigYU1.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigYU1.Text = CStr(VigYU1.Tag)
            VigYU1.SelectAll()
        End If
    End Sub
    Private Sub VigYU1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigYU1.Leave
        Dim Number As Double
        TempText = ""
        ' The same rounding settles the upper edge. 1.0004 becomes "1.000" and passes the Y-Max
        ' check, while 1.0006 becomes "1.001" and fails it.
        Number = Val(VigYU1.Text)
        If Number = 0 Then
            VigYU1.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigYU1.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigYU1.Text = VB6.Format(Number, "0.000")
        End If
        VigYU1.Text = VB6.Format(VigYU1.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigYU2_Click(sender As System.Object, e As System.EventArgs) Handles VigYU2.Click
        VigYU2.SelectAll()
    End Sub
    Private Sub VigYU2_Enter(sender As System.Object, e As System.EventArgs) Handles VigYU2.Enter
        VigYU2.Tag = VigYU2.Text
        VigYU2.SelectAll()
    End Sub
    Private Sub VigYU2_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigYU2.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            VigYU1.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            VigYU3.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            VigXU2.Focus()
        ElseIf KeyCode = 37 Then     'LEFT key
            VigYL2.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigYU2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigYU2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                Number = Val(VigYU2.Text)
                If Number = 0 Then
                    VigYU2.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigYU2.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigYU2.Text = VB6.Format(Number, "0.000")
                End If
                VigYU2.Text = VB6.Format(VigYU2.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigYU2, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigYU2.SelectAll()
        End If
    End Sub
    Private Sub VigYU2_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigYU2.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigYU2.Text = CStr(VigYU2.Tag)
            VigYU2.SelectAll()
        End If
    End Sub
    Private Sub VigYU2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigYU2.Leave
        Dim Number As Double
        TempText = ""
        ' A Y-Max between 0 and 0.001, such as 0.0002, shows as "2.000E-04" and is accepted.
        Number = Val(VigYU2.Text)
        If Number = 0 Then
            VigYU2.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigYU2.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigYU2.Text = VB6.Format(Number, "0.000")
        End If
        VigYU2.Text = VB6.Format(VigYU2.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigYU3_Click(sender As System.Object, e As System.EventArgs) Handles VigYU3.Click
        VigYU3.SelectAll()
    End Sub
    Private Sub VigYU3_Enter(sender As System.Object, e As System.EventArgs) Handles VigYU3.Enter
        VigYU3.Tag = VigYU3.Text
        VigYU3.SelectAll()
    End Sub
    Private Sub VigYU3_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigYU3.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            VigYU2.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            VigYU4.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            VigXU3.Focus()
        ElseIf KeyCode = 37 Then     'LEFT key
            VigYL3.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigYU3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigYU3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                Number = Val(VigYU3.Text)
                If Number = 0 Then
                    VigYU3.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigYU3.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigYU3.Text = VB6.Format(Number, "0.000")
                End If
                VigYU3.Text = VB6.Format(VigYU3.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigYU3, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigYU3.SelectAll()
        End If
    End Sub
    Private Sub VigYU3_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigYU3.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigYU3.Text = CStr(VigYU3.Tag)
            VigYU3.SelectAll()
        End If
    End Sub
    Private Sub VigYU3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigYU3.Leave
        Dim Number As Double
        TempText = ""
        Number = Val(VigYU3.Text)
        If Number = 0 Then
            VigYU3.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigYU3.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigYU3.Text = VB6.Format(Number, "0.000")
        End If
        VigYU3.Text = VB6.Format(VigYU3.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigYU4_Click(sender As System.Object, e As System.EventArgs) Handles VigYU4.Click
        VigYU4.SelectAll()
    End Sub
    Private Sub VigYU4_Enter(sender As System.Object, e As System.EventArgs) Handles VigYU4.Enter
        VigYU4.Tag = VigYU4.Text
        VigYU4.SelectAll()
    End Sub
    Private Sub VigYU4_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigYU4.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            VigYU3.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            VigYU5.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            VigXU4.Focus()
        ElseIf KeyCode = 37 Then     'LEFT key
            VigYL4.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigYU4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigYU4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                Number = Val(VigYU4.Text)
                If Number = 0 Then
                    VigYU4.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigYU4.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigYU4.Text = VB6.Format(Number, "0.000")
                End If
                VigYU4.Text = VB6.Format(VigYU4.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigYU4, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigYU4.SelectAll()
        End If
    End Sub
    Private Sub VigYU4_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigYU4.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigYU4.Text = CStr(VigYU4.Tag)
            VigYU4.SelectAll()
        End If
    End Sub
    Private Sub VigYU4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigYU4.Leave
        Dim Number As Double
        TempText = ""
        Number = Val(VigYU4.Text)
        If Number = 0 Then
            VigYU4.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigYU4.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigYU4.Text = VB6.Format(Number, "0.000")
        End If
        VigYU4.Text = VB6.Format(VigYU4.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigYU5_Click(sender As System.Object, e As System.EventArgs) Handles VigYU5.Click
        VigYU5.SelectAll()
    End Sub
    Private Sub VigYU5_Enter(sender As System.Object, e As System.EventArgs) Handles VigYU5.Enter
        VigYU5.Tag = VigYU5.Text
        VigYU5.SelectAll()
    End Sub
    Private Sub VigYU5_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigYU5.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            VigYU4.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            ' Down from the last Y-Max box goes to SetteiButton, like the rest of row 5. Pressing
            ' Enter or Space there clicks the button.
            SetteiButton.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
            VigXU5.Focus()
        ElseIf KeyCode = 37 Then     'LEFT key
            VigYL5.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigYU5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigYU5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' A Y-Max typed as "1." reads as 1 and shows "1.000".
                Number = Val(VigYU5.Text)
                If Number = 0 Then
                    VigYU5.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigYU5.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigYU5.Text = VB6.Format(Number, "0.000")
                End If
                VigYU5.Text = VB6.Format(VigYU5.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigYU5, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigYU5.SelectAll()
        End If
    End Sub
    Private Sub VigYU5_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigYU5.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigYU5.Text = CStr(VigYU5.Tag)
            VigYU5.SelectAll()
        End If
    End Sub
    Private Sub VigYU5_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigYU5.Leave
        Dim Number As Double
        TempText = ""
        Number = Val(VigYU5.Text)
        If Number = 0 Then
            VigYU5.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigYU5.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigYU5.Text = VB6.Format(Number, "0.000")
        End If
        VigYU5.Text = VB6.Format(VigYU5.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigXU1_Click(sender As System.Object, e As System.EventArgs) Handles VigXU1.Click
        VigXU1.SelectAll()
    End Sub
    Private Sub VigXU1_Enter(sender As System.Object, e As System.EventArgs) Handles VigXU1.Enter
        VigXU1.Tag = VigXU1.Text
        VigXU1.SelectAll()
    End Sub
    ''' <summary>
    ''' VigXU is the last column, so the Right branch is empty and Right does nothing. Because it
    ''' has its own branch, Handled is not set for it.
    ''' </summary>
    Private Sub VigXU1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigXU1.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
        ElseIf KeyCode = 40 Then     'DOWN key
            ' Down walks the X-Max column. From VigXU5 it leaves the grid for SetteiButton.
            VigXU2.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
        ElseIf KeyCode = 37 Then     'LEFT key
            ' Left from X-Max returns to VigYU1, the Y-Max box of the same row.
            VigYU1.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigXU1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigXU1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' An X-Max of 0.0009 shows as "9.000E-04" and reads back as 0.0009, inside the 0
                ' to 1 range that the Setup check accepts.
                Number = Val(VigXU1.Text)
                If Number = 0 Then
                    VigXU1.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigXU1.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigXU1.Text = VB6.Format(Number, "0.000")
                End If
                VigXU1.Text = VB6.Format(VigXU1.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigXU1, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigXU1.SelectAll()
        End If
    End Sub
    Private Sub VigXU1_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigXU1.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigXU1.Text = CStr(VigXU1.Tag)
            VigXU1.SelectAll()
        End If
    End Sub
    Private Sub VigXU1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigXU1.Leave
        Dim Number As Double
        TempText = ""
        Number = Val(VigXU1.Text)
        If Number = 0 Then
            VigXU1.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigXU1.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigXU1.Text = VB6.Format(Number, "0.000")
        End If
        VigXU1.Text = VB6.Format(VigXU1.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigXU2_Click(sender As System.Object, e As System.EventArgs) Handles VigXU2.Click
        VigXU2.SelectAll()
    End Sub
    Private Sub VigXU2_Enter(sender As System.Object, e As System.EventArgs) Handles VigXU2.Enter
        VigXU2.Tag = VigXU2.Text
        VigXU2.SelectAll()
    End Sub
    Private Sub VigXU2_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigXU2.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            ' From row 2 of the X-Max column, Up returns to VigXU1. Its own Up branch is empty, so
            ' focus stops at row 1.
            VigXU1.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            VigXU3.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
        ElseIf KeyCode = 37 Then     'LEFT key
            VigYU2.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigXU2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigXU2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' An X-Max of 1 shows "1.000" and passes Setup. 1 is also the value F1VigXU keeps
                ' when no row has height 1.
                Number = Val(VigXU2.Text)
                If Number = 0 Then
                    VigXU2.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigXU2.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigXU2.Text = VB6.Format(Number, "0.000")
                End If
                VigXU2.Text = VB6.Format(VigXU2.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigXU2, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigXU2.SelectAll()
        End If
    End Sub
    Private Sub VigXU2_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigXU2.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigXU2.Text = CStr(VigXU2.Tag)
            VigXU2.SelectAll()
        End If
    End Sub
    Private Sub VigXU2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigXU2.Leave
        Dim Number As Double
        TempText = ""
        Number = Val(VigXU2.Text)
        If Number = 0 Then
            VigXU2.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigXU2.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigXU2.Text = VB6.Format(Number, "0.000")
        End If
        VigXU2.Text = VB6.Format(VigXU2.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigXU3_Click(sender As System.Object, e As System.EventArgs) Handles VigXU3.Click
        VigXU3.SelectAll()
    End Sub
    Private Sub VigXU3_Enter(sender As System.Object, e As System.EventArgs) Handles VigXU3.Enter
        VigXU3.Tag = VigXU3.Text
        VigXU3.SelectAll()
    End Sub
    Private Sub VigXU3_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigXU3.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            VigXU2.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            VigXU4.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
        ElseIf KeyCode = 37 Then     'LEFT key
            VigYU3.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigXU3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigXU3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' An X-Max above 1, such as 1.2, is shown as "1.200" here and refused only at
                ' Setup.
                Number = Val(VigXU3.Text)
                If Number = 0 Then
                    VigXU3.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigXU3.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigXU3.Text = VB6.Format(Number, "0.000")
                End If
                VigXU3.Text = VB6.Format(VigXU3.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigXU3, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigXU3.SelectAll()
        End If
    End Sub
    Private Sub VigXU3_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigXU3.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigXU3.Text = CStr(VigXU3.Tag)
            VigXU3.SelectAll()
        End If
    End Sub
    Private Sub VigXU3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigXU3.Leave
        Dim Number As Double
        TempText = ""
        Number = Val(VigXU3.Text)
        If Number = 0 Then
            VigXU3.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigXU3.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigXU3.Text = VB6.Format(Number, "0.000")
        End If
        VigXU3.Text = VB6.Format(VigXU3.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigXU4_Click(sender As System.Object, e As System.EventArgs) Handles VigXU4.Click
        VigXU4.SelectAll()
    End Sub
    Private Sub VigXU4_Enter(sender As System.Object, e As System.EventArgs) Handles VigXU4.Enter
        VigXU4.Tag = VigXU4.Text
        VigXU4.SelectAll()
    End Sub
    Private Sub VigXU4_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigXU4.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            VigXU3.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            VigXU5.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
        ElseIf KeyCode = 37 Then     'LEFT key
            VigYU4.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigXU4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigXU4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                Number = Val(VigXU4.Text)
                If Number = 0 Then
                    VigXU4.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigXU4.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigXU4.Text = VB6.Format(Number, "0.000")
                End If
                VigXU4.Text = VB6.Format(VigXU4.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigXU4, 12, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigXU4.SelectAll()
        End If
    End Sub
    Private Sub VigXU4_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigXU4.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigXU4.Text = CStr(VigXU4.Tag)
            VigXU4.SelectAll()
        End If
    End Sub
    Private Sub VigXU4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigXU4.Leave
        Dim Number As Double
        TempText = ""
        Number = Val(VigXU4.Text)
        If Number = 0 Then
            VigXU4.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigXU4.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigXU4.Text = VB6.Format(Number, "0.000")
        End If
        VigXU4.Text = VB6.Format(VigXU4.Text, "@@@@@@@@@@@@")
    End Sub
    Private Sub VigXU5_Click(sender As System.Object, e As System.EventArgs) Handles VigXU5.Click
        VigXU5.SelectAll()
    End Sub
    Private Sub VigXU5_Enter(sender As System.Object, e As System.EventArgs) Handles VigXU5.Enter
        VigXU5.Tag = VigXU5.Text
        VigXU5.SelectAll()
    End Sub
    Private Sub VigXU5_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VigXU5.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 38 Then         'UP key
            VigXU4.Focus()
        ElseIf KeyCode = 40 Then     'DOWN key
            SetteiButton.Focus()
        ElseIf KeyCode = 39 Then     'RIGHT key
        ElseIf KeyCode = 37 Then     'LEFT key
            VigYU5.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub VigXU5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VigXU5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Number As Double
        Select Case Chr(KeyAscii)
            Case vbCr 'ENTER Key
                TempText = ""
                ' A negative X-Max such as -0.1 shows "-0.100" and is refused at Setup by the
                ' lower bound of 0.
                Number = Val(VigXU5.Text)
                If Number = 0 Then
                    VigXU5.Text = VB6.Format(Number, "0.000")
                ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
                    VigXU5.Text = VB6.Format(Number, "0.000E+00")
                Else
                    VigXU5.Text = VB6.Format(Number, "0.000")
                End If
                VigXU5.Text = VB6.Format(VigXU5.Text, "@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(VigXU5, 10, Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            VigXU5.SelectAll()
        End If
    End Sub
    Private Sub VigXU5_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles VigXU5.KeyUp
        If e.KeyCode = Keys.Escape Then
            VigXU5.Text = CStr(VigXU5.Tag)
            VigXU5.SelectAll()
        End If
    End Sub
    Private Sub VigXU5_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VigXU5.Leave
        Dim Number As Double
        TempText = ""
        Number = Val(VigXU5.Text)
        If Number = 0 Then
            VigXU5.Text = VB6.Format(Number, "0.000")
        ElseIf System.Math.Abs(Number) >= 1000 Or System.Math.Abs(Number) < 0.001 Then
            VigXU5.Text = VB6.Format(Number, "0.000E+00")
        Else
            VigXU5.Text = VB6.Format(Number, "0.000")
        End If
        VigXU5.Text = VB6.Format(VigXU5.Text, "@@@@@@@@@@@@")
    End Sub
    ''' <summary>
    ''' Fills the five rows from indexes 1 to 5 of VigObjV, VigYLV, VigYUV and VigXUV. It then
    ''' disables the main window so this form behaves as modal.
    ''' </summary>
    Private Sub VigSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' VigMsg is built line by line in one of the two language blocks and then becomes the
        ' whole text of MidashiLabel1.
        Dim VigMsg As String
        Dim VigObj As Double, VigYL As Double, VigYU As Double, VigXU As Double
        ' Indexes 1 to 4 of VigDef hold the formatted texts for one row's height, Y-Min, Y-Max and
        ' X-Max, and each pass of the row loop overwrites them.
        Dim VigDef(0 To 4) As String
        Dim i As Short
        ' The help path is built from the folder of the running executable, not from the current
        ' directory.
        Dim fi As System.IO.FileInfo = New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        ' The help file is expected in an hlp folder beside the executable; nothing here checks
        ' that it exists.
        HelpProvider1.HelpNamespace = fi.Directory.FullName & "\hlp\MIVIRO.chm"
        ' With TopicId navigation, the keyword "13101" set on the next line is used as a topic
        ' number inside the .chm, so F1 on this form opens that topic.
        HelpProvider1.SetHelpNavigator(Me, Windows.Forms.HelpNavigator.TopicId)
        HelpProvider1.SetHelpKeyword(Me, "13101")
        ' The dialog opens relative to the main window's current position, 50 down and 30 right.
        Me.Top = MIVIRO.Top + 50
        Me.Left = MIVIRO.Left + 30
        ' MenuClose is made visible on every load, whatever the language.
        MenuClose.Visible = True
        ' The title has four outcomes. With RayInterFace 12 it is "Vignetting Setup" in English or
        ' the Japanese title. With any other value it is "Setup Vignetting" in English, and in
        ' another language the designer's title stays.
        If RayInterFace = 12 Then
            If Language = "ENG" Then
                Me.Text = "Vignetting Setup"
            Else
                Me.Text = "ビネッティング設定"
            End If
        End If
        ' All captions and the explanatory text depend on Language being exactly "ENG". Any other
        ' value gives the Japanese texts.
        If Language = "ENG" Then
            ' This line runs only in the English block, which is why RayInterFace values other
            ' than 12 get a new title only in English.
            If RayInterFace <> 12 Then Me.Text = "Setup Vignetting"
            MenuClose.Text = "Close"
            Help.Text = "Help"
            SetteiButton.Text = "Setup"
            CloseButton.Text = "Cancel"
            VigMsg = "Vignetting for max 5 off-axis object points can be setup. "
            VigMsg = VigMsg & vbCrLf & "Input for axial object point is ignored. "
            VigMsg = VigMsg & vbCrLf & "Object point is specified by fraction of 'Field of View' in Paraxial Setup. "
            VigMsg = VigMsg & vbCrLf & "Y-Min, Y-Max, X-Max are fractional coordinates of system aperture. "
            VigMsg = VigMsg & vbCrLf & "Y-Min should be >= -1 and < 0.0, Y-Max should be >= 0.0 and <= 1.0、X-Max should be >= 0.0 and <= 1.0 ."
            VigMsg = VigMsg & vbCrLf
            VigMsg = VigMsg & "Vignetting compresses the full aperture incident ray for SPDRAD element of Merit Function. "
            VigMsg = VigMsg & "Marginal rays for object height/angle 1.0 are referred as the rays to calculate "
            VigMsg = VigMsg & "ROBUST element as well as the on-axis marginal ray. " & vbCrLf & vbCrLf
            VigMsg = VigMsg & vbCrLf
            ' The four column headings follow the same Language test as the message.
            ObjYLabel.Text = "Frac Y-Field "
            Label1.Text = "Y-Min"
            Label2.Text = "Y-Max"
            Label3.Text = "X-Max"
        Else
            VigMsg = "最大５つの'軸外'物点に対するビネッティングを指定することができます。"
            VigMsg = VigMsg & vbCrLf & "軸上物点（物体高0.0）に対する入力指定は無視されます。"
            VigMsg = VigMsg & vbCrLf & "物体高は視野定義の比率、ビネッティングは開口定義の比率です。"
            VigMsg = VigMsg & vbCrLf & "Y-下限、Y-上限、X-上限は、入射開口半径の比率で、それぞれ"
            VigMsg = VigMsg & vbCrLf & "-1以上0.0未満、0.0以上1.0以下、0.0以上1.0以下の値です。"
            VigMsg = VigMsg & vbCrLf
            VigMsg = VigMsg & vbCrLf & "ビネッティングは、評価関数要素SPDRADの入射光開口を圧縮します。"
            VigMsg = VigMsg & vbCrLf & "また、比率物体高1.0に対するY-下限、Y-上限、X-上限光線は、"
            VigMsg = VigMsg & vbCrLf & "ROBUST要素の算定光線として、軸上周辺光線と共に使われます。"
            VigMsg = VigMsg & vbCrLf
            ObjYLabel.Text = "Y 物体高 "
            Label1.Text = "Y-下限"
            Label2.Text = "Y-上限"
            Label3.Text = "X-上限"
        End If
        ' This replaces the text the designer loaded from resources, so the shown explanation
        ' always comes from the two blocks above.
        MidashiLabel1.Text = VigMsg
        ' Each row maps to a fixed set of four boxes through Select Case. A sixth row would need
        ' new controls plus new cases here and in SetteiButton_Click.
        For i = 1 To 5
            ' The Select reads indexes 1 to 5 of the shared arrays, and index 0 is not read here.
            Select Case i
                Case 1
                    VigObj = VigObjV(1)
                    VigYL = VigYLV(1)
                    VigYU = VigYUV(1)
                    VigXU = VigXUV(1)
                Case 2
                    VigObj = VigObjV(2)
                    VigYL = VigYLV(2)
                    VigYU = VigYUV(2)
                    VigXU = VigXUV(2)
                Case 3
                    VigObj = VigObjV(3)
                    VigYL = VigYLV(3)
                    VigYU = VigYUV(3)
                    VigXU = VigXUV(3)
                Case 4
                    VigObj = VigObjV(4)
                    VigYL = VigYLV(4)
                    VigYU = VigYUV(4)
                    VigXU = VigXUV(4)
                Case 5
                    VigObj = VigObjV(5)
                    VigYL = VigYLV(5)
                    VigYU = VigYUV(5)
                    VigXU = VigXUV(5)
            End Select
            ' This uses the same zero-first and magnitude rules as the edit handlers, so values
            ' shown on opening match what Leave would produce.
            If VigObj = 0.0# Then
                VigDef(1) = VB6.Format(VigObj, "0.000")
            ElseIf System.Math.Abs(VigObj) >= 1000 Or System.Math.Abs(VigObj) < 0.001 Then
                VigDef(1) = VB6.Format(VigObj, "0.000E+00")
            Else
                VigDef(1) = VB6.Format(VigObj, "0.000")
            End If
            If VigYL = 0.0# Then
                ' A Y-Min of 0 loads as "0.000", and SetteiButton_Click refuses it until it is
                ' changed.
                VigDef(2) = VB6.Format(VigYL, "0.000")
            ElseIf System.Math.Abs(VigYL) >= 1000 Or System.Math.Abs(VigYL) < 0.001 Then
                VigDef(2) = VB6.Format(VigYL, "0.000E+00")
            Else
                ' In this branch Y-Min is shown with four decimals while the other columns get
                ' three. For example, -0.25 opens as "-0.2500" and becomes "-0.250" once the box
                ' loses focus.
                VigDef(2) = VB6.Format(VigYL, "0.0000")
            End If
            If VigYU = 0.0# Then
                VigDef(3) = VB6.Format(VigYU, "0.000")
            ElseIf System.Math.Abs(VigYU) >= 1000 Or System.Math.Abs(VigYU) < 0.001 Then
                VigDef(3) = VB6.Format(VigYU, "0.000E+00")
            Else
                VigDef(3) = VB6.Format(VigYU, "0.000")
            End If
            If VigXU = 0.0# Then
                VigDef(4) = VB6.Format(VigXU, "0.000")
            ElseIf System.Math.Abs(VigXU) >= 1000 Or System.Math.Abs(VigXU) < 0.001 Then
                VigDef(4) = VB6.Format(VigXU, "0.000E+00")
            Else
                VigDef(4) = VB6.Format(VigXU, "0.000")
            End If
            ' The second Select writes the four texts of row i. Padding happens here, not in the
            ' format branches above.
            Select Case i
                Case 1
                    ' The row 1 boxes take the texts in column order: height, Y-Min, Y-Max, X-Max.
                    ObjY1.Text = VB6.Format(VigDef(1), "@@@@@@@@@@@@")
                    VigYL1.Text = VB6.Format(VigDef(2), "@@@@@@@@@@@@")
                    VigYU1.Text = VB6.Format(VigDef(3), "@@@@@@@@@@@@")
                    VigXU1.Text = VB6.Format(VigDef(4), "@@@@@@@@@@@@")
                Case 2
                    ObjY2.Text = VB6.Format(VigDef(1), "@@@@@@@@@@@@")
                    VigYL2.Text = VB6.Format(VigDef(2), "@@@@@@@@@@@@")
                    VigYU2.Text = VB6.Format(VigDef(3), "@@@@@@@@@@@@")
                    VigXU2.Text = VB6.Format(VigDef(4), "@@@@@@@@@@@@")
                Case 3
                    ObjY3.Text = VB6.Format(VigDef(1), "@@@@@@@@@@@@")
                    VigYL3.Text = VB6.Format(VigDef(2), "@@@@@@@@@@@@")
                    VigYU3.Text = VB6.Format(VigDef(3), "@@@@@@@@@@@@")
                    VigXU3.Text = VB6.Format(VigDef(4), "@@@@@@@@@@@@")
                Case 4
                    ObjY4.Text = VB6.Format(VigDef(1), "@@@@@@@@@@@@")
                    VigYL4.Text = VB6.Format(VigDef(2), "@@@@@@@@@@@@")
                    VigYU4.Text = VB6.Format(VigDef(3), "@@@@@@@@@@@@")
                    VigXU4.Text = VB6.Format(VigDef(4), "@@@@@@@@@@@@")
                Case 5
                    ObjY5.Text = VB6.Format(VigDef(1), "@@@@@@@@@@@@")
                    VigYL5.Text = VB6.Format(VigDef(2), "@@@@@@@@@@@@")
                    VigYU5.Text = VB6.Format(VigDef(3), "@@@@@@@@@@@@")
                    VigXU5.Text = VB6.Format(VigDef(4), "@@@@@@@@@@@@")
            End Select
        Next i
        ' The main window, and the drawing window when LensDrawnFlag is 1, stay disabled until
        ' FormClosed or SetteiButton_Click enables them again. TopMost keeps this form above them
        ' meanwhile.
        MIVIRO.Enabled = False
        ' LensDrawG is touched only when LensDrawnFlag is 1, and the same test guards each place
        ' that enables it again.
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
        Me.TopMost = True
    End Sub
    ''' <summary>
    ''' Windows are enabled again only when the close reason is UserClosing. Any other close reason
    ''' leaves them as they are in this handler.
    ''' </summary>
    Private Sub VigSet_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If e.CloseReason = CloseReason.UserClosing Then
            MIVIRO.Enabled = True
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            ' Puts the grid selection back on cell (LDcol, LDrow) so that keyboard focus returns
            ' to the lens grid.
            MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
            ' Focus follows the cell change, so the lens grid, rather than another control of the
            ' main window, receives the next key.
            MIVIRO.Lens.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Reads all five rows, checks the ranges row by row, stores the rows in the shared arrays, and
    ''' then derives the full-field values F1VigYL, F1VigYU and F1VigXU.
    ''' </summary>
    Private Sub SetteiButton_Click(sender As System.Object, e As System.EventArgs) Handles SetteiButton.Click
        ' It indexes rows 1 to 5, and j runs over the rows before It in the duplicate check.
        Dim It As Short, j As Short
        ' Each local array has indexes 0 to 5. Only 1 to 5 are filled and read, matching the
        ' indexes of the shared arrays.
        Dim ObjV(5) As Double, YLV(5) As Double, YUV(5) As Double, XUV(5) As Double
        ' Nvigset is always 5. Every row is stored, including rows left at object height 0.
        Nvigset = 5
        ' The rows are read and checked in local arrays. VigObjV, VigYLV, VigYUV and VigXUV take
        ' them only once every check has passed, so a refused Setup leaves them as they were.
        For It = 1 To Nvigset
            ' Row It maps to its four boxes through this Select. Val ignores the padding spaces,
            ' so "       0.500" reads as 0.5.
            Select Case It
                Case 1
                    ' Empty text reads as 0. An empty Y-Min box therefore stores 0 and then fails
                    ' the Y-Min check below.
                    ObjV(It) = Val(ObjY1.Text)
                    YLV(It) = Val(VigYL1.Text)
                    YUV(It) = Val(VigYU1.Text)
                    XUV(It) = Val(VigXU1.Text)
                Case 2
                    ObjV(It) = Val(ObjY2.Text)
                    YLV(It) = Val(VigYL2.Text)
                    YUV(It) = Val(VigYU2.Text)
                    XUV(It) = Val(VigXU2.Text)
                Case 3
                    ObjV(It) = Val(ObjY3.Text)
                    YLV(It) = Val(VigYL3.Text)
                    YUV(It) = Val(VigYU3.Text)
                    XUV(It) = Val(VigXU3.Text)
                Case 4
                    ObjV(It) = Val(ObjY4.Text)
                    YLV(It) = Val(VigYL4.Text)
                    YUV(It) = Val(VigYU4.Text)
                    XUV(It) = Val(VigXU4.Text)
                Case 5
                    ObjV(It) = Val(ObjY5.Text)
                    YLV(It) = Val(VigYL5.Text)
                    YUV(It) = Val(VigYU5.Text)
                    XUV(It) = Val(VigXU5.Text)
            End Select
        Next It
        ' Rows at object height 0 are axial and ignored, so only off-axis heights must differ.
        For It = 2 To Nvigset
            ' For five rows this compares 10 pairs, each row against every row above it.
            For j = 1 To It - 1
                ' Heights 0.5, 0, 0.5 in rows 1 to 3 fail at It = 3, j = 1, while heights 0, 0,
                ' 0.3 pass because the zeros are skipped. The test is exact on the values read
                ' from the boxes, which already carry the three-decimal rounding of Enter and
                ' Leave.
                If ObjV(It) <> 0.0# And ObjV(It) = ObjV(j) Then
                    If Language = "ENG" Then
                        ' AppName supplies the title of the message box, and the dialog stays open
                        ' afterwards.
                        MsgBox("The same object points are specified.", , AppName)
                    Else
                        MsgBox("同じ軸外物体高が複数指定されています。", , AppName)
                    End If
                    ' Focus goes to the button, not the conflicting box, so the duplicate row is
                    ' not marked.
                    SetteiButton.Focus()
                    ' Leaving here skips the copy into the shared arrays and the F1 derivation, so
                    ' nothing from this attempt is stored.
                    Exit Sub
                End If
            Next j
        Next It
        ' The checks stop at the first failing row and value. Focus goes to SetteiButton rather
        ' than to the failing box, and the dialog stays open.
        For It = 1 To Nvigset
            ' Y-Min must satisfy -1 <= v < 0. For example, -1 and -0.2 pass, but 0 fails, so a
            ' lower limit of exactly zero is never accepted.
            If YLV(It) < -1 Or YLV(It) >= 0.0# Then
                ' Rows with height 0 are checked as well, so even an axial row needs a Y-Min below
                ' 0 before Setup succeeds.
                If Language = "ENG" Then
                    MsgBox("Y-Min should be >= -1.0 and < 0.0 .", , AppName)
                Else
                    MsgBox("Y-下限値は、-1.0以上、0.0未満の値が必要です。", , AppName)
                End If
                SetteiButton.Focus()
                Exit Sub
            End If
            ' Y-Max passes when 0 <= v <= 1. Both 0 and 1 are accepted.
            If YUV(It) < 0.0# Or YUV(It) > 1.0 Then
                ' Together with the Y-Min rule, any accepted row has Y-Max at least 0 and Y-Min
                ' below 0. Y-Max therefore always lies above Y-Min without a separate comparison.
                If Language = "ENG" Then
                    MsgBox("Y-Max should be >= 0.0 and < 1.0 .", , AppName)
                Else
                    MsgBox("Y-上限値は、0.0以上、1.0以下の値が必要です。", , AppName)
                End If
                SetteiButton.Focus()
                Exit Sub
            End If
            ' X-Max passes when 0 <= v <= 1. Both 0 and 1 are accepted.
            If XUV(It) < 0.0# Or XUV(It) > 1.0 Then
                ' X-Max has no lower counterpart among the boxes, so the X range of a row is
                ' checked by this single 0 to 1 test.
                If Language = "ENG" Then
                    MsgBox("X-Max should be >= 0.0 and <=1.0 .", , AppName)
                Else
                    MsgBox("X-上限値は、0.0以上、1.0以下の値が必要です。", , AppName)
                End If
                SetteiButton.Focus()
                Exit Sub
            End If
        Next It
        ' This loop is reached only after every row has passed the duplicate check and all three
        ' range checks.
        For It = 1 To Nvigset
            ' All four arrays are written for indexes 1 to 5 in one pass, so they stay aligned row
            ' by row.
            VigObjV(It) = ObjV(It) : VigYLV(It) = YLV(It) : VigYUV(It) = YUV(It) : VigXUV(It) = XUV(It)
        Next It
        ' These defaults describe an unvignetted full field: lower Y -1, upper Y 1, upper X 1.
        ' They stay in force whenever no row has an object height of exactly 1.
        RobustFobY = 1.0#
        ' F0VigYU is reset to 1 on every successful Setup, and nothing in this handler sets it
        ' from the rows.
        F0VigYU = 1.0#
        F1VigYL = -1
        F1VigYU = 1.0#
        F1VigXU = 1.0#
        ' The search runs over the stored arrays, so it sees the same values the checks accepted.
        For It = 1 To Nvigset
            ' This is an exact comparison. A box showing "1.000" reads back as 1 and matches, but
            ' 0.9999 does not. If several rows hold 1, the last one in the loop supplies the F1
            ' values.
            If VigObjV(It) = 1 Then
                ' If row 3 holds height 1 with -0.6, 0.8 and 0.9, then F1VigYL is -0.6, F1VigYU
                ' 0.8 and F1VigXU 0.9. A height of -1 does not match. With heights 0.3 and 0.7
                ' only, the defaults -1, 1 and 1 stay.
                F1VigYL = VigYLV(It)
                F1VigYU = VigYUV(It)
                F1VigXU = VigXUV(It)
            End If
        Next It
        ' Close runs FormClosed before it returns, and the lines below run after that.
        Me.Close()
        ' These lines run whatever the close reason was, so the main window and the drawing window
        ' are enabled even if FormClosed took no action.
        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
        ' The cursor is set back to the default arrow after the form has closed.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' This closes without reading the boxes. The arrays and the F1 values keep their previous
    ''' contents, so edits made in the dialog are dropped.
    ''' </summary>
    Private Sub CloseButton_Click(sender As System.Object, e As System.EventArgs) Handles CloseButton.Click
        ' Re-enabling the main window is left to FormClosed, and this handler itself only restores
        ' the grid selection afterwards.
        Me.Close()
        ' The grid cell is selected again after Close. FormClosed already does this when the
        ' reason is UserClosing.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
        MIVIRO.Lens.Focus()
    End Sub
    ''' <summary>
    ''' Same behaviour as CloseButton: nothing is stored, and focus goes back to the lens grid.
    ''' </summary>
    Private Sub MenuClose_Click(sender As System.Object, e As System.EventArgs) Handles MenuClose.Click
        Me.Close()
        ' The cell comes from LDcol and LDrow as they stand after Close, and this handler does not
        ' change them.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
        MIVIRO.Lens.Focus()
    End Sub
    Private Sub Help_Click(sender As System.Object, e As System.EventArgs) Handles Help.Click
        ' 112 is the Windows virtual-key code for F1, and Load set HelpProvider1 to answer F1 on
        ' this form with topic 13101. The two calls differ only in their third argument, 0 here
        ' and 2 on the next line.
        Win7IntFace.KeybdEvent(112, 0, 0, 0)
        Win7IntFace.KeybdEvent(112, 0, 2, 0)
    End Sub
End Class
