' A dialog for editing rows of drawn-ray settings. Each row holds an object Y and X value, a lower
' and upper reference value and a ray count, kept in the control arrays DrawObjY, DrawObjX,
' DrawRefL, DrawRefU and DrawRaysNbr, with the row count in DrawObjNbr. Load disables the main
' form, sets the captions for the language, shows DrawObjNbrV and passes it to DrawRaysCondOpen,
' and pressing Enter in DrawObjNbr passes a clamped count to DrawRaysCondUpdate. Each box saves
' its text in Tag on entry, restores it on Escape, routes typed keys to InpInt or InpFloat, and
' reformats on Enter or Leave. Within this form, only UpdateButton copies the boxes into the
' global Draw* arrays, and only after a field-angle check.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports CheckDrive
Imports Microsoft.VisualBasic.Compatibility
Friend Class LensDrawCondition
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Closes without copying any box into the Draw* arrays, and FormClosed re-enables the main
	''' form again after this.
	''' </summary>
	Public Sub Close_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Close_Renamed.Click
		MIVIRO.Enabled = True
		Me.Close()
	End Sub
	
	''' <summary>
	''' Does the same as Close_Renamed_Click, so cancelling leaves the Draw* globals as this form
	''' found them.
	''' </summary>
	Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
		MIVIRO.Enabled = True
		Me.Close()
	End Sub
	
	''' <summary>
	''' Up moves to the Setup button and Left to the first ray-count box. Other keys are not marked
	''' handled, so the button still gets them.
	''' </summary>
	Private Sub CloseButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CloseButton.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = System.Windows.Forms.Keys.Up Then 
			UpdateButton.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Left Then 
			DrawRaysNbr(1).Focus()
		End If
	End Sub
	
	Private Sub DrawObjNbr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawObjNbr.Click
		DrawObjNbr.SelectAll()
	End Sub
	
	Private Sub DrawObjNbr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawObjNbr.Enter
		' Tag keeps the text from the moment focus arrived so that Escape in KeyUp can put it
		' back. The Enter handler of every other box does the same.
		DrawObjNbr.Tag = DrawObjNbr.Text
		DrawObjNbr.SelectAll()
	End Sub
	
	Private Sub DrawObjNbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DrawObjNbr.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Down goes to the first Y box and Right to the Setup button. Any other key, including Up
		' and Left, is marked handled.
		If KeyCode = System.Windows.Forms.Keys.Down Then 
			DrawObjY(1).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
			UpdateButton.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' The count in DrawObjNbr, clamped to 1..DrawObjNbrMax, so 0 or a negative number becomes 1.
	''' Val skips the five-character padding of the box.
	''' </summary>
	Private Function DrawObjCount() As Short
		' CShort rounds the Double that Val returns before the clamp, so a text of 2.6 would give
		' 3.
		DrawObjCount = CShort(Val(DrawObjNbr.Text))
		If DrawObjCount <= 0 Then
			DrawObjCount = 1
		ElseIf DrawObjCount > DrawObjNbrMax Then
			DrawObjCount = DrawObjNbrMax
		End If
	End Function
	
	Private Sub DrawObjNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DrawObjNbr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ObjNbr As Short
		' Unlike the float boxes, Enter here does not test TempText, so the count is applied on
		' every Enter.
		If KeyAscii = 13 Then
			TempText = "" 
			' "@@@@@" right-aligns the text in five characters and pads with spaces on the left,
			' so "12" becomes "   12".
			DrawObjNbr.Text = VB6.Format(DrawObjNbr.Text, "@@@@@")
			KeyAscii = 0
			' The count is clamped before DrawRaysCondUpdate. The text box keeps what was typed.
			ObjNbr = DrawObjCount()
			' DrawRaysCondUpdate gets the clamped count. A typed 0 or empty text reaches it as 1.
			Call DrawRaysCondUpdate(ObjNbr)
			DrawObjY(1).Focus()
		Else 
			' Every other key goes to InpInt along with the box and 4, and the key itself is then
			' swallowed, so the text changes only through InpInt.
			Call InpInt(DrawObjNbr, 4, CStr(Chr(KeyAscii)))
			KeyAscii = 0
		End If
		' KeyAscii is 0 after both branches, so every key ends up handled and the box text
		' reselected.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			DrawObjNbr.SelectAll()
		End If
	End Sub
	
	Private Sub DrawObjNbr_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrawObjNbr.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then 
			' Puts back the text that DrawObjNbr_Enter saved in Tag and reselects it.
			DrawObjNbr.Text = DrawObjNbr.Tag
			DrawObjNbr.SelectAll()
		End If
	End Sub
	
	Private Sub DrawObjNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DrawObjNbr.Leave
		' TempText is shared by every box on the form. Each Leave clears it and pads the text the
		' same way Enter does.
		TempText = "" 
		DrawObjNbr.Text = VB6.Format(DrawObjNbr.Text, "@@@@@")
	End Sub
	
	Private Sub DrawObjX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawObjX.Click
		' GetIndex gives the sender's row in its control array, and that row number addresses the
		' same row in all five arrays.
		Dim Index As Short = DrawObjX.GetIndex(sender)
		DrawObjX(Index).SelectAll()
	End Sub
	
	Private Sub DrawObjX_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawObjX.Enter
		Dim Index As Short = DrawObjX.GetIndex(sender)
		DrawObjX(Index).Tag = DrawObjX(Index).Text
		DrawObjX(Index).SelectAll()
	End Sub
	
	Private Sub DrawObjX_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DrawObjX.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short = DrawObjX.GetIndex(eventSender)
		' Both Right and Left leave the X column: Right goes to DrawRefL and Left to DrawObjY in
		' the same row.
		If KeyCode = System.Windows.Forms.Keys.Right Then 
			DrawRefL(Index).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Left Then 
			DrawObjY(Index).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down And Index < DrawObjNbrV Then 
			DrawObjX(Index + 1).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index > 1 Then 
			DrawObjX(Index - 1).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index = 1 Then 
			DrawObjNbr.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DrawObjX_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DrawObjX.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Index As Short = DrawObjX.GetIndex(eventSender)
		Dim Value As Double
		' Enter reformats only while TempText is non-empty. Because it is cleared right after, a
		' second Enter with no new typing only reselects the text.
		If KeyAscii = 13 And TempText <> "" Then
			TempText = "" 
			Value = Val(DrawObjX(Index).Text)
			' Zero is tested first because it would otherwise count as below 1E-5 and get exponent
			' form. With this test, 0 shows as "0.000000".
			If Value = 0 Then
				DrawObjX(Index).Text = VB6.Format(Value, "#####0.000000")
			ElseIf System.Math.Abs(Value) >= 100000 Or System.Math.Abs(Value) < 0.00001 Then 
				DrawObjX(Index).Text = VB6.Format(Value, "0.000000E+00")
			Else
				DrawObjX(Index).Text = VB6.Format(Value, "#####0.000000")
			End If
			' The formatted number is then right-aligned in sixteen characters, which keeps every
			' float column at the same width.
			DrawObjX(Index).Text = VB6.Format(DrawObjX(Index).Text, "@@@@@@@@@@@@@@@@")
			eventArgs.Handled = True
			DrawObjX(Index).SelectAll()
		ElseIf KeyAscii = 13 And TempText = "" Then 
			eventArgs.Handled = True
			DrawObjX(Index).SelectAll()
		Else
			' Other keys go to InpFloat with the box, 16, the key text and 1, and are then
			' swallowed, so only InpFloat changes the text.
			Call InpFloat(DrawObjX(Index), 16, CStr(Chr(KeyAscii)), 1)
			eventArgs.Handled = True
			DrawObjX(Index).SelectAll()
		End If
	End Sub
	
	Private Sub DrawObjX_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrawObjX.KeyUp
		Dim Index As Short = DrawObjX.GetIndex(sender)
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then 
			DrawObjX(Index).Text = DrawObjX(Index).Tag
			DrawObjX(Index).SelectAll()
		End If
	End Sub
	
	Private Sub DrawObjX_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DrawObjX.Leave
		Dim Index As Short = DrawObjX.GetIndex(eventSender)
		TempText = "" 
		' Leave applies the Enter formatting with no TempText test, so even an untouched value is
		' normalised. Empty text becomes "0.000000" because Val returns 0 for it.
		Dim Value As Double = Val(DrawObjX(Index).Text)
		If Value = 0 Then
			DrawObjX(Index).Text = VB6.Format(Value, "#####0.000000")
		ElseIf System.Math.Abs(Value) >= 100000 Or System.Math.Abs(Value) < 0.00001 Then 
			DrawObjX(Index).Text = VB6.Format(Value, "0.000000E+00")
		Else
			DrawObjX(Index).Text = VB6.Format(Value, "#####0.000000")
		End If
		DrawObjX(Index).Text = VB6.Format(DrawObjX(Index).Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	Private Sub DrawObjY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawObjY.Click
		Dim Index As Short = DrawObjY.GetIndex(sender)
		DrawObjY(Index).SelectAll()
	End Sub
	
	Private Sub DrawObjY_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawObjY.Enter
		Dim Index As Short = DrawObjY.GetIndex(sender)
		DrawObjY(Index).Tag = DrawObjY(Index).Text
		DrawObjY(Index).SelectAll()
	End Sub
	
	Private Sub DrawObjY_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DrawObjY.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short = DrawObjY.GetIndex(eventSender)
		' Right goes to DrawRefL, as it does from the X column. Left has no branch here and falls
		' through to be marked handled.
		If KeyCode = System.Windows.Forms.Keys.Right Then 
			DrawRefL(Index).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down And Index < DrawObjNbrV Then 
			DrawObjY(Index + 1).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index > 1 Then 
			DrawObjY(Index - 1).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index = 1 Then 
			DrawObjNbr.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DrawObjY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DrawObjY.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Index As Short = DrawObjY.GetIndex(eventSender)
		Dim Value As Double
		' Enter, formatting and other keys work exactly as in DrawObjX_KeyPress, with the same
		' 16-character layout.
		If KeyAscii = 13 And TempText <> "" Then
			TempText = "" 
			Value = Val(DrawObjY(Index).Text)
			If Value = 0 Then
				DrawObjY(Index).Text = VB6.Format(Value, "#####0.000000")
			ElseIf System.Math.Abs(Value) >= 100000 Or System.Math.Abs(Value) < 0.00001 Then 
				DrawObjY(Index).Text = VB6.Format(Value, "0.000000E+00")
			Else
				DrawObjY(Index).Text = VB6.Format(Value, "#####0.000000")
			End If
			DrawObjY(Index).Text = VB6.Format(DrawObjY(Index).Text, "@@@@@@@@@@@@@@@@")
			eventArgs.Handled = True
			DrawObjY(Index).SelectAll()
		ElseIf KeyAscii = 13 And TempText = "" Then 
			eventArgs.Handled = True
			DrawObjY(Index).SelectAll()
		Else
			Call InpFloat(DrawObjY(Index), 16, CStr(Chr(KeyAscii)), 1)
			eventArgs.Handled = True
			DrawObjY(Index).SelectAll()
		End If
	End Sub
	
	Private Sub DrawObjY_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrawObjY.KeyUp
		Dim Index As Short = DrawObjY.GetIndex(sender)
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then 
			DrawObjY(Index).Text = DrawObjY(Index).Tag
			DrawObjY(Index).SelectAll()
		End If
	End Sub
	
	Private Sub DrawObjY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DrawObjY.Leave
		Dim Index As Short = DrawObjY.GetIndex(eventSender)
		TempText = "" 
		' Uses the same unconditional normalisation as DrawObjX_Leave.
		Dim Value As Double = Val(DrawObjY(Index).Text)
		If Value = 0 Then
			DrawObjY(Index).Text = VB6.Format(Value, "#####0.000000")
		ElseIf System.Math.Abs(Value) >= 100000 Or System.Math.Abs(Value) < 0.00001 Then 
			DrawObjY(Index).Text = VB6.Format(Value, "0.000000E+00")
		Else
			DrawObjY(Index).Text = VB6.Format(Value, "#####0.000000")
		End If
		DrawObjY(Index).Text = VB6.Format(DrawObjY(Index).Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	Private Sub DrawRaysNbr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawRaysNbr.Click
		Dim Index As Short = DrawRaysNbr.GetIndex(sender)
		DrawRaysNbr(Index).SelectAll()
	End Sub
	
	Private Sub DrawRaysNbr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawRaysNbr.Enter
		Dim Index As Short = DrawRaysNbr.GetIndex(sender)
		DrawRaysNbr(Index).Tag = DrawRaysNbr(Index).Text
		DrawRaysNbr(Index).SelectAll()
	End Sub
	
	Private Sub DrawRaysNbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DrawRaysNbr.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short = DrawRaysNbr.GetIndex(eventSender)
		' Left goes back to DrawRefU, and Right jumps to the Setup button from any row.
		If KeyCode = System.Windows.Forms.Keys.Left Then 
			DrawRefU(Index).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
			UpdateButton.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down And Index < DrawObjNbrV Then 
			DrawRaysNbr(Index + 1).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index > 1 Then 
			DrawRaysNbr(Index - 1).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index = 1 Then 
			DrawObjNbr.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DrawRaysNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DrawRaysNbr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Index As Short = DrawRaysNbr.GetIndex(eventSender)
		' Ray counts are whole numbers, so Enter only pads them to five characters and skips the
		' float formatting. InpInt gets 5 here, where the count box gets 4.
		If KeyAscii = 13 And TempText <> "" Then
			TempText = "" 
			DrawRaysNbr(Index).Text = VB6.Format(DrawRaysNbr(Index).Text, "@@@@@")
			eventArgs.Handled = True
			DrawRaysNbr(Index).SelectAll()
		ElseIf KeyAscii = 13 And TempText = "" Then 
			eventArgs.Handled = True
			DrawRaysNbr(Index).SelectAll()
		Else
			Call InpInt(DrawRaysNbr(Index), 5, CStr(Chr(KeyAscii)))
			eventArgs.Handled = True
			DrawRaysNbr(Index).SelectAll()
		End If
	End Sub
	
	Private Sub DrawRaysNbr_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrawRaysNbr.KeyUp
		Dim Index As Short = DrawRaysNbr.GetIndex(sender)
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then 
			DrawRaysNbr(Index).Text = DrawRaysNbr(Index).Tag
			DrawRaysNbr(Index).SelectAll()
		End If
	End Sub
	
	Private Sub DrawRaysNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DrawRaysNbr.Leave
		Dim Index As Short = DrawRaysNbr.GetIndex(eventSender)
		TempText = "" 
		' Only pads the text. The value is not checked here, and UpdateButton caps it when
		' storing.
		DrawRaysNbr(Index).Text = VB6.Format(DrawRaysNbr(Index).Text, "@@@@@")
	End Sub
	
	Private Sub DrawRefL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawRefL.Click
		Dim Index As Short = DrawRefL.GetIndex(sender)
		DrawRefL(Index).SelectAll()
	End Sub
	
	Private Sub DrawRefL_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawRefL.Enter
		Dim Index As Short = DrawRefL.GetIndex(sender)
		DrawRefL(Index).Tag = DrawRefL(Index).Text
		DrawRefL(Index).SelectAll()
	End Sub
	
	Private Sub DrawRefL_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DrawRefL.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short = DrawRefL.GetIndex(eventSender)
		' Arrow keys move across each row in the order DrawObjY, DrawRefL, DrawRefU, DrawRaysNbr.
		' From here Right goes to DrawRefU and Left back to DrawObjY.
		If KeyCode = System.Windows.Forms.Keys.Right Then 
			DrawRefU(Index).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Left Then 
			DrawObjY(Index).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down And Index < DrawObjNbrV Then 
			DrawRefL(Index + 1).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index > 1 Then 
			DrawRefL(Index - 1).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index = 1 Then 
			DrawObjNbr.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DrawRefL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DrawRefL.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Index As Short = DrawRefL.GetIndex(eventSender)
		Dim Value As Double
		' Handles Enter exactly as the other float columns do, including the zero-first test
		' before the exponent test.
		If KeyAscii = 13 And TempText <> "" Then
			TempText = "" 
			Value = Val(DrawRefL(Index).Text)
			If Value = 0 Then
				DrawRefL(Index).Text = VB6.Format(Value, "#####0.000000")
			ElseIf System.Math.Abs(Value) >= 100000 Or System.Math.Abs(Value) < 0.00001 Then 
				DrawRefL(Index).Text = VB6.Format(Value, "0.000000E+00")
			Else
				DrawRefL(Index).Text = VB6.Format(Value, "#####0.000000")
			End If
			DrawRefL(Index).Text = VB6.Format(DrawRefL(Index).Text, "@@@@@@@@@@@@@@@@")
			eventArgs.Handled = True
			DrawRefL(Index).SelectAll()
		ElseIf KeyAscii = 13 And TempText = "" Then 
			eventArgs.Handled = True
			DrawRefL(Index).SelectAll()
		Else
			Call InpFloat(DrawRefL(Index), 16, CStr(Chr(KeyAscii)), 1)
			eventArgs.Handled = True
			DrawRefL(Index).SelectAll()
		End If
	End Sub
	
	Private Sub DrawRefL_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrawRefL.KeyUp
		Dim Index As Short = DrawRefL.GetIndex(sender)
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then 
			DrawRefL(Index).Text = DrawRefL(Index).Tag
			DrawRefL(Index).SelectAll()
		End If
	End Sub
	
	Private Sub DrawRefL_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DrawRefL.Leave
		Dim Index As Short = DrawRefL.GetIndex(eventSender)
		TempText = "" 
		' Uses the same normalisation as the other float Leave handlers, whether or not anything
		' was typed.
		Dim Value As Double = Val(DrawRefL(Index).Text)
		If Value = 0 Then
			DrawRefL(Index).Text = VB6.Format(Value, "#####0.000000")
		ElseIf System.Math.Abs(Value) >= 100000 Or System.Math.Abs(Value) < 0.00001 Then 
			DrawRefL(Index).Text = VB6.Format(Value, "0.000000E+00")
		Else
			DrawRefL(Index).Text = VB6.Format(Value, "#####0.000000")
		End If
		DrawRefL(Index).Text = VB6.Format(DrawRefL(Index).Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	Private Sub DrawRefU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawRefU.Click
		Dim Index As Short = DrawRefU.GetIndex(sender)
		DrawRefU(Index).SelectAll()
	End Sub
	
	Private Sub DrawRefU_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawRefU.Enter
		Dim Index As Short = DrawRefU.GetIndex(sender)
		DrawRefU(Index).Tag = DrawRefU(Index).Text
		DrawRefU(Index).SelectAll()
	End Sub
	
	Private Sub DrawRefU_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DrawRefU.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short = DrawRefU.GetIndex(eventSender)
		' Right goes to DrawRaysNbr and Left to DrawRefL in the same row.
		If KeyCode = System.Windows.Forms.Keys.Right Then 
			DrawRaysNbr(Index).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Left Then 
			DrawRefL(Index).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down And Index < DrawObjNbrV Then 
			DrawRefU(Index + 1).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index > 1 Then 
			DrawRefU(Index - 1).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index = 1 Then 
			DrawObjNbr.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DrawRefU_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DrawRefU.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Index As Short = DrawRefU.GetIndex(eventSender)
		Dim Value As Double
		' Uses the same Enter handling as DrawRefL_KeyPress.
		If KeyAscii = 13 And TempText <> "" Then
			TempText = "" 
			Value = Val(DrawRefU(Index).Text)
			If Value = 0 Then
				DrawRefU(Index).Text = VB6.Format(Value, "#####0.000000")
			ElseIf System.Math.Abs(Value) >= 100000 Or System.Math.Abs(Value) < 0.00001 Then 
				DrawRefU(Index).Text = VB6.Format(Value, "0.000000E+00")
			Else
				DrawRefU(Index).Text = VB6.Format(Value, "#####0.000000")
			End If
			DrawRefU(Index).Text = VB6.Format(DrawRefU(Index).Text, "@@@@@@@@@@@@@@@@")
			eventArgs.Handled = True
			DrawRefU(Index).SelectAll()
		ElseIf KeyAscii = 13 And TempText = "" Then 
			eventArgs.Handled = True
			DrawRefU(Index).SelectAll()
		Else
			Call InpFloat(DrawRefU(Index), 16, CStr(Chr(KeyAscii)), 1)
			eventArgs.Handled = True
			DrawRefU(Index).SelectAll()
		End If
	End Sub
	
	Private Sub DrawRefU_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrawRefU.KeyUp
		Dim Index As Short = DrawRefU.GetIndex(sender)
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then 
			DrawRefU(Index).Text = DrawRefU(Index).Tag
			DrawRefU(Index).SelectAll()
		End If
	End Sub
	
	Private Sub DrawRefU_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DrawRefU.Leave
		Dim Index As Short = DrawRefU.GetIndex(eventSender)
		TempText = "" 
		' Uses the same normalisation on Leave as the other float columns.
		Dim Value As Double = Val(DrawRefU(Index).Text)
		If Value = 0 Then
			DrawRefU(Index).Text = VB6.Format(Value, "#####0.000000")
		ElseIf System.Math.Abs(Value) >= 100000 Or System.Math.Abs(Value) < 0.00001 Then 
			DrawRefU(Index).Text = VB6.Format(Value, "0.000000E+00")
		Else
			DrawRefU(Index).Text = VB6.Format(Value, "#####0.000000")
		End If
		DrawRefU(Index).Text = VB6.Format(DrawRefU(Index).Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	Private Sub LensDrawCondition_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' The help file is looked up in an hlp folder next to the executable, and the form is tied
		' to keyword "12002" as a topic id.
		HelpProvider1.HelpNamespace = New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath).Directory.FullName & "\hlp\MIVIRO.chm"
		HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
		HelpProvider1.SetHelpKeyword(Me, "12002")
		' The main form stays disabled while this dialog is open. FormClosed and the close
		' handlers enable it again.
		MIVIRO.Enabled = False
		' LensDrawG is disabled only when LensDrawnFlag is 1, and FormClosed re-enables it under
		' the same test.
		If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
		Me.TopMost = True
		' Any Language value other than "ENG" gets the Japanese captions.
		If Language = "ENG" Then
			Me.Text = "Setup Drawn Rays"
			Close_Renamed.Text = "Close"
			Help.Text = "Help"
			' With RayAiming 1 and Abs(Th(0)) at least 1E8, the Y column is labelled as a fraction
			' of the field angle. Otherwise it is labelled as a fraction of the object height.
			If RayAiming = 1 And System.Math.Abs(Th(0)) >= 100000000.0# Then
				Label6.Text = "Frac Field(Field Angle Fraction)"
			Else
				Label6.Text = "Frac Field(Obj Height Fraction)"
			End If
			Label7.Text = "Frac Ray Coord (Aperture Fraction)"
			Label3.Text = "Y-Min Ray"
			Label4.Text = "Y-Max Ray"
			Label5.Text = "Nbr of Rays"
			UpdateButton.Text = "Setup"
			CloseButton.Text = "Cancel"
		Else
			Me.Text = "光路描画設定"
			Close_Renamed.Text = "閉じる"
			Help.Text = "ヘルプ"
			If RayAiming = 1 And System.Math.Abs(Th(0)) >= 100000000.0# Then
				Label6.Text = "物点座標(視野角定義の比率)"
			Else
				Label6.Text = "物点座標(物体高定義の比率）"
			End If
			Label7.Text = "光線入射高(開口半径の比率)"
			Label3.Text = "Y下限座標"
			Label4.Text = "Y上限座標"
			Label5.Text = "光線本数"
			UpdateButton.Text = "設定"
			CloseButton.Text = "取消"
		End If
		
		' The count is padded as if it had been typed. Wrapping DrawObjNbrV in parentheses passes
		' a copy, so a ByRef parameter in DrawRaysCondOpen cannot change the global.
		DrawObjNbr.Text = VB6.Format(DrawObjNbrV, "@@@@@")
		Call DrawRaysCondOpen((DrawObjNbrV))
	End Sub
	
	Private Sub LensDrawCondition_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' Runs after every way of closing, the title-bar close box included. The main form is
		' re-enabled, LensDrawG too under the flag test, and focus goes back to the main form's
		' Lens control.
		MIVIRO.Enabled = True
		If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
		MIVIRO.Lens.Focus()
	End Sub
	
	Public Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
		' Simulates F1 being pressed and then released through KeybdEvent. The key-up follows so
		' that the key press is complete for the form's HelpProvider1 set up in Load.
		Call KeybdEvent(VK_F1, 0, 0, 0)
		Call KeybdEvent(VK_F1, 0, KEYEVENTF_KEYUP, 0)
	End Sub
	
	Private Sub UpdateButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UpdateButton.Click
		Dim DrawObjY2 As Double
		
		Dim I As Short
		Dim ObjNbr As Short
		' The count is read from DrawObjNbr and clamped as in its KeyPress, and the loop reads
		' that many rows of every array.
		ObjNbr = DrawObjCount()
		' Every row is checked before any global is written, so an invalid row leaves them as
		' they were. This is the same test as in Load. With RayAiming 1 and Abs(Th(0)) at least
		' 1E8, the Y field is taken as a fraction of FANG, so the label and this check must change
		' together.
		If RayAiming = 1 And System.Math.Abs(Th(0)) >= 100000000.0# Then
			' For example, with FANG 30 a Y of 3 gives 90 and is rejected, while 2.9 gives 87 and
			' passes. The first failing row gets focus.
			For I = 1 To ObjNbr
				If System.Math.Abs(FANG * Val(DrawObjY(I).Text)) >= 90 Then
					If Language = "ENG" Then
						MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, AppName)
					Else
						MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, AppName)
					End If
					DrawObjY(I).Focus()
					Exit Sub
				End If
			Next I
		End If
		' The new count is stored before the copy loop, so the loop and later readers of
		' DrawObjNbrV see the same number of rows.
		DrawObjNbrV = ObjNbr
		For I = 1 To DrawObjNbrV
			DrawObjYV(I) = Val(DrawObjY(I).Text)
			DrawObjXV(I) = Val(DrawObjX(I).Text)
			DrawRefVL(I) = Val(DrawRefL(I).Text)
			DrawRefVU(I) = Val(DrawRefU(I).Text)
			' Min caps the ray count at Short.MaxValue so CShort cannot overflow. A text of 99999
			' is stored as 32767.
			DrawRaysNbrV(I) = CShort(System.Math.Min(Val(DrawRaysNbr(I).Text), Short.MaxValue))
			
			If RayAiming = 1 And System.Math.Abs(Th(0)) >= 100000000.0# Then
				DrawObjY2 = FANG * DrawObjYV(I)
				DrawObjY2 = System.Math.Tan(DrawObjY2 * 3.14159265358979 / 180) / System.Math.Tan(FANG * 3.14159265358979 / 180)
			End If
		Next I
		' Close then raises FormClosed, which enables the main form again and restores focus.
		MIVIRO.Enabled = True
		Me.Close()
		
	End Sub
	
	Private Sub UpdateButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles UpdateButton.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Down goes to Cancel and Left to the first ray-count box. Up and Right are left to the
		' button.
		If KeyCode = System.Windows.Forms.Keys.Down Then 
			CloseButton.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Left Then 
			DrawRaysNbr(1).Focus()
		End If
	End Sub
End Class
