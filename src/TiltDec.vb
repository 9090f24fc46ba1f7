' Edits the decenter and tilt settings of one surface, picked by number in NbrSurf. Arrow keys
' move focus between the fields. Enter, or leaving a numeric box, rewrites its text as a
' fixed-width number, and every other key is passed to InpFloat or InpInt and then swallowed. OK
' writes the boxes into the shared DEC, TILT and ITILT arrays at that surface's index, and Delete
' zeroes those entries. Both then call SetSPcom, close the form and copy SPCom for the surface
' into MIVIRO's "Lens" control. Every way out of the form sets MIVIRO.Enabled back to True.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class TiltDec
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Up and Down keys give AlphaBox a fixed place in the arrow-key chain: Up goes to DecYbox and
	''' Down goes to OK_Button.
	''' </summary>
	Private Sub AlphaBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles AlphaBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			'画面項目移動（下）
			Case System.Windows.Forms.Keys.Down
				OK_Button.Focus()
				'画面項目移動修飾（上）
			Case System.Windows.Forms.Keys.Up
				DecYbox.Focus()
		End Select
	End Sub
	
	''' <summary>
	''' Every numeric box shares this KeyPress pattern. Enter normalises the box's text in place,
	''' and any other key is given to InpFloat. Either way the key is marked handled, so the TextBox
	''' never inserts the character itself.
	''' </summary>
	Private Sub AlphaBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AlphaBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim sKey As String = Chr(KeyAscii)
		Select Case sKey
			Case vbCr
				
				TempText = ""
				' Val reads the leading number and ignores spaces, so text padded by an earlier
				' pass still parses. Empty or non-numeric text gives 0.
				Dim Work1 As Double = Val(AlphaBox.Text)
				Dim WorkValue As String
				' Zero is tested first so it does not fall into the tiny-magnitude branch below
				' and come out in exponent form.
				If Work1 = 0 Then
					WorkValue = VB6.Format(Work1, "0.000000")
				ElseIf (System.Math.Abs(Work1) >= 100000) Or (System.Math.Abs(Work1) < 0.00001) Then 
					WorkValue = VB6.Format(Work1, "0.00000E+00")
				Else
					' All other values keep six decimals. For example, 12.5 becomes "12.500000"
					' and -0.5 becomes "-0.500000".
					WorkValue = VB6.Format(Work1, "####0.000000")
				End If
				' Sixteen @ placeholders right-align the text in a 16-character field. For
				' example, "12.500000" (9 characters) gets 7 leading spaces.
				AlphaBox.Text = VB6.Format(WorkValue, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				' The arguments passed are the box, a width of 16, the typed character and 1.
				' Because the key is swallowed below, any change this keystroke makes to the text
				' has to come from this call.
				Call InpFloat(AlphaBox, 16, sKey, 1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		' Setting KeyAscii to 0 in both branches makes every key handled here, including Enter.
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Repeats the Enter formatting, so the text is normalised even when focus leaves by mouse or
	''' Tab without Enter being pressed.
	''' </summary>
	Private Sub AlphaBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AlphaBox.Leave
		TempText = ""
		Dim Work1 As Double = Val(AlphaBox.Text)
		Dim WorkValue As String
		If Work1 = 0 Then
			WorkValue = VB6.Format(Work1, "0.000000")
		ElseIf (System.Math.Abs(Work1) >= 100000) Or (System.Math.Abs(Work1) < 0.00001) Then 
			WorkValue = VB6.Format(Work1, "0.00000E+00")
		Else
			WorkValue = VB6.Format(Work1, "####0.000000")
		End If
		AlphaBox.Text = VB6.Format(WorkValue, "@@@@@@@@@@@@@@@@")
	End Sub
	
	''' <summary>
	''' BetaBox sits between AlphaBox (Up) and GammaBox (Down).
	''' </summary>
	Private Sub BetaBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BetaBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			'画面項目移動（下）
			Case System.Windows.Forms.Keys.Down
				GammaBox.Focus()
				'画面項目移動修飾（上）
			Case System.Windows.Forms.Keys.Up
				AlphaBox.Focus()
			Case Else
				
		End Select
	End Sub
	
	''' <summary>
	''' Same Enter and other-key handling as AlphaBox_KeyPress, applied to BetaBox.
	''' </summary>
	Private Sub BetaBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BetaBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim sKey As String = Chr(KeyAscii)
		Select Case sKey
			Case vbCr
				
				TempText = ""
				Dim Work1 As Double = Val(BetaBox.Text)
				Dim WorkValue As String
				If Work1 = 0 Then
					WorkValue = VB6.Format(Work1, "0.000000")
				ElseIf (System.Math.Abs(Work1) >= 100000) Or (System.Math.Abs(Work1) < 0.00001) Then 
					WorkValue = VB6.Format(Work1, "0.00000E+00")
				Else
					WorkValue = VB6.Format(Work1, "####0.000000")
				End If
				BetaBox.Text = VB6.Format(WorkValue, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				Call InpFloat(BetaBox, 16, sKey, 1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Same normalisation as AlphaBox_Leave, for BetaBox.
	''' </summary>
	Private Sub BetaBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BetaBox.Leave
		TempText = ""
		Dim Work1 As Double = Val(BetaBox.Text)
		Dim WorkValue As String
		If Work1 = 0 Then
			WorkValue = VB6.Format(Work1, "0.000000")
		ElseIf (System.Math.Abs(Work1) >= 100000) Or (System.Math.Abs(Work1) < 0.00001) Then 
			WorkValue = VB6.Format(Work1, "0.00000E+00")
		Else
			WorkValue = VB6.Format(Work1, "####0.000000")
		End If
		BetaBox.Text = VB6.Format(WorkValue, "@@@@@@@@@@@@@@@@")
	End Sub
	
	''' <summary>
	''' From Cancel, Left and Right step across the button row and Up returns to AlphaBox.
	''' </summary>
	Private Sub Cancel_Button_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Cancel_Button.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			'画面項目移動（左）
			Case System.Windows.Forms.Keys.Left
				OK_Button.Focus()
				'画面項目移動（上）
			Case System.Windows.Forms.Keys.Up
				AlphaBox.Focus()
				'画面項目移動（右）
			Case System.Windows.Forms.Keys.Right
				Delete_Button.Focus()
			Case Else
				
		End Select
	End Sub
	
	''' <summary>
	''' No arrow handler in this form moves focus into DecXbox. From it, Down goes to AlphaBox and
	''' Up to DecYbox.
	''' </summary>
	Private Sub DecXbox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DecXbox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			'画面項目移動（下）
			Case System.Windows.Forms.Keys.Down
				AlphaBox.Focus()
				'画面項目移動修飾（上）
			Case System.Windows.Forms.Keys.Up
				DecYbox.Focus()
			Case Else
				
		End Select
	End Sub
	
	Private Sub DecXbox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DecXbox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim sKey As String = Chr(KeyAscii)
		Select Case sKey
			Case vbCr
				
				TempText = ""
				Dim Work1 As Double = Val(DecXbox.Text)
				Dim WorkValue As String
				If Work1 = 0 Then
					WorkValue = VB6.Format(Work1, "0.000000")
				ElseIf (System.Math.Abs(Work1) >= 100000) Or (System.Math.Abs(Work1) < 0.00001) Then 
					WorkValue = VB6.Format(Work1, "0.00000E+00")
				Else
					WorkValue = VB6.Format(Work1, "####0.000000")
				End If
				DecXbox.Text = VB6.Format(WorkValue, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				Call InpFloat(DecXbox, 16, sKey, 1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DecXbox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DecXbox.Leave
		TempText = ""
		Dim Work1 As Double = Val(DecXbox.Text)
		Dim WorkValue As String
		If Work1 = 0 Then
			WorkValue = VB6.Format(Work1, "0.000000")
		ElseIf (System.Math.Abs(Work1) >= 100000) Or (System.Math.Abs(Work1) < 0.00001) Then 
			WorkValue = VB6.Format(Work1, "0.00000E+00")
		Else
			WorkValue = VB6.Format(Work1, "####0.000000")
		End If
		DecXbox.Text = VB6.Format(WorkValue, "@@@@@@@@@@@@@@@@")
	End Sub
	
	''' <summary>
	''' Up returns to whichever tilt option is currently checked, so focus lands on the chosen
	''' option.
	''' </summary>
	Private Sub DecYbox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DecYbox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			'画面項目移動（下）
			Case System.Windows.Forms.Keys.Down
				AlphaBox.Focus()
				'画面項目移動修飾（上）
			Case System.Windows.Forms.Keys.Up
				If TiltSelButton.Checked Then
					TiltSelButton.Focus()
				Else
					RtiltSelButton.Focus()
				End If
			Case Else
				
		End Select
	End Sub
	
	Private Sub DecYbox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DecYbox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim sKey As String = Chr(KeyAscii)
		Select Case sKey
			Case vbCr
				
				TempText = ""
				Dim Work1 As Double = Val(DecYbox.Text)
				Dim WorkValue As String
				If Work1 = 0 Then
					WorkValue = VB6.Format(Work1, "0.000000")
				ElseIf (System.Math.Abs(Work1) >= 100000) Or (System.Math.Abs(Work1) < 0.00001) Then 
					WorkValue = VB6.Format(Work1, "0.00000E+00")
				Else
					WorkValue = VB6.Format(Work1, "####0.000000")
				End If
				DecYbox.Text = VB6.Format(WorkValue, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				Call InpFloat(DecYbox, 16, sKey, 1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DecYbox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DecYbox.Leave
		TempText = ""
		Dim Work1 As Double = Val(DecYbox.Text)
		Dim WorkValue As String
		If Work1 = 0 Then
			WorkValue = VB6.Format(Work1, "0.000000")
		ElseIf (System.Math.Abs(Work1) >= 100000) Or (System.Math.Abs(Work1) < 0.00001) Then 
			WorkValue = VB6.Format(Work1, "0.00000E+00")
		Else
			WorkValue = VB6.Format(Work1, "####0.000000")
		End If
		DecYbox.Text = VB6.Format(WorkValue, "@@@@@@@@@@@@@@@@")
	End Sub
	
	''' <summary>
	''' Label7's help text is rebuilt each time the form becomes active. It describes the Y decenter
	''' as a shift along Y and the alpha tilt as a counter-clockwise rotation about X, measured in
	''' degrees.
	''' </summary>
	Private Sub TiltDec_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		Dim HELPmsg As String
		HELPmsg = "各面ローカル座興系のY方向の偏芯量を指定します。"
		HELPmsg = HELPmsg & "Y-ディセンタは、Y軸方向へのシフト量です。"
		HELPmsg = HELPmsg & "α-ティルトは、X軸の周りの回転で、反時計回りを正とし、度単位で測ります。"
		Label7.Text = HELPmsg
	End Sub
	
	''' <summary>
	''' Runs on every close path, including the window's own close box, so MIVIRO is re-enabled even
	''' when no button was used.
	''' </summary>
	Private Sub TiltDec_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		MIVIRO.Enabled = True
	End Sub
	
	Private Sub GammaBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles GammaBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			'画面項目移動（下）
			Case System.Windows.Forms.Keys.Down
				OK_Button.Focus()
				'画面項目移動修飾（上）
			Case System.Windows.Forms.Keys.Up
				BetaBox.Focus()
			Case Else
				
		End Select
	End Sub
	
	Private Sub GammaBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GammaBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim sKey As String = Chr(KeyAscii)
		Select Case sKey
			Case vbCr
				
				TempText = ""
				Dim Work1 As Double = Val(GammaBox.Text)
				Dim WorkValue As String
				If Work1 = 0 Then
					WorkValue = VB6.Format(Work1, "0.000000")
				ElseIf (System.Math.Abs(Work1) >= 100000) Or (System.Math.Abs(Work1) < 0.00001) Then 
					WorkValue = VB6.Format(Work1, "0.00000E+00")
				Else
					WorkValue = VB6.Format(Work1, "####0.000000")
				End If
				GammaBox.Text = VB6.Format(WorkValue, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				Call InpFloat(GammaBox, 16, sKey, 1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub GammaBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GammaBox.Leave
		TempText = ""
		Dim Work1 As Double = Val(GammaBox.Text)
		Dim WorkValue As String
		If Work1 = 0 Then
			WorkValue = VB6.Format(Work1, "0.000000")
		ElseIf (System.Math.Abs(Work1) >= 100000) Or (System.Math.Abs(Work1) < 0.00001) Then 
			WorkValue = VB6.Format(Work1, "0.00000E+00")
		Else
			WorkValue = VB6.Format(Work1, "####0.000000")
		End If
		GammaBox.Text = VB6.Format(WorkValue, "@@@@@@@@@@@@@@@@")
	End Sub
	
	''' <summary>
	''' Down from the surface number goes to the checked tilt option, matching DecYbox's Up key.
	''' </summary>
	Private Sub NbrSurf_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NbrSurf.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			'画面項目移動（下）
			Case System.Windows.Forms.Keys.Down
				If TiltSelButton.Checked Then
					TiltSelButton.Focus()
				Else
					RtiltSelButton.Focus()
				End If
			Case Else
				
		End Select
	End Sub
	
	''' <summary>
	''' Unlike the numeric boxes, Enter here is not swallowed.
	''' </summary>
	Private Sub NbrSurf_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NbrSurf.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim sKey As String = Chr(KeyAscii)
		Select Case sKey
                    Case vbCr
                        ' Moving focus away fires NbrSurf_Leave. If the number is out of range,
                        ' that handler sends focus straight back.
                        DecYbox.Focus()
                    Case Else
                        ' Other keys are handed to InpInt with a width of 5 and then swallowed.
                        Call InpInt(NbrSurf, 5, sKey)
                        KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub NbrSurf_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NbrSurf.Leave
		Dim WorkValue2 As String
		' Right-aligns the typed text in five characters before it is validated.
		WorkValue2 = VB6.Format(NbrSurf.Text, "@@@@@")
		NbrSurf.Text = WorkValue2
		Dim NSurf As Integer
		' Val skips the padding. Blank text yields 0, which the range check below rejects.
		NSurf = Val(WorkValue2)

        ' Valid surface numbers
        ' run from 1 to Msurf - 1, and focus is sent back until one is entered.
        If NSurf < 1 OrElse NSurf > Msurf - 1 Then
            MsgBox("面番号が適切ではありません", MsgBoxStyle.OkOnly, AppName)
            NbrSurf.Focus()
        Else
        End If
    End Sub
	
	''' <summary>
	''' Closing also fires TiltDec_FormClosed, which sets the same flag again.
	''' </summary>
	Private Sub Cancel_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel_Button.Click
		Me.Close()
		MIVIRO.Enabled = True
	End Sub
	
	''' <summary>
	''' Clears all five values and the ITILT mode for the surface. The confirmation box is shown
	''' only after the arrays have already been changed.
	''' </summary>
	Private Sub Delete_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Delete_Button.Click
		' The surface index comes straight from NbrSurf's text. NbrSurf_Leave is the only range
		' check on it.
		Dim NSurf As Short = Val(NbrSurf.Text)
		ITILT(NSurf) = 0
		DEC(NSurf, 1) = 0
		DEC(NSurf, 2) = 0
		TILT(NSurf, 1) = 0
		TILT(NSurf, 2) = 0
		TILT(NSurf, 3) = 0
		' SetSPcom runs after the zeroing and before SPCom(NSurf) is read below, so it sees the
		' cleared values.
		SetSPcom(NSurf)
		MsgBox("第" & NSurf & "面の偏芯データを削除します", MsgBoxStyle.OkOnly, AppName)
		Me.Close()
		' Looks up the "Lens" control by name on MIVIRO and replaces its text with SPCom(NSurf).
		MIVIRO.Controls.Item("Lens").Text = SPCom(NSurf)
		MIVIRO.Enabled = True
	End Sub
	
	''' <summary>
	''' Stores the five boxes for the surface, chooses the ITILT mode from the radio buttons,
	''' refreshes SPCom, then closes and returns control to MIVIRO.
	''' </summary>
	Private Sub OK_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK_Button.Click
		Dim NSurf As Short = Val(NbrSurf.Text)
		' Index 1 of DEC takes the Y box and index 2 the X box. TILT indexes 1 to 3 take alpha,
		' beta and gamma in that order.
		DEC(NSurf, 1) = Val(DecYbox.Text)
		DEC(NSurf, 2) = Val(DecXbox.Text)
		TILT(NSurf, 1) = Val(AlphaBox.Text)
		TILT(NSurf, 2) = Val(BetaBox.Text)
		TILT(NSurf, 3) = Val(GammaBox.Text)
		' ITILT is written only when at least one value is nonzero. For example, DecY = 0.5 with
		' the rest zero enters this block. With all five values at zero, ITILT keeps whatever
		' value it had.
		If (DEC(NSurf, 1) <> 0 Or DEC(NSurf, 2) <> 0 Or TILT(NSurf, 1) <> 0 Or TILT(NSurf, 2) <> 0) Or TILT(NSurf, 3) <> 0 Then
			' TiltSelButton stores 1 and RtiltSelButton stores -1. If neither is checked, ITILT is
			' not changed here.
			If TiltSelButton.Checked Then
				ITILT(NSurf) = 1
			End If
			If RtiltSelButton.Checked Then
				ITILT(NSurf) = -1
			End If
		End If
		' SPCom(NSurf) is rebuilt from the newly stored values before it is copied to the Lens
		' control.
		SetSPcom(NSurf)
		Me.Close()
		MIVIRO.Controls.Item("Lens").Text = SPCom(NSurf)
		MIVIRO.Enabled = True
	End Sub
	
	''' <summary>
	''' From OK, Right goes to Cancel and Up goes back to AlphaBox.
	''' </summary>
	Private Sub OK_Button_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OK_Button.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			'画面項目移動（右）
			Case System.Windows.Forms.Keys.Right
				Cancel_Button.Focus()
				'画面項目移動修飾（上）
			Case System.Windows.Forms.Keys.Up
				AlphaBox.Focus()
			Case Else
				
		End Select
	End Sub
	
	''' <summary>
	''' Both tilt options share this navigation: Up goes to NbrSurf and Down goes to DecYbox.
	''' </summary>
	Private Sub RtiltSelButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RtiltSelButton.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			'画面項目移動（上）
			Case System.Windows.Forms.Keys.Up
				NbrSurf.Focus()
				'画面項目移動（下）
			Case System.Windows.Forms.Keys.Down
				DecYbox.Focus()
			Case Else
				
		End Select
	End Sub
	
	''' <summary>
	''' Same navigation as RtiltSelButton_KeyDown, so the arrow path does not depend on which option
	''' is checked.
	''' </summary>
	Private Sub TiltSelButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TiltSelButton.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			'画面項目移動（上）
			Case System.Windows.Forms.Keys.Up
				NbrSurf.Focus()
				'画面項目移動（下）
			Case System.Windows.Forms.Keys.Down
				DecYbox.Focus()
			Case Else
				
		End Select
	End Sub

End Class
