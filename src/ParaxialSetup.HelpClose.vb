' Applies an edited working f-number once the field loses focus, and lets the arrow keys move
' focus between the help and close buttons. The leave handler acts only when TempText is
' non-empty, then clears it, stores the value in tempFNBY, selects aperture spec 4, reformats the
' text and calls ApertSet.
Option Strict Off
Option Explicit On
#Region "Imports"
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
#End Region

Partial Friend Class ParaxialSetup
	Inherits System.Windows.Forms.Form

	Private Sub WorkFnbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WorkFnbr.Leave
		If TempText <> "" Then
			TempText = ""
			' Values from -0.5 up to 0.5, including blank text, keep the previous tempFNBY; values
			' below -0.5 are made positive, so -2 becomes 2.
			Select Case Val(WorkFnbr.Text)
				Case Is < -0.5 : tempFNBY = Math.Abs(Val(WorkFnbr.Text))
				Case Is < 0.0# : tempFNBY = tempFNBY
				Case 0.0# : tempFNBY = tempFNBY
				Case Is < 0.5 : tempFNBY = tempFNBY
				Case Is >= 0.5 : tempFNBY = Val(WorkFnbr.Text)
			End Select
			
			tempSysApertureSpec = 4
			Mk1.Text = ""
			MK2.Text = ""
			MK3.Text = ""
			MK4.Text = "*"
			' Magnitudes of 100000 or more, or below 0.00001, use scientific notation; 2 shows as
			' 2.000000.
			If Math.Abs(tempFNBY) >= 100000.0# Or Math.Abs(tempFNBY) < 0.00001 Then
				WorkFnbr.Text = VB6.Format(tempFNBY, "0.000000E+00")
			Else
				WorkFnbr.Text = VB6.Format(tempFNBY, "#####0.000000")
			End If
			
			' Pads the text on the left to 16 characters.
			WorkFnbr.Text = VB6.Format(WorkFnbr.Text, "@@@@@@@@@@@@@@@@")
			ApertSet()
		End If
	End Sub
	Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpButton.Click
		' Sends an F1 press and then its release.
		Call KeybdEvent(VK_F1, 0, 0, 0)
		Call KeybdEvent(VK_F1, 0, KEYEVENTF_KEYUP, 0) 'Release F1 key
	End Sub
	
	Private Sub HelpButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles HelpButton.KeyDown
		Dim KeyCode As Short = e.KeyCode
		Dim Shift As Short = e.KeyData \ &H10000
		'Left arrow key leads to Close Button
		If KeyCode = System.Windows.Forms.Keys.Left Then ParaCloseButton.Focus()
	End Sub
	
	Private Sub ParaCloseButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ParaCloseButton.KeyDown
		Dim KeyCode As Short = e.KeyCode
		Dim Shift As Short = e.KeyData \ &H10000
		'Right arrow key leads to Help Button
		If KeyCode = System.Windows.Forms.Keys.Right Then HelpButton.Focus()
	End Sub
End Class
