' Lets the user set or remove a paraxial solve target on one lens surface, chosen by the globals
' iSolvType and iSolvSurf. Load disables MIVIRO (and LensDrawG when LensDrawnFlag is 1), localizes
' the labels and fills EntryNbrBox from PUY or ThSolV. EntryNbrBox keystrokes go through
' DEFINI.InpFloat, and pressing Enter or leaving the box reformats the number into a right-aligned
' 16-character field. Setup writes the value and a flag of 1 into CvSolV/iSolvCv or
' ThSolV/iSolvTh, calls ConfirmE and moves focus to the matching cell of MIVIRO.Lens. Remove
' zeroes the same pair and blanks the neighbouring grid cell. FormClosed re-enables the main
' windows and saves the dialog's offset for the next opening.
Option Strict Off
Option Explicit On
''' <summary>
''' Modeless-style dialog that sets or removes a curvature (iSolvType 1) or thickness (iSolvType 2)
''' solve on surface iSolvSurf. While it is open, MIVIRO and LensDrawG are disabled.
''' </summary>
Friend Class SolveOption
	Inherits System.Windows.Forms.Form
	Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
		
		Me.Close()
	End Sub
	
	''' <summary>
	''' Arrow keys move focus between the controls: Left goes back to Reset and Up returns to the
	''' entry box; the handlers for Setup and Reset cover the rest of the chain.
	''' </summary>
	Private Sub CancelButton_Renamed_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CancelButton_Renamed.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		If KeyCode = System.Windows.Forms.Keys.Left Then
			Reset.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
			EntryNbrBox.Focus()
		End If
	End Sub
	
	Public Sub Close_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Close_Renamed.Click
		
		Me.Close()
	End Sub
	
	Private Sub EntryNbrBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntryNbrBox.Click
		
		EntryNbrBox.SelectAll()
	End Sub
	
	Private Sub EntryNbrBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntryNbrBox.Enter
		
		' The text present on entry is kept in Tag so that Escape in EntryNbrBox_KeyUp can put it
		' back.
		EntryNbrBox.Tag = EntryNbrBox.Text
		EntryNbrBox.SelectAll()
	End Sub
	
	Private Sub EntryNbrBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EntryNbrBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		' Down is the only way out of the box by arrow key. Every other key is flagged handled
		' here, and typed characters are processed in KeyPress instead.
		If KeyCode = System.Windows.Forms.Keys.Down Then
			SetteiButton.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub EntryNbrBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EntryNbrBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		Dim KeyStr As String = Chr(KeyAscii)
		Dim st As String = vbBack
		
		Select Case KeyStr
			' Enter reformats the parsed value. For example, 0.5 gives "0.500000", 123456 gives
			' "1.234560E+05" and 0.000002 gives "2.000000E-06"; zero is tested first so it is not
			' sent to the exponent form by the < 0.00001 test.
			Case vbCr
				
				DEFINI.TempText = ""
				EntryNBrV = Val(EntryNbrBox.Text)
				If EntryNBrV = 0 Then
					EntryNbrBox.Text = VB6.Format(EntryNBrV, "0.000000")
				ElseIf System.Math.Abs(EntryNBrV) >= 100000 Or System.Math.Abs(EntryNBrV) < 0.00001 Then 
					EntryNbrBox.Text = VB6.Format(EntryNBrV, "0.000000E+00")
				Else
					EntryNbrBox.Text = VB6.Format(EntryNBrV, "0.000000")
				End If
				' Each "@" placeholder fills from the right, so the text is right-aligned in 16
				' characters. For example, "0.500000" gets eight leading spaces.
				EntryNbrBox.Text = VB6.Format(EntryNbrBox.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				' Every character other than Enter is passed to DEFINI.InpFloat with width 16.
				' KeyAscii is then zeroed, so the TextBox never inserts the key itself.
				DEFINI.InpFloat(EntryNbrBox, 16, KeyStr, 1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			EntryNbrBox.SelectAll()
		End If
	End Sub
	
	Private Sub EntryNbrBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EntryNbrBox.KeyUp
		If e.KeyCode = Keys.Escape Then
			EntryNbrBox.Text = CStr(EntryNbrBox.Tag)
			EntryNbrBox.SelectAll()
		End If
	End Sub
	
	Private Sub EntryNbrBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EntryNbrBox.Leave
		' The box is reformatted on leaving only when TempText is non-empty. Here the upper limit
		' for the exponent form is 9999999.99999 rather than 100000, so 500000 shows as
		' "500000.000000" on leaving but as "5.000000E+05" after Enter.
		If TempText <> "" Then
			TempText = ""
			EntryNBrV = Val(EntryNbrBox.Text)
			If EntryNBrV = 0 Then
				EntryNbrBox.Text = VB6.Format(EntryNBrV, "0.000000")
			ElseIf System.Math.Abs(EntryNBrV) >= 9999999.99999 Or System.Math.Abs(EntryNBrV) < 0.00001 Then 
				EntryNbrBox.Text = VB6.Format(EntryNBrV, "0.000000E+00")
			Else
				EntryNbrBox.Text = VB6.Format(EntryNBrV, "0.000000")
			End If
			EntryNbrBox.Text = VB6.Format(EntryNbrBox.Text, "@@@@@@@@@@@@@@@@")
		Else
		End If
	End Sub
	
	Private Sub SolveOption_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim SPrompt, MSg As String
		Dim SetteiLabel, Remove, Cancel_Renamed As String
		
		Dim Fi As New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
		
		' The help file is looked for in an hlp folder beside the running executable.
		HelpProvider1.HelpNamespace = Fi.Directory.FullName & "\hlp\MIVIRO.chm" 'PCにインストール時
		HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TopicId)
		HelpProvider1.SetHelpKeyword(Me, "2")

        MIVIRO.Enabled = False
		If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
		
		' Manual is needed so that the Top and Left set below are kept. OutSLY and OutSLX are the
		' offsets saved in FormClosed, so the dialog reopens at the same place relative to MIVIRO.
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Top = MIVIRO.Top + OutSLY
		Me.Left = MIVIRO.Left + OutSLX
		
		If Language = "ENG" Then 
			Close_Renamed.Text = "Close"
			Help.Text = "Help"
			SetteiLabel = "Setup"
			Remove = "Remove"
			Cancel_Renamed = "Cancel"
		Else
			Close_Renamed.Text = "閉じる"
			Help.Text = "ヘルプ"
			SetteiLabel = "設定"
			Remove = "解除"
			Cancel_Renamed = "キャンセル"
		End If
		
		SetteiButton.Text = SetteiLabel
		Reset.Text = Remove
		CancelButton_Renamed.Text = Cancel_Renamed
		
		' Only types 1 and 2 are handled. Any other value leaves the title, the prompts and
		' EntryNbrBox as they were in the designer.
		If iSolvType = 1 Then 
			If Language = "ENG" Then 
				Me.Text = "Solve for radius of curvature"
				SPrompt = "Solve the radius of curvature at surface " & VB6.Format(iSolvSurf, "0") & " to yield "
				SPrompt = SPrompt & "the indicated value for the slope PU of paraxial axial ray."
				SPrompt = SPrompt & ""
				
				MIdashiLabel.Text = SPrompt
				MSg = "'Solve option' is removed by the [Remove] button below or direct input of the value to the applicable cell in Lens Editor."
				Label1.Text = MSg
				Label2.Text = "Indicate slope value PU"
				
			Else
				Me.Text = "頂点曲率半径のソルブ指定"
				SPrompt = "第" & VB6.Format(iSolvSurf, "0") & "面の頂点曲率半径を"
				SPrompt = SPrompt & "近軸軸上光線の射出傾角が下欄の指示値になるように"
				SPrompt = SPrompt & "決定します"
				
				MIdashiLabel.Text = SPrompt
				MSg = "既存のソルブ指定は、下記の[解除]ボタンまたはレンズエディタでの曲率半径欄へ値を直接入力することによって解除されます。"
				Label1.Text = MSg
				Label2.Text = "射出傾角PUの値"
			End If
			
			' The curvature case starts from PUY of the surface, while Setup stores the entered
			' value in CvSolV.
			EntryNBrV = PUY(iSolvSurf)
			
			If EntryNBrV = 0 Then
				EntryNbrBox.Text = VB6.Format(EntryNBrV, "0.000000")
			ElseIf System.Math.Abs(EntryNBrV) >= 100000 Or System.Math.Abs(EntryNBrV) < 0.00001 Then 
				EntryNbrBox.Text = VB6.Format(EntryNBrV, "0.000000E+00")
			Else
				EntryNbrBox.Text = VB6.Format(EntryNBrV, "0.000000")
			End If
			EntryNbrBox.Text = VB6.Format(EntryNbrBox.Text, "@@@@@@@@@@@@@@@@")
			
		ElseIf iSolvType = 2 Then 
			'面間隔のソルブ指定
			If Language = "ENG" Then 
				Me.Text = "Solve for Thickness"
				SPrompt = "Solve the thickness at surface " & VB6.Format(iSolvSurf, "0") & " to yield "
				SPrompt = SPrompt & "the indicated value for the height PY of paraxial axial ray at the next surface."
				SPrompt = SPrompt & ""
				MIdashiLabel.Text = SPrompt
				MSg = "'Solve option' is removed by the [Remove] button below or direct input of the value to the applicable cell in Lens Editor."
				Label1.Text = MSg
				Label2.Text = "Indicate height value PY"
			Else
				Me.Text = "面間隔のソルブ指定"
				SPrompt = "第" & VB6.Format(iSolvSurf, "0") & "面の面間隔を"
				SPrompt = SPrompt & "近軸軸上光線の次面での高さPYが下欄の指示値になるように"
				SPrompt = SPrompt & "決定します"
				MIdashiLabel.Text = SPrompt
				MSg = "既存のソルブ指定は、下記の[解除]ボタンまたはレンズエディタで面間隔欄へ値を直接入力することによって解除されます。"
				Label1.Text = MSg
				Label2.Text = "高さPYの値"
			End If
			' The thickness case starts from the stored ThSolV target; it is converted to text and
			' parsed back with Val.
			EntryNBrV = Val(CStr(ThSolV(iSolvSurf)))
			If EntryNBrV = 0 Then
				EntryNbrBox.Text = VB6.Format(EntryNBrV, "0.000000")
			ElseIf System.Math.Abs(EntryNBrV) >= 100000 Or System.Math.Abs(EntryNBrV) < 0.00001 Then 
				EntryNbrBox.Text = VB6.Format(EntryNBrV, "0.000000E+00")
			Else
				EntryNbrBox.Text = VB6.Format(EntryNBrV, "0.000000")
			End If
			EntryNbrBox.Text = VB6.Format(EntryNbrBox.Text, "@@@@@@@@@@@@@@@@")
		End If
	End Sub
	
	Private Sub SolveOption_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' The offset from MIVIRO is saved so that Load can restore it. For example, a dialog Top
		' of 300 with MIVIRO at 100 stores 200, and the dialog reopens 200 below wherever MIVIRO
		' is then.
		OutSLY = Me.Top - MIVIRO.Top
		OutSLX = Me.Left - MIVIRO.Left

        MIVIRO.Enabled = True
		If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
	End Sub
	
	Public Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
        ' Sends a key-down and then, with flag &H2, a key-up for key code 112 through KeybdEvent.
        ' HelpProvider1, set up in Load with topic keyword "2", answers help requests on this
        ' form.
        Call KeybdEvent(112, 0, 0, 0)
        Call KeybdEvent(112, 0, &H2, 0)
    End Sub
	
	Private Sub SetteiButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SetteiButton.Click
		Dim I As Short
		Dim KeyCode As Short
		Dim KeyAscii As Short
		
		I = iSolvSurf
		
		Dim EntryP As Double
		' Val skips the leading spaces added by the "@" padding. Empty or non-numeric text yields
		' 0, and that 0 is stored as the target.
		EntryP = Val(EntryNbrBox.Text)
		
		If iSolvType = 1 Then 
			iSolvCv(I) = 1
			CvSolV(I) = EntryP
		ElseIf iSolvType = 2 Then 
			iSolvTh(I) = 1
			ThSolV(I) = EntryP
		End If
		' KeyCode and KeyAscii are both 0 when passed, so KeyAscii stays 0 unless ConfirmE changes
		' it.
		Call ConfirmE(KeyCode, KeyAscii)
		
		' MIVIRO.Lens is re-enabled only when ConfirmE leaves KeyAscii nonzero. Column 0 is the
		' radius cell and column 2 the thickness cell.
		If KeyAscii <> 0 Then 
			If iSolvType = 1 Then MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(0, I)
			If iSolvType = 2 Then MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(2, I)
			MIVIRO.Lens.Enabled = True
			MIVIRO.Lens.Focus()
		Else
			If iSolvType = 1 Then MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(0, I)
			If iSolvType = 2 Then MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(2, I)
			MIVIRO.Lens.Focus()
		End If
	End Sub
	
	Private Sub SetteiButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SetteiButton.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		' Right moves on to Reset and Up returns to the entry box.
		If KeyCode = System.Windows.Forms.Keys.Right Then
			Reset.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
			EntryNbrBox.Focus()
		End If
	End Sub
	
	Private Sub Reset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Reset.Click
		Dim I As Short
		
		' The surface index is taken before Close and used for all the array and grid updates that
		' follow.
		I = iSolvSurf
		Me.Close()

        MIVIRO.Lens.Enabled = True
		If iSolvType = 1 Then 
			iSolvCv(I) = 0
			CvSolV(I) = 0
			' Removing a curvature solve blanks column 1 with a single space and clears the flag
			' and the value. Column 0, the radius cell, then receives focus.
			MIVIRO.Lens.Item(1, I).Value = " "
			MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(0, I)
		ElseIf iSolvType = 2 Then 
			iSolvTh(I) = 0
			ThSolV(I) = 0
			' Removing a thickness solve blanks column 3 the same way and focuses column 2, the
			' thickness cell.
			MIVIRO.Lens.Item(3, I).Value = " "
			MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(2, I)
		End If
		MIVIRO.Lens.Focus()
		
	End Sub
	
	Private Sub Reset_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Reset.KeyDown
		Dim KeyCode As Short = e.KeyCode
		Dim Shift As Short = e.KeyData \ &H10000
		
		' Right moves to Cancel, Left moves to Setup and Up returns to the entry box.
		If KeyCode = System.Windows.Forms.Keys.Right Then
			CancelButton_Renamed.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
			EntryNbrBox.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Left Then 
			SetteiButton.Focus()
		End If
	End Sub
End Class
