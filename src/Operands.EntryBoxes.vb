' Handles keyboard, focus and formatting for the operand entry boxes, plus the menu command that
' empties the operand list. Most boxes follow one cycle: Enter stores the text in Tag and selects
' it, KeyPress hands ordinary characters to InpInt or InpFloat and reformats the text on commit,
' KeyUp with Escape puts the Tag text back, and Leave applies the same formatting as a commit.
' KeyDown handlers move focus between boxes with the arrow keys, skipping hidden ones. TempText is
' form state cleared on every commit and leave here, and OpeNbrBox checks it on leave to decide
' whether to call EditingOperand.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class Operands
	Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナーで生成されたコード "
#End Region 
	
	''' <summary>
	''' Up goes to the nearest visible box above (RefY, then Obj, else the type combo). Down goes to
	''' jeOpeBox if it is visible, else to the target box. Every other key is flagged Handled.
	''' </summary>
	Private Sub jsOpeBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles jsOpeBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		' Moves the modifier bits down to the VB6 Shift convention: Shift (&H10000) gives 1,
		' Control (&H20000) gives 2 and Alt (&H40000) gives 4, so Ctrl+Shift gives 3.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up
				If OpeRefYBox.Visible = True Then
					OpeRefYBox.Focus()
				Else
					If OpeObjBox.Visible = True Then
						OpeObjBox.Focus()
					Else
						OpeTypComboBox.Focus()
					End If
				End If
			Case System.Windows.Forms.Keys.Down
				If jeOpeBox.Visible = True Then
					jeOpeBox.Focus()
				Else
					OpeTargetBox.Focus()
				End If
				
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	
	Private Sub jsOpeBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles jsOpeBox.KeyPress
		' Both branches set KeyAscii to 0, so the TextBox never inserts the typed character itself
		' and the If at the end always runs. The text changes only through InpInt or the commit
		' formatting. Return and Tab commit this integer field.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ReturnKey As String
		Dim TabKey As String
		Dim KeyChar As String = Chr(KeyAscii)
		Dim BSKey As String = Chr(8)
		ReturnKey = Chr(13)
		TabKey = Chr(9)
		
		Select Case KeyChar
			Case ReturnKey, TabKey
				TempText = ""
				' The five @ placeholders right-align the text with leading spaces, so "12"
				' becomes "   12".
				jsOpeBox.Text = VB6.Format(jsOpeBox.Text, "@@@@@")
				KeyAscii = 0
			Case Else
				' Every non-commit key, backspace included, goes to InpInt with this box and the
				' value 4.
				InpInt(jsOpeBox, 4, KeyChar)
				KeyAscii = 0
		End Select
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			jsOpeBox.SelectAll()
		End If
	End Sub
	
	Private Sub jsOpeBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles jsOpeBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			' Escape undoes edits by restoring the text saved in Tag. A Tag of Nothing leaves the
			' box empty.
			jsOpeBox.Text = CStr(jsOpeBox.Tag)
			jsOpeBox.SelectAll()
		End If
	End Sub
	
	Private Sub jsOpeBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles jsOpeBox.Leave
		' Leaving by mouse or any other focus change formats the text exactly as a Return/Tab
		' commit does, so the text is always padded once focus moves away.
		TempText = ""
		jsOpeBox.Text = VB6.Format(jsOpeBox.Text, "@@@@@")
	End Sub
	
	''' <summary>
	''' Empties the operand list. Noperand goes to 0 and each per-operand array is re-created
	''' without Preserve with upper bound 0, so every old value is dropped and only a default
	''' index-0 element is left.
	''' </summary>
	Public Sub MnuClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuClear.Click
		'処理演算子入力データを削除する
		
		Noperand = 0
		ReDim OpeType(Noperand)
		ReDim jsOpe(Noperand)
		ReDim jeOpe(Noperand)
		ReDim jOpe(Noperand)
		ReDim OpeTgtMode(Noperand)
		
		ReDim OpeTarget(Noperand)
		ReDim OpeWeight(Noperand)
		ReDim OpeObj(Noperand)
		ReDim OpeRefY(Noperand)
		ReDim OpeRefX(Noperand)
		ReDim OpeElmt(Noperand)
		ReDim OpeValue(Noperand)
		ReDim OpeWeightedValue(Noperand)
		' OperandOut runs while OptimHyouji is hidden. OptimHyouji is then shown again, and focus
		' returns to the type combo for new input.
		OptimHyouji.Visible = False
		OperandOut()
		OptimHyouji.Show()
		OpeTypComboBox.Focus()
	End Sub
	
	Private Sub OpeRefXBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpeRefXBox.Click
		OpeRefXBox.SelectAll()
	End Sub
	
	Private Sub OpeRefXBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpeRefXBox.Enter
		' Saving the text on entry is what lets KeyUp with Escape restore it.
		OpeRefXBox.Tag = OpeRefXBox.Text
		OpeRefXBox.SelectAll()
	End Sub
	
	''' <summary>
	''' From the X reference box, Up goes to Obj, Left to its Y partner and Down to jsOpeBox. No
	''' visibility checks are made here.
	''' </summary>
	Private Sub OpeRefXBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OpeRefXBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up
				OpeObjBox.Focus()
			Case System.Windows.Forms.Keys.Left
				OpeRefYBox.Focus()
			Case System.Windows.Forms.Keys.Down
				jsOpeBox.Focus()
				
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	
	Private Sub OpeRefXBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OpeRefXBox.KeyPress
		' Only Return commits in the float boxes. Tab goes to InpFloat like any other key.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ReturnKey As String
		Dim p As Double
		Dim KeyChar As String = Chr(KeyAscii)
		
		ReturnKey = Chr(13)
		
		Select Case KeyChar
			Case ReturnKey
				TempText = ""
				
				' Val reads the leading number and ignores the rest, so "2.5kg" gives 2.5 and
				' empty or non-numeric text gives 0. Val also reads the E notation written below,
				' so the formatted text parses back to the displayed value.
				p = Val(OpeRefXBox.Text)
				' Zero is tested first because it would otherwise match the below-0.00001 test and
				' show as 0.000000E+00. Magnitudes of 100000 or more, or below 0.00001, use
				' six-decimal scientific form: 123456 becomes 1.234560E+05 and 0.000002 becomes
				' 2.000000E-06, while 3.5 becomes 3.500000.
				If p = 0 Then
					OpeRefXBox.Text = VB6.Format(p, "0.000000")
				ElseIf System.Math.Abs(p) >= 100000 Or System.Math.Abs(p) < 0.00001 Then 
					OpeRefXBox.Text = VB6.Format(p, "0.000000E+00")
				Else
					OpeRefXBox.Text = VB6.Format(p, "0.000000")
				End If
				' Right-aligns the result to 16 characters, so "3.500000" gets eight leading
				' spaces.
				OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				' Every non-Return key goes to InpFloat with this box, 16 and 1.
				InpFloat(OpeRefXBox, 16, KeyChar, 1)
				KeyAscii = 0
		End Select
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			OpeRefXBox.SelectAll()
		End If
	End Sub
	
	Private Sub OpeRefXBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles OpeRefXBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			OpeRefXBox.Text = CStr(OpeRefXBox.Tag)
			OpeRefXBox.SelectAll()
		End If
	End Sub
	
	Private Sub OpeRefXBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OpeRefXBox.Leave
		Dim p As Double
		
		' Gives the same display form as the Return branch, rounded to six decimals. For example
		' 0.1234567 is shown as 0.123457, and that shown value is what a later Val reads.
		TempText = ""
		p = Val(OpeRefXBox.Text)
		If p = 0 Then
			OpeRefXBox.Text = VB6.Format(p, "0.000000")
		ElseIf System.Math.Abs(p) >= 100000 Or System.Math.Abs(p) < 0.00001 Then 
			OpeRefXBox.Text = VB6.Format(p, "0.000000E+00")
		Else
			OpeRefXBox.Text = VB6.Format(p, "0.000000")
		End If
		OpeRefXBox.Text = VB6.Format(OpeRefXBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	Private Sub OpeNbrBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpeNbrBox.Click
		OpeNbrBox.SelectAll()
	End Sub
	
	Private Sub OpeNbrBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpeNbrBox.Enter
		OpeNbrBox.Tag = OpeNbrBox.Text
		OpeNbrBox.SelectAll()
	End Sub
	
	''' <summary>
	''' OpeNbrBox is the top of the arrow chain: Up is swallowed and focus stays here, while Down
	''' moves to the type combo.
	''' </summary>
	Private Sub OpeNbrBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OpeNbrBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up
				eventArgs.Handled = True
			Case System.Windows.Forms.Keys.Down
				OpeTypComboBox.Focus()
				
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	
	Private Sub OpeNbrBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OpeNbrBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ReturnKey As String
		Dim TabKey As String
		Dim KeyChar As String = Chr(KeyAscii)
		Dim BSKey As String = Chr(8)
		ReturnKey = Chr(13)
		TabKey = Chr(9)
		
		Select Case KeyChar
			' Return or Tab commits the operand number and immediately calls EditingOperand with
			' it and 1.
			Case ReturnKey, TabKey
				TempText = ""
				OpeNbrBox.Text = VB6.Format(OpeNbrBox.Text, "@@@@@")
				KeyAscii = 0
				
				' Val skips the leading spaces added by the padding, so "    3" gives 3, and empty
				' text gives 0. CShort raises an overflow error for a value beyond the Short
				' range.
				Dim EditingNo As Short = CShort(Val(OpeNbrBox.Text))
				EditingOperand(EditingNo, 1)
			Case Else
				InpInt(OpeNbrBox, 4, KeyChar)
				KeyAscii = 0
		End Select
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			OpeNbrBox.SelectAll()
		End If
	End Sub
	
	Private Sub OpeNbrBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles OpeNbrBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			OpeNbrBox.Text = CStr(OpeNbrBox.Tag)
			OpeNbrBox.SelectAll()
		End If
	End Sub
	
	Private Sub OpeNbrBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OpeNbrBox.Leave
		' Calls EditingOperand with 0 only when TempText is not empty. Because the Return/Tab
		' branch clears TempText, leaving straight after a commit does not call EditingOperand a
		' second time.
		If TempText <> "" Then
			Dim EditingNo As Short = CShort(Val(OpeNbrBox.Text))
			EditingOperand(EditingNo, 0)
		End If
		TempText = ""
		OpeNbrBox.Text = VB6.Format(OpeNbrBox.Text, "@@@@@")
	End Sub
	
	Private Sub OpeObjBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpeObjBox.Click
		OpeObjBox.SelectAll()
	End Sub
	
	Private Sub OpeObjBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpeObjBox.Enter
		OpeObjBox.Tag = OpeObjBox.Text
		OpeObjBox.SelectAll()
	End Sub
	
	''' <summary>
	''' Down moves to the first visible box below: RefY, then jsOpeBox, else the target box. Up
	''' returns to the type combo.
	''' </summary>
	Private Sub OpeObjBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OpeObjBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up
				OpeTypComboBox.Focus()
			Case System.Windows.Forms.Keys.Down
				If OpeRefYBox.Visible = True Then
					OpeRefYBox.Focus()
				Else
					If jsOpeBox.Visible = True Then
						jsOpeBox.Focus()
					Else
						OpeTargetBox.Focus()
					End If
				End If
				
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	
	Private Sub OpeObjBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OpeObjBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ReturnKey As String
		Dim p As Double
		Dim KeyChar As String = Chr(KeyAscii)
		
		ReturnKey = Chr(13)
		
		Select Case KeyChar
			Case ReturnKey
				TempText = ""
				
				p = Val(OpeObjBox.Text)
				If p = 0 Then
					OpeObjBox.Text = VB6.Format(p, "0.000000")
				ElseIf System.Math.Abs(p) >= 100000 Or System.Math.Abs(p) < 0.00001 Then 
					OpeObjBox.Text = VB6.Format(p, "0.000000E+00")
				Else
					OpeObjBox.Text = VB6.Format(p, "0.000000")
				End If
				OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				InpFloat(OpeObjBox, 16, KeyChar, 1)
				KeyAscii = 0
		End Select
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			OpeObjBox.SelectAll()
		End If
	End Sub
	
	Private Sub OpeObjBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles OpeObjBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			OpeObjBox.Text = CStr(OpeObjBox.Tag)
			OpeObjBox.SelectAll()
		End If
	End Sub
	
	Private Sub OpeObjBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OpeObjBox.Leave
		Dim p As Double
		
		TempText = ""
		p = Val(OpeObjBox.Text)
		If p = 0 Then
			OpeObjBox.Text = VB6.Format(p, "0.000000")
		ElseIf System.Math.Abs(p) >= 100000 Or System.Math.Abs(p) < 0.00001 Then 
			OpeObjBox.Text = VB6.Format(p, "0.000000E+00")
		Else
			OpeObjBox.Text = VB6.Format(p, "0.000000")
		End If
		OpeObjBox.Text = VB6.Format(OpeObjBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	Private Sub OpeRefYBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpeRefYBox.Click
		OpeRefYBox.SelectAll()
	End Sub
	
	Private Sub OpeRefYBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpeRefYBox.Enter
		OpeRefYBox.Tag = OpeRefYBox.Text
		OpeRefYBox.SelectAll()
	End Sub
	
	''' <summary>
	''' From the Y reference box, Right goes to its X partner. Up and Down behave as in the X box.
	''' </summary>
	Private Sub OpeRefYBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OpeRefYBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up
				OpeObjBox.Focus()
			Case System.Windows.Forms.Keys.Right
				OpeRefXBox.Focus()
			Case System.Windows.Forms.Keys.Down
				jsOpeBox.Focus()
				
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	
	Private Sub OpeRefYBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OpeRefYBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ReturnKey As String
		Dim p As Double
		Dim KeyChar As String = Chr(KeyAscii)
		
		ReturnKey = Chr(13)
		
		Select Case KeyChar
			Case ReturnKey
				TempText = ""
				
				p = Val(OpeRefYBox.Text)
				If p = 0 Then
					OpeRefYBox.Text = VB6.Format(p, "0.000000")
				ElseIf System.Math.Abs(p) >= 100000 Or System.Math.Abs(p) < 0.00001 Then 
					OpeRefYBox.Text = VB6.Format(p, "0.000000E+00")
				Else
					OpeRefYBox.Text = VB6.Format(p, "0.000000")
				End If
				OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				InpFloat(OpeRefYBox, 16, KeyChar, 1)
				KeyAscii = 0
		End Select
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			OpeRefYBox.SelectAll()
		End If
	End Sub
	
	Private Sub OpeRefYBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles OpeRefYBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			OpeRefYBox.Text = CStr(OpeRefYBox.Tag)
			OpeRefYBox.SelectAll()
		End If
	End Sub
	
	Private Sub OpeRefYBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OpeRefYBox.Leave
		Dim p As Double
		
		TempText = ""
		p = Val(OpeRefYBox.Text)
		If p = 0 Then
			OpeRefYBox.Text = VB6.Format(p, "0.000000")
		ElseIf System.Math.Abs(p) >= 100000 Or System.Math.Abs(p) < 0.00001 Then 
			OpeRefYBox.Text = VB6.Format(p, "0.000000E+00")
		Else
			OpeRefYBox.Text = VB6.Format(p, "0.000000")
		End If
		OpeRefYBox.Text = VB6.Format(OpeRefYBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	Private Sub OpeTargetBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpeTargetBox.Click
		OpeTargetBox.SelectAll()
	End Sub
	
	Private Sub OpeTargetBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpeTargetBox.Enter
		OpeTargetBox.Tag = OpeTargetBox.Text
		OpeTargetBox.SelectAll()
	End Sub
	
	Private Sub OpeTargetBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OpeTargetBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			' Up searches upward for the first visible box in the order jeOpeBox, jsOpeBox, RefY,
			' Obj. It falls back to the type combo, which is focused without a visibility check.
			Case System.Windows.Forms.Keys.Up
				If jeOpeBox.Visible = True Then
					jeOpeBox.Focus()
				Else
					If jsOpeBox.Visible = True Then
						jsOpeBox.Focus()
					Else
						If OpeRefYBox.Visible = True Then
							OpeRefYBox.Focus()
						Else
							If OpeObjBox.Visible = True Then
								OpeObjBox.Focus()
							Else
								OpeTypComboBox.Focus()
							End If
						End If
					End If
				End If
			Case System.Windows.Forms.Keys.Down
				OpeWeightBox.Focus()
			' Right moves to the mode combo only while that combo is visible; otherwise focus
			' stays in this box.
			Case System.Windows.Forms.Keys.Right
				If OpeTgtModeComboBox.Visible = True Then
					OpeTgtModeComboBox.Focus()
				End If
				
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	
	Private Sub OpeTargetBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OpeTargetBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ReturnKey As String
		Dim p As Double
		Dim KeyChar As String = Chr(KeyAscii)
		
		ReturnKey = Chr(13)
		
		Select Case KeyChar
			Case ReturnKey
				TempText = ""
				
				p = Val(OpeTargetBox.Text)
				If p = 0 Then
					OpeTargetBox.Text = VB6.Format(p, "0.000000")
				ElseIf System.Math.Abs(p) >= 100000 Or System.Math.Abs(p) < 0.00001 Then 
					OpeTargetBox.Text = VB6.Format(p, "0.000000E+00")
				Else
					OpeTargetBox.Text = VB6.Format(p, "0.000000")
				End If
				OpeTargetBox.Text = VB6.Format(OpeTargetBox.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				InpFloat(OpeTargetBox, 16, KeyChar, 1)
				KeyAscii = 0
		End Select
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			OpeTargetBox.SelectAll()
		End If
	End Sub
	
	Private Sub OpeTargetBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles OpeTargetBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			OpeTargetBox.Text = CStr(OpeTargetBox.Tag)
			OpeTargetBox.SelectAll()
		End If
	End Sub
	
	Private Sub OpeTargetBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OpeTargetBox.Leave
		Dim p As Double
		
		TempText = ""
		p = Val(OpeTargetBox.Text)
		If p = 0 Then
			OpeTargetBox.Text = VB6.Format(p, "0.000000")
		ElseIf System.Math.Abs(p) >= 100000 Or System.Math.Abs(p) < 0.00001 Then 
			OpeTargetBox.Text = VB6.Format(p, "0.000000E+00")
		Else
			OpeTargetBox.Text = VB6.Format(p, "0.000000")
		End If
		OpeTargetBox.Text = VB6.Format(OpeTargetBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	''' <summary>
	''' The body is empty, so keys in the mode combo get the ComboBox's own handling and cause no
	''' focus change from this code.
	''' </summary>
	Private Sub OpeTgtModeComboBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OpeTgtModeComboBox.KeyDown
	End Sub
End Class
