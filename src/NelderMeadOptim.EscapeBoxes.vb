' Gives three numeric text boxes a shared edit cycle. Enter handlers save the current text in Tag,
' and KeyPress sends typed characters to InpFloat and reformats the value when Enter is pressed.
' Escape puts back the text saved in Tag, and Leave reformats the value again. Reformatting parses
' with Val, chooses six-decimal fixed or scientific notation by magnitude, then right-aligns the
' result in 16 characters. Up and Down arrows move focus between neighbouring controls.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class NelderMeadOptim
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Every key ends up consumed. A carriage return commits and reformats the value, and any other
	''' character goes to InpFloat with a width of 16. KeyAscii is then set to zero either way, so
	''' the TextBox never inserts the key itself.
	''' </summary>
	Private Sub EscHscaleBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EscHscaleBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim s2 As Double
		Dim KeyString As String
		KeyString = Chr(KeyAscii)
		If KeyString = vbCr Then
			TempText = ""
			s2 = Val(EscHscaleBox.Text)
			' Zero is tested first so it is not caught by the below-0.00001 test and shown in
			' scientific form. For example, 0 gives 0.000000, 0.5 gives 0.500000, 123456 gives
			' 1.234560E+05 and 0.000002 gives 2.000000E-06.
			If s2 = 0 Then
				EscHscaleBox.Text = VB6.Format(s2, "0.000000")
			ElseIf (Math.Abs(s2) >= 100000) Or (Math.Abs(s2) < 0.00001) Then 
				EscHscaleBox.Text = VB6.Format(s2, "0.000000E+00")
			Else
				EscHscaleBox.Text = VB6.Format(s2, "0.000000")
			End If
			' Each "@" placeholder takes one character, and text shorter than the mask is padded
			' with spaces on the left, so the value is right-aligned in a 16-character field.
			EscHscaleBox.Text = VB6.Format(EscHscaleBox.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else
			InpFloat(EscHscaleBox, 16, KeyString, 0)
			KeyAscii = 0
		End If
		' Setting KeyChar to Chr(0) and Handled to True discards the key. SelectAll highlights the
		' whole field, so the next typed character replaces it rather than being appended.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			EscHscaleBox.SelectAll()
		End If
	End Sub
	Private Sub EscHscaleBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EscHscaleBox.KeyUp
		' KeyUp is used so the restore happens after the key is released. It puts back the text
		' stored in Tag, undoing every edit made since the box was entered.
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			EscHscaleBox.Text = EscHscaleBox.Tag
			EscHscaleBox.SelectAll()
		End If
	End Sub
	''' <summary>
	''' This repeats the carriage-return formatting, so the value is normalised even when focus
	''' leaves without Enter being pressed. Val reads only the leading numeric part, so empty or
	''' non-numeric text becomes 0.000000.
	''' </summary>
	Private Sub EscHscaleBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EscHscaleBox.Leave
		TempText = ""
		Dim s2 As Double
		s2 = Val(EscHscaleBox.Text)
		If s2 = 0 Then
			EscHscaleBox.Text = VB6.Format(s2, "0.000000")
		ElseIf (Math.Abs(s2) >= 100000) Or (Math.Abs(s2) < 0.00001) Then 
			EscHscaleBox.Text = VB6.Format(s2, "0.000000E+00")
		Else
			EscHscaleBox.Text = VB6.Format(s2, "0.000000")
		End If
		EscHscaleBox.Text = VB6.Format(EscHscaleBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	''' <summary>
	''' This snapshot of the text on entry is what Escape in KeyUp restores.
	''' </summary>
	Private Sub EscapeWsBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EscapeWsBox.Enter
		EscapeWsBox.Tag = EscapeWsBox.Text
		EscapeWsBox.SelectAll()
	End Sub
	Private Sub EscapeWsBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EscapeWsBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim s2 As Double
		Dim KeyString As String
		KeyString = Chr(KeyAscii)
		If KeyString = vbCr Then
			TempText = ""
			s2 = Val(EscapeWsBox.Text)
			If s2 = 0 Then
				EscapeWsBox.Text = VB6.Format(s2, "0.000000")
			ElseIf (Math.Abs(s2) >= 100000) Or (Math.Abs(s2) < 0.00001) Then 
				EscapeWsBox.Text = VB6.Format(s2, "0.000000E+00")
			Else
				EscapeWsBox.Text = VB6.Format(s2, "0.000000")
			End If
			EscapeWsBox.Text = VB6.Format(EscapeWsBox.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else
			InpFloat(EscapeWsBox, 16, KeyString, 0)
			KeyAscii = 0
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			EscapeWsBox.SelectAll()
		End If
	End Sub
	Private Sub EscapeWsBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EscapeWsBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			EscapeWsBox.Text = EscapeWsBox.Tag
			EscapeWsBox.SelectAll()
		End If
	End Sub
	Private Sub EscapeWsBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EscapeWsBox.Leave
		TempText = ""
		Dim s2 As Double
		s2 = Val(EscapeWsBox.Text)
		If s2 = 0 Then
			EscapeWsBox.Text = VB6.Format(s2, "0.000000")
		ElseIf (Math.Abs(s2) >= 100000) Or (Math.Abs(s2) < 0.00001) Then 
			EscapeWsBox.Text = VB6.Format(s2, "0.000000E+00")
		Else
			EscapeWsBox.Text = VB6.Format(s2, "0.000000")
		End If
		EscapeWsBox.Text = VB6.Format(EscapeWsBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	''' <summary>
	''' This saves the entry text for the Escape restore in EscapeDtTBox_KeyUp.
	''' </summary>
	Private Sub EscapeDtTBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EscapeDtTBox.Enter
		EscapeDtTBox.Tag = EscapeDtTBox.Text
		EscapeDtTBox.SelectAll()
	End Sub
	Private Sub EscapeDtTBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EscapeDtTBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim s2 As Double
		Dim KeyString As String
		KeyString = Chr(KeyAscii)
		If KeyString = vbCr Then
			TempText = ""
			s2 = Val(EscapeDtTBox.Text)
			If s2 = 0 Then
				EscapeDtTBox.Text = VB6.Format(s2, "0.000000")
			ElseIf (Math.Abs(s2) >= 100000) Or (Math.Abs(s2) < 0.00001) Then 
				EscapeDtTBox.Text = VB6.Format(s2, "0.000000E+00")
			Else
				EscapeDtTBox.Text = VB6.Format(s2, "0.000000")
			End If
			EscapeDtTBox.Text = VB6.Format(EscapeDtTBox.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else
			InpFloat(EscapeDtTBox, 16, KeyString, 0)
			KeyAscii = 0
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			EscapeDtTBox.SelectAll()
		End If
	End Sub
	Private Sub EscapeDtTBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EscapeDtTBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			EscapeDtTBox.Text = EscapeDtTBox.Tag
			EscapeDtTBox.SelectAll()
		End If
	End Sub
	Private Sub EscapeDtTBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EscapeDtTBox.Leave
		TempText = ""
		Dim s2 As Double
		s2 = Val(EscapeDtTBox.Text)
		If s2 = 0 Then
			EscapeDtTBox.Text = VB6.Format(s2, "0.000000")
		ElseIf (Math.Abs(s2) >= 100000) Or (Math.Abs(s2) < 0.00001) Then 
			EscapeDtTBox.Text = VB6.Format(s2, "0.000000E+00")
		Else
			EscapeDtTBox.Text = VB6.Format(s2, "0.000000")
		End If
		EscapeDtTBox.Text = VB6.Format(EscapeDtTBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	''' <summary>
	''' Selecting all on click lets a new value be typed over the old one without first clearing it.
	''' </summary>
	Private Sub EscapeDtTBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscapeDtTBox.Click
		EscapeDtTBox.SelectAll()
	End Sub
	Private Sub EscapeWsBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscapeWsBox.Click
		EscapeWsBox.SelectAll()
	End Sub
	''' <summary>
	''' Up moves focus back to EscWscaleBox and Down moves it on to NMexeButton. Every other key is
	''' marked Handled here, while character input still arrives through KeyPress.
	''' </summary>
	Private Sub EscapeDtTBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EscapeDtTBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If (KeyCode = System.Windows.Forms.Keys.Up) Then
			Call EscWscaleBox.Focus()
		ElseIf (KeyCode = System.Windows.Forms.Keys.Down) Then 
			Call NMexeButton.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Up moves to EscHscaleBox and Down to EscWscaleBox. Together with the EscapeDtTBox handler,
	''' this gives the arrow order EscHscaleBox, EscapeWsBox, EscWscaleBox, EscapeDtTBox,
	''' NMexeButton.
	''' </summary>
	Private Sub EscapeWsBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EscapeWsBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If (KeyCode = System.Windows.Forms.Keys.Up) Then
			Call EscHscaleBox.Focus()
		ElseIf (KeyCode = System.Windows.Forms.Keys.Down) Then 
			Call EscWscaleBox.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
End Class
