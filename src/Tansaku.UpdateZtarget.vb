' Handles the update button and the Ztarget text box on the Tansaku form. UpdateTh_Click refuses
' to run unless ThTemp(0) is positive. Otherwise it runs UpdTh with MIVIRO's "Lens" control
' hidden, shows it again, and closes LensMoveG, Hyouji and this form. The Ztarget handlers keep
' the box as a right-aligned 16-character number. Enter saves the text in Tag for Escape to
' restore, KeyPress filters typing and commits on Enter, and Leave clamps and reformats; KeyPress
' clears TempText, and Leave reads it to decide whether to check for zero.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class Tansaku
	Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
#End Region 

    Private Sub UpdateTh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UpdateTh.Click
        ' A zero or negative ThTemp(0) stops here after the message, so UpdTh is not called and no
        ' form is closed.
        If ThTemp(0) <= 0 Then
            If Language = "ENG" Then
                MsgBox("Th(0) of Lens Editor should be >0," & vbCrLf & "then Lens Editor not Updated", MsgBoxStyle.OKOnly, AppName)
            Else
                MsgBox("物体距離Th(0)が正値にならないので," & vbCrLf & "レンズエディタは更新されません。", MsgBoxStyle.OKOnly, AppName)
            End If
            Exit Sub
        End If
        'FPR_7_11
        'レンズエディタが表示されていたら隠す
        MIVIRO.Controls("Lens").Visible = False

        UpdTh()
        'FPR_7_11
        'レンズエディタを表示
        MIVIRO.Controls("Lens").Visible = True

        LensMoveG.Close()
        Hyouji.Close()
        Me.Close()
    End Sub

    Private Sub Ztarget_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ztarget.Click
        Ztarget.SelectAll()
    End Sub

	Private Sub Ztarget_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ztarget.Enter
		' KeyUp's Escape branch copies this saved text back into the box.
		Ztarget.Tag = Ztarget.Text 'save value when entering in tag for later comparison
		Ztarget.SelectAll()
	End Sub
	
	Private Sub Ztarget_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Ztarget.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		' KeyData keeps modifier flags above bit 16, so dividing by &H10000 turns Shift+key into
		' 1, Ctrl into 2 and Alt into 4.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Up goes to the field above, which depends on Mokuteki and Gunsu; Down and Right go to ExeCute.
		If (Mokuteki = 1) And (Gunsu = 2) Then
			If KeyCode = System.Windows.Forms.Keys.Up Then
				BariNbr.Focus()
				
			ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
				ExeCute.Focus()
			ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
				ExeCute.Focus()
				
			End If
		ElseIf (Mokuteki = 1) And (Gunsu = 3) Then 
			If KeyCode = System.Windows.Forms.Keys.Up Then
				BfGiven.Focus()
				
			ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
				ExeCute.Focus()
			ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
				ExeCute.Focus()
				
			End If
		ElseIf (Mokuteki = 1) And (Gunsu = 4) Then 
			If KeyCode = System.Windows.Forms.Keys.Up Then
				BfGiven.Focus()
				
			ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
				ExeCute.Focus()
			ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
				ExeCute.Focus()
				
			End If
			
		ElseIf Mokuteki = 2 Then 
			' With Mokuteki 2 no arrow key moves focus.
			Exit Sub
		ElseIf Mokuteki = 3 Then 
			If KeyCode = System.Windows.Forms.Keys.Up Then
				BariNbr.Focus()
				
			ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
				ExeCute.Focus()
			ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
				ExeCute.Focus()
				
			End If
			
		ElseIf Mokuteki = 4 Then 
			If KeyCode = System.Windows.Forms.Keys.Up Then
				CompeNbr.Focus()
				
			ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
				ExeCute.Focus()
			ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
				ExeCute.Focus()
				
			End If
		Else
			' Any other Mokuteki marks the key handled. Mokuteki 1 with a Gunsu other than 2 to 4
			' matches no branch and does nothing.
			eventArgs.Handled = True
		End If
		
	End Sub
	
	Private Sub Ztarget_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ztarget.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		Dim Temp As String = Chr(KeyAscii)
		' Enter commits the value. Every other character goes to InpFloat with a 16-character
		' limit, and KeyAscii 0 keeps it from reaching the box directly.
		Select Case Temp
			Case vbCr
				' Val reads only a leading number, so text like "abc" gives 0 and is rejected the
				' same way as a typed zero.
				ZtargetV = Val(Ztarget.Text)
				If Math.Abs(ZtargetV) = 0 Then
					If Language = "ENG" Then
						MsgBox("Zero is invalid.", MsgBoxStyle.OKOnly, AppName)
					Else
						MsgBox("ゼロ値は不適切です。", MsgBoxStyle.OKOnly, AppName)
					End If
					
					KeyAscii = 0
					TempText = ""
					Ztarget.SelectAll()
					' The Escape key triggers KeyUp, which restores the text saved in Tag on
					' entry.
					SendKeys.Send("{ESC}")
					KeyAscii = 0
					Kekka.Image = Nothing
					Exit Sub
				End If
				TempText = ""
				
				ZtargetV = Val(Ztarget.Text)
				
				Dim UnitV As String
				UnitV = VB6.Format(ZtargetV, "0.000000")
				If ZtargetV = 0 Then
					Ztarget.Text = VB6.Format(ZtargetV, "0.000000")
				Else
					' 0.00001 * 10 ^ 10 is 100000, so 123456 becomes "1.234560E+05" and 0.000001
					' becomes "1.000000E-06", while 0.5 stays "0.500000".
					If Math.Abs(ZtargetV) >= 0.00001 * 10 ^ 10 Or Math.Abs(ZtargetV) <= 0.00001 Then
						Ztarget.Text = VB6.Format(ZtargetV, "0.000000E+00")
						
					Else
						Ztarget.Text = VB6.Format(ZtargetV, "0.000000")
					End If
				End If
				' Each "@" fills from the right, so "0.500000" gets eight leading spaces to make
				' 16 characters.
				Ztarget.Text = VB6.Format(Ztarget.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
				
			Case Else
				InpFloat(Ztarget, 16, Temp, 1)
				KeyAscii = 0
		End Select
		
		' Both branches set KeyAscii to 0, so every keystroke is suppressed and the box is
		' reselected.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			Ztarget.SelectAll()
		End If
		
	End Sub
	
    Private Sub Ztarget_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Ztarget.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Ztarget.Text = Ztarget.Tag
            Ztarget.SelectAll()

        End If

    End Sub

	Private Sub Ztarget_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ztarget.Leave
		' The zero check runs only when TempText is set. If focus is still on Ztarget, the code
		' goes on to reformat; otherwise it restores TempText and sends focus back.
		If TempText <> "" Then
			ZtargetV = Val(Ztarget.Text)
			If Math.Abs(ZtargetV) = 0 Then
				
				If Language = "ENG" Then
					MsgBox("Zero is Invalid.", MsgBoxStyle.OKOnly, AppName)
				Else
					MsgBox("ゼロ値は不適切です。", MsgBoxStyle.OKOnly, AppName)
				End If
				If Me.ActiveControl.Name = "Ztarget" Then
					
				Else
					Ztarget.Text = TempText
					TempText = ""
					Ztarget.Focus()
					Ztarget.SelectAll()
					SendKeys.Send("{ESC}")
					Exit Sub
				End If
			End If
		End If
		TempText = ""
		
		
		ZtargetV = Val(Ztarget.Text)
		
		' Values are clamped to ±1e15 before formatting.
		If ZtargetV > 1000000000000000.0# Then 'target精度は小さな数を要求される。0.01 10^-8単位まで位相差は要求されるのだろう
			ZtargetV = 1000000000000000.0#
		ElseIf ZtargetV < -1000000000000000.0# Then 
			ZtargetV = -1000000000000000.0#
		End If
		
		Ztarget.Text = VB6.Format(ZtargetV, "0.000000")
		If ZtargetV = 0 Then
		ElseIf Math.Abs(ZtargetV) >= 0.00001 * 10 ^ 10 Or Math.Abs(ZtargetV) < 0.00001 Then 
			Ztarget.Text = VB6.Format(ZtargetV, "0.000000E+00")
		Else
		End If
		Ztarget.Text = VB6.Format(Ztarget.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	
End Class
