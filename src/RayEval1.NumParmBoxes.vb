' Keeps the form's numeric text boxes in one display style: each value is read with Val and
' rewritten with six decimals, in scientific notation when its magnitude is 100000 or more or
' below 0.00001, then right-aligned in a 16-character field. Num2Box, Num3Box, Parm1Box and
' Parm2Box share one edit cycle. Entering a box saves its text in Tag and selects it, and
' keystrokes are passed to InpFloat. A carriage return or leaving the box commits the formatted
' value, and Escape puts back the text saved in Tag. Arrow keys move focus between these boxes and
' nearby controls, with the targets for Num2Box and Num3Box chosen by the RayInterFace value,
' while Arg3Box only gets the commit-on-leave formatting.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Globalization
Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Normalises Arg3Box when focus leaves it; for example "12.5abc" gives Val 12.5, which formats
    ''' as "12.500000" (9 characters) and is then padded on the left with 7 spaces to fill the 16
    ''' placeholders.
    ''' </summary>
    Private Sub Arg3Box_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Arg3Box.Leave
        Dim Temp1 As Double

        TempText = ""
        Temp1 = Val(Arg3Box.Text)
        ' Zero needs its own branch because it is also below 0.00001, so without this test an
        ' empty or non-numeric entry would show as 0.000000E+00 instead of 0.000000.
        If Temp1 = 0 Then
            Arg3Box.Text = Temp1.ToString("0.000000", CultureInfo.InvariantCulture)
        ElseIf Math.Abs(Temp1) >= 100000 Or Math.Abs(Temp1) < 0.00001 Then
            ' Invariant culture always writes a period as the decimal separator, which is the only
            ' separator Val reads, so the text keeps its value if the box is committed again.
            Arg3Box.Text = Temp1.ToString("0.000000E+00", CultureInfo.InvariantCulture)
        Else
            Arg3Box.Text = Temp1.ToString("#####0.000000", CultureInfo.InvariantCulture)
        End If
        ' Each @ placeholder takes one character from the right of the text, so shorter results
        ' get leading spaces and the values line up right-aligned in the box.
        Arg3Box.Text = VB6.Format(Arg3Box.Text, "@@@@@@@@@@@@@@@@")
    End Sub

	Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
		Me.Close()

	End Sub
    Public Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
        Win7IntFace.KeybdEvent(112, 0, 0, 0)
        Win7IntFace.KeybdEvent(112, 0, 2, 0)

    End Sub
    ''' <summary>
    ''' The menu item closes the form the same way as CloseButton.
    ''' </summary>
    Public Sub MenuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuClose.Click
        Me.Close()
    End Sub

	Private Sub Num2Box_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Num2Box.Click
		Num2Box.SelectAll()
	End Sub

	Private Sub Num2Box_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Num2Box.Enter
		' The Tag snapshot is what Escape in Num2Box_KeyUp restores, so it is taken each time
		' focus arrives and before any edit or commit.
		Num2Box.Tag = Num2Box.Text
		Num2Box.SelectAll()
	End Sub

    ''' <summary>
    ''' Only arrow keys move focus, and only when RayInterFace is 4, 6, 61 or 7; for any other
    ''' RayInterFace value the arrows leave focus in this box.
    ''' </summary>
    Private Sub Num2Box_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Num2Box.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Down Then
            If RayInterFace = 4 Then
                OptionButton.Item(1).Focus()
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
                ' Down goes to whichever of option buttons 0 to 4 is checked, tested in index
                ' order; if none is checked, focus does not move.
                If OptionButton.Item(0).Checked = True Then
                    OptionButton.Item(0).Focus()
                ElseIf OptionButton.Item(1).Checked = True Then
                    OptionButton.Item(1).Focus()
                ElseIf OptionButton.Item(2).Checked = True Then
                    OptionButton.Item(2).Focus()
                ElseIf OptionButton.Item(3).Checked = True Then
                    OptionButton.Item(3).Focus()
                ElseIf OptionButton.Item(4).Checked = True Then
                    OptionButton.Item(4).Focus()
                End If
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            If RayInterFace = 4 Then
                Parm1Box.Focus()
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
                Parm1Box.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            If RayInterFace = 4 Then
                SPDwaveNbrBox.Focus()
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
                SPDwaveNbrBox.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            If RayInterFace = 4 Then
                Num3Box.Focus()
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
                Num3Box.Focus()
            End If
        Else
            eventArgs.Handled = True
        End If


	End Sub

    ''' <summary>
    ''' A carriage return commits the box, and every other character, including backspace and tab,
    ''' goes to InpFloat with 16 and a last argument of 0.
    ''' </summary>
    Private Sub Num2Box_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Num2Box.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Response As String
        Dim KeyString As String
        Dim BSKeyString As String = Chr(8)
        Dim CRKeyString As String = Chr(13)
        Dim TBKeyString As String = Chr(9)


        KeyString = Chr(KeyAscii)
        If KeyString = CRKeyString Then
            TempText = ""
            Dim tempValue As Double
            tempValue = Val(Num2Box.Text)
            If tempValue = 0 Then
                Num2Box.Text = VB6.Format(tempValue, "0.000000")
            ElseIf Math.Abs(tempValue) >= 100000 Or Math.Abs(tempValue) < 0.00001 Then
                Num2Box.Text = VB6.Format(tempValue, "0.000000E+00")
            Else
                Num2Box.Text = VB6.Format(tempValue, "#####0.000000")
            End If
            Num2Box.Text = VB6.Format(Num2Box.Text, "@@@@@@@@@@@@@@@@")
            ' Each commit of Num2Box by carriage return also resets Num3Box to 0.000000 in the
            ' same 16-character padded form, so Num3Box starts from zero after a new Num2Box
            ' value; leaving Num2Box does not do this.
            Num3Box.Text = VB6.Format("0.000000", "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            Call InpFloat(Num2Box, 16, KeyString, 0)
            KeyAscii = 0
        End If

        ' Both branches set KeyAscii to 0, so Handled is set for every key and the TextBox never
        ' inserts the typed character itself; any change to the text comes from the code called
        ' above.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            Num2Box.SelectAll()
        End If

    End Sub

	Private Sub Num2Box_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Num2Box.KeyUp
		If e.KeyCode = Keys.Escape Then
			' Escape undoes all edits and commits made since focus last entered the box by
			' restoring the text that Num2Box_Enter stored in Tag.
			Num2Box.Text = CType(Num2Box.Tag, String)
			Num2Box.SelectAll()
		End If
	End Sub

    ''' <summary>
    ''' Same formatting as the carriage-return commit, but written with the invariant-culture
    ''' ToString, and Num3Box is left unchanged.
    ''' </summary>
    Private Sub Num2Box_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Num2Box.Leave
        Dim Temp1 As Double

        Temp1 = Val(Num2Box.Text)
        TempText = ""
        If Temp1 = 0 Then
            Num2Box.Text = Temp1.ToString("0.000000", CultureInfo.InvariantCulture)
        ElseIf Math.Abs(Temp1) >= 100000 Or Math.Abs(Temp1) < 0.00001 Then
            Num2Box.Text = Temp1.ToString("0.000000E+00", CultureInfo.InvariantCulture)
        Else
            Num2Box.Text = Temp1.ToString("#####0.000000", CultureInfo.InvariantCulture)
        End If
        Num2Box.Text = VB6.Format(Num2Box.Text, "@@@@@@@@@@@@@@@@")

    End Sub

	Private Sub Num3Box_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Num3Box.Click
		Num3Box.SelectAll()
	End Sub

	Private Sub Num3Box_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Num3Box.Enter
		Num3Box.Tag = Num3Box.Text
		Num3Box.SelectAll()
	End Sub

    ''' <summary>
    ''' Num3Box has no Right target. Down leads to option button 1 when RayInterFace is 4 and to
    ''' Arg3Box for 6, 61 or 7, and Up returns to Parm1Box.
    ''' </summary>
    Private Sub Num3Box_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Num3Box.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        If KeyCode = System.Windows.Forms.Keys.Down Then
            If RayInterFace = 4 Then
                OptionButton.Item(1).Focus()
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
                Arg3Box.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            If RayInterFace = 4 Or RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
                Parm1Box.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            If RayInterFace = 4 Or RayInterFace = 6 Or RayInterFace = 61 Or RayInterFace = 7 Then
                Num2Box.Focus()
            End If
        Else
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Follows the same commit-or-pass-on pattern as Num2Box_KeyPress but changes no other box when
    ''' committed.
    ''' </summary>
    Private Sub Num3Box_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Num3Box.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Response As String
        Dim KeyString As String
        Dim BSKeyString As String = Chr(8)
        Dim CRKeyString As String = Chr(13)
        Dim TBKeyString As String = Chr(9)


        KeyString = Chr(KeyAscii)
        If KeyString = CRKeyString Then
            TempText = ""
            Dim tempValue As Double
            tempValue = Val(Num3Box.Text)
            If tempValue = 0 Then
                Num3Box.Text = VB6.Format(tempValue, "0.000000")
            ElseIf Math.Abs(tempValue) >= 100000 Or Math.Abs(tempValue) < 0.00001 Then
                Num3Box.Text = VB6.Format(tempValue, "0.000000E+00")
            Else
                Num3Box.Text = VB6.Format(tempValue, "#####0.000000")
            End If
            Num3Box.Text = VB6.Format(Num3Box.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            ' Like Num2Box, Num3Box passes 0 as the last InpFloat argument, while the Parm boxes
            ' pass 1.
            Call InpFloat(Num3Box, 16, KeyString, 0)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            Num3Box.SelectAll()
        End If

    End Sub

	Private Sub Num3Box_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Num3Box.KeyUp
		If e.KeyCode = Keys.Escape Then
			' Restores the text that Num3Box_Enter saved, undoing edits and any commit made since
			' focus arrived.
			Num3Box.Text = CType(Num3Box.Tag, String)
			Num3Box.SelectAll()
		End If
	End Sub

    ''' <summary>
    ''' Val reads the text before any reformatting, so the final text depends only on that value and
    ''' the branches below.
    ''' </summary>
    Private Sub Num3Box_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Num3Box.Leave
        Dim Temp1 As Double

        Temp1 = Val(Num3Box.Text)
        TempText = ""
        Num3Box.Text = VB6.Format(Num3Box.Text, "@@@@@")
        If Temp1 = 0 Then
            Num3Box.Text = Temp1.ToString("0.000000", CultureInfo.InvariantCulture)
        ElseIf Math.Abs(Temp1) >= 100000 Or Math.Abs(Temp1) < 0.00001 Then
            Num3Box.Text = Temp1.ToString("0.000000E+00", CultureInfo.InvariantCulture)
        Else
            ' For example -0.5 gives -0.500000: the # placeholders drop unused leading digits, but
            ' the 0 before the point keeps one digit and the sign is kept.
            Num3Box.Text = Temp1.ToString("#####0.000000", CultureInfo.InvariantCulture)
        End If
        Num3Box.Text = VB6.Format(Num3Box.Text, "@@@@@@@@@@@@@@@@")
    End Sub

	Private Sub Parm1Box_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Parm1Box.Click
		Parm1Box.SelectAll()
	End Sub

	Private Sub Parm1Box_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Parm1Box.Enter
		Parm1Box.Tag = Parm1Box.Text
		Parm1Box.SelectAll()
	End Sub

    ''' <summary>
    ''' Parm boxes move focus the same way whatever RayInterFace holds: Up goes to RayObjY, Down to
    ''' SPDwaveNbrBox, and Right to Parm2Box.
    ''' </summary>
    Private Sub Parm1Box_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Parm1Box.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            RayObjY.Focus()

        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            Parm2Box.Focus()

        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            SPDwaveNbrBox.Focus()

        Else
            eventArgs.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' A carriage return commits the value, and every other character goes to InpFloat with a last
    ''' argument of 1, where the Num boxes pass 0.
    ''' </summary>
    Private Sub Parm1Box_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Parm1Box.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Response As String
        Dim Value As Double
        Dim KeyString As String
        Dim CRKeyString As String = Chr(13)


        KeyString = Chr(KeyAscii)
        If KeyString = CRKeyString Then
            TempText = ""
            Value = Val(Parm1Box.Text)
            If Value = 0 Then
                Parm1Box.Text = VB6.Format(Value, "0.000000")
            ElseIf Math.Abs(Value) >= 100000 Or Math.Abs(Value) < 0.00001 Then
                Parm1Box.Text = VB6.Format(Value, "0.000000E+00")
            Else
                Parm1Box.Text = VB6.Format(Value, "#####0.000000")
            End If
            Parm1Box.Text = VB6.Format(Parm1Box.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            Call InpFloat(Parm1Box, 16, KeyString, 1)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            Parm1Box.SelectAll()
        End If

    End Sub

	Private Sub Parm1Box_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Parm1Box.KeyUp
		If e.KeyCode = Keys.Escape Then
			' Restores the text saved by Parm1Box_Enter, so Escape also undoes a carriage-return
			' commit made in the same visit.
			Parm1Box.Text = CType(Parm1Box.Tag, String)
			Parm1Box.SelectAll()
		End If
	End Sub

    ''' <summary>
    ''' Also runs when focus moves away with an arrow key from Parm1Box_KeyDown, so values reached
    ''' by keyboard navigation are committed as well.
    ''' </summary>
    Private Sub Parm1Box_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Parm1Box.Leave
        Dim Temp1 As Double

        TempText = ""
        Temp1 = Val(Parm1Box.Text)
        If Temp1 = 0 Then
            Parm1Box.Text = Temp1.ToString("0.000000", CultureInfo.InvariantCulture)
        ElseIf Math.Abs(Temp1) >= 100000 Or Math.Abs(Temp1) < 0.00001 Then
            Parm1Box.Text = Temp1.ToString("0.000000E+00", CultureInfo.InvariantCulture)
        Else
            Parm1Box.Text = Temp1.ToString("#####0.000000", CultureInfo.InvariantCulture)
        End If
        Parm1Box.Text = VB6.Format(Parm1Box.Text, "@@@@@@@@@@@@@@@@")

    End Sub

	Private Sub Parm2Box_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Parm2Box.Click
		Parm2Box.SelectAll()
	End Sub

	Private Sub Parm2Box_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Parm2Box.Enter
		Parm2Box.Tag = Parm2Box.Text
		Parm2Box.SelectAll()
	End Sub

    ''' <summary>
    ''' Mirrors Parm1Box_KeyDown, with Left leading back to Parm1Box in place of Right.
    ''' </summary>
    Private Sub Parm2Box_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Parm2Box.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            RayObjY.Focus()

        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            Parm1Box.Focus()

        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            SPDwaveNbrBox.Focus()

        Else
            eventArgs.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' Same commit-or-pass-on handling as Parm1Box_KeyPress, including the last InpFloat argument
    ''' of 1.
    ''' </summary>
    Private Sub Parm2Box_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Parm2Box.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Response As String
        Dim Value As Double
        Dim KeyString As String
        Dim CRKeyString As String = Chr(13)

        KeyString = Chr(KeyAscii)
        If KeyString = CRKeyString Then
            TempText = ""
            Value = Val(Parm2Box.Text)
            If Value = 0 Then
                Parm2Box.Text = VB6.Format(Value, "0.000000")
            ElseIf Math.Abs(Value) >= 100000 Or Math.Abs(Value) < 0.00001 Then
                Parm2Box.Text = VB6.Format(Value, "0.000000E+00")
            Else
                Parm2Box.Text = VB6.Format(Value, "#####0.000000")
            End If
            Parm2Box.Text = VB6.Format(Parm2Box.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            Call InpFloat(Parm2Box, 16, KeyString, 1)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            Parm2Box.SelectAll()
        End If

    End Sub

	Private Sub Parm2Box_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Parm2Box.KeyUp
		If e.KeyCode = Keys.Escape Then
			' Brings back the text saved in Tag when focus entered Parm2Box.
			Parm2Box.Text = CType(Parm2Box.Tag, String)
			Parm2Box.SelectAll()
		End If
	End Sub

    ''' <summary>
    ''' Text that Val cannot read as a number, such as "abc", gives 0 and is shown as 0.000000
    ''' padded to 16 characters.
    ''' </summary>
    Private Sub Parm2Box_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Parm2Box.Leave
        Dim Temp1 As Double

        TempText = ""
        Temp1 = Val(Parm2Box.Text)
        If Temp1 = 0 Then
            Parm2Box.Text = Temp1.ToString("0.000000", CultureInfo.InvariantCulture)
        ElseIf Math.Abs(Temp1) >= 100000 Or Math.Abs(Temp1) < 0.00001 Then
            Parm2Box.Text = Temp1.ToString("0.000000E+00", CultureInfo.InvariantCulture)
        Else
            Parm2Box.Text = Temp1.ToString("#####0.000000", CultureInfo.InvariantCulture)
        End If
        Parm2Box.Text = VB6.Format(Parm2Box.Text, "@@@@@@@@@@@@@@@@")


    End Sub

End Class
