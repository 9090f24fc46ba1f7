' Handles keyboard and focus for the operand weight text box. On entry the current text is saved
' in the box's Tag so that Escape can restore it. Enter or leaving the box parses the text with
' Val and rewrites it as a fixed or scientific number, right-aligned to 16 characters. All other
' typed characters are passed to InpFloat instead of being inserted by the text box itself. Up and
' Down arrows move focus to the neighbouring target box and the Add button.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.DateTime

Partial Friend Class Operands
	Inherits System.Windows.Forms.Form

	Private Sub OpeWeightBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpeWeightBox.Click

        OpeWeightBox.SelectAll()

	End Sub

    Private Sub OpeWeightBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpeWeightBox.Enter

        ' Tag holds the text as it was on entry, and the Escape handler in KeyUp restores it.
        OpeWeightBox.Tag = OpeWeightBox.Text
        OpeWeightBox.SelectAll()

    End Sub

    Private Sub OpeWeightBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OpeWeightBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        ' Up and Down move focus; every other key is marked handled here, so editing is left to
        ' KeyPress.
        If KeyCode = System.Windows.Forms.Keys.Up Then
           OpeTargetBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            AddButton.Focus()
        Else

            eventArgs.Handled = True
        End If

    End Sub

	Private Sub OpeWeightBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OpeWeightBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        
        Dim temp As String = VB.Chr(KeyAscii)
        Dim temp2 As String = VB.Chr(13)
        ' Enter commits the value. Val turns non-numeric text into 0, so the box always ends up
        ' holding a number.
        If temp = temp2 Then
            TempText = ""
            Dim OK As Double = Val(OpeWeightBox.Text)
            If OK = 0 Then
                OpeWeightBox.Text = VB6.Format(OK, "0.000000")
            ElseIf Math.Abs(OK) >= 100000.0# Or Math.Abs(OK) < 0.00001 Then
                OpeWeightBox.Text = VB6.Format(OK, "0.000000E+00")
            Else
                OpeWeightBox.Text = VB6.Format(OK, "0.000000")
            End If
            ' Sixteen @ placeholders right-justify the formatted number in a 16-character field,
            ' padding on the left with spaces.
            OpeWeightBox.Text = VB6.Format(OpeWeightBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            ' The typed character is passed to InpFloat with a width of 16. KeyAscii is then
            ' zeroed so the text box does not insert the character a second time.
            InpFloat(OpeWeightBox, 16, temp, 0)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = VB.Chr(KeyAscii)
        ' A zeroed key marks the event handled and reselects the text, so the next keystroke
        ' replaces the whole entry.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            OpeWeightBox.SelectAll()
        End If

    End Sub

    Private Sub OpeWeightBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles OpeWeightBox.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            OpeWeightBox.Text = OpeWeightBox.Tag
            OpeWeightBox.SelectAll()
        End If
    End Sub

	Private Sub OpeWeightBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OpeWeightBox.Leave
        ' Applies the same normalisation as Enter in KeyPress, so a value is formatted even when
        ' the user tabs or clicks away without pressing Enter.
        TempText = ""
        Dim OK As Double = Val(OpeWeightBox.Text)
        If OK = 0 Then
            OpeWeightBox.Text = VB6.Format(OK, "0.000000")
        ElseIf Math.Abs(OK) >= 100000.0# Or Math.Abs(OK) < 0.00001 Then
            OpeWeightBox.Text = VB6.Format(OK, "0.000000E+00")
        Else
            OpeWeightBox.Text = VB6.Format(OK, "0.000000")
        End If

        OpeWeightBox.Text = VB6.Format(OpeWeightBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

	Private Sub MnuTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuTemplate.Click
		TemplateOperand()
	End Sub
End Class
