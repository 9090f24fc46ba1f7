' Sets up, runs and closes the dialog for Nelder-Mead Simplex or Global Explorer optimization, and
' handles its menus and the N1 scope box. Load saves the current state to _BeforeOpt.bak and
' builds the optimization tables. It then lays out and labels the form from GEflag and Language,
' and places the form at the offset from MIVIRO saved at the last close. FormClosed saves that
' offset again, re-enables MIVIRO and the lens drawing, and closes OptimHyouji. The reset menu and
' the N1 box handlers share one number format: fixed six decimals or scientific, right-aligned in
' 16 characters.
Partial Friend Class NelderMeadOptim
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Private Sub NelderMeadOptim_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim HelpPath As New IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
		' The help file path is built from the executable's folder rather than the working
		' directory, so help is found wherever the program was started from.
		HelpProvider1.HelpNamespace = HelpPath.Directory.FullName & "\hlp\MIVIRO.chm"
		
		' With the TopicId navigator, the keyword 13101 is used as a topic id in the help file
		' when help is requested on this form.
		Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
		Me.HelpProvider1.SetHelpKeyword(Me, "13101")

		
		'現在のESLファイルのセーブ
		FileOpen(6, "_BeforeOpt.bak", OpenMode.Output)
		' Channel 6 is opened for output just before this call and closed right after it, so
		' whatever Out330 writes to that channel goes to _BeforeOpt.bak in the current working
		' directory. OpenMode.Output replaces any earlier backup.
		DEFINI.Out330()
		FileClose(6)
		
		
		'オブジェクトデータテーブルに必要に応じ変数を追加し、データ領域を確保する
		CreateOptimObjTable()
		' NoptimError is tested only after both table builders have run, so a failure in either
		' one stops the rest of Load.
		CreateOptimChiefTable()
		' On a table error the dialog stops here, so labels, placement and the disabling of MIVIRO
		' below never happen.
		If NoptimError <> 0 Then
			Exit Sub
		End If
		
		' The finish status and message are cleared at each open, so a result from an earlier
		' session is not carried into this one.
		FinishStatus = -1
		FinishMessage = ""

		' Only GEflag values 0 and 1 change the layout; any other value keeps the size, placement
		' and visibility set in the designer.
		If GEflag = 0 Then 'Simplex
			If Language = "ENG" Then
				Me.Text = "Execute Simplex Optimization "
				Label_iter.Text = "Max number of Simplex iterations"
				MnuReSet.ToolTipText = "Reset the parameters for optimization to default values."
			Else
				Me.Text = "Simplex自動補正の実行設定"
				Label_iter.Text = "逐次近似の最大回数"
				MnuReSet.ToolTipText = "最適化の実行パラメータをデフォルト値にリセットします。"
			End If
			MnuReSet.Visible = True
			Me.Top = 150
			Me.Left = 50
			Me.Width = 600
			Me.Height = 380
			NMexeButton.Left = 50
			NMexeButton.Top = 300
			EscButton.Left = 60
			EscButton.Top = 300
			CloseButton.Left = 200
			CloseButton.Top = 300
			Label_msg.Left = 20
			Label_msg.Top = 349
	
			' In plain Simplex mode every escape parameter box and label is hidden, because only
			' Global Explorer reads them.
			Label3.Visible = False
			EscIterMaxBox.Visible = False
			EscapeHsBox.Visible = False
			EscapeWsBox.Visible = False
			EscapeDtTBox.Visible = False
			EscHscaleBox.Visible = False
			EscWscaleBox.Visible = False
			EscIterMaxLabel.Visible = False
			EscapeHsLabel.Visible = False
			EscHscaleLabel.Visible = False
			EscapeWsLabel.Visible = False
			EscWscaleLabel.Visible = False
			EscapeDtTLabel.Visible = False
			EscWscaleLabel.Visible = False
			
		ElseIf GEflag = 1 Then 'Global Explorer (Simplex)
			If Language = "ENG" Then
				Me.Text = "Execute Global Explorer(Simplex)"
				Label_iter.Text = "Max Number of Simplex iterations"
				MnuReSet.ToolTipText = "Reset the parameters for optimization to default values."
			Else
				Me.Text = "Global Explorer(Simplex)自動補正の実行設定"
				Label_iter.Text = "逐次近似の最大回数"
				MnuReSet.ToolTipText = "最適化の実行パラメータをデフォルト値にリセットします。"
			End If
			MnuReSet.Visible = True
			Me.Top = 150
			Me.Left = 50
			' The taller 600-pixel form leaves room for the escape parameter controls made visible
			' below.
			Me.Width = 550
			Me.Height = 600
			Label_msg.Left = 20
			
			Label3.Visible = True
			EscIterMaxBox.Visible = True
			EscapeHsBox.Visible = True
			EscHscaleBox.Visible = True
			EscapeWsBox.Visible = True
			EscWscaleBox.Visible = True
			EscapeDtTBox.Visible = True
			EscIterMaxLabel.Visible = True
			EscapeHsLabel.Visible = True
			EscapeWsLabel.Visible = True
			EscapeDtTLabel.Visible = True
			EscHscaleLabel.Visible = True
			EscWscaleLabel.Visible = True

		End If
		
		' The Me.Text and Label_iter.Text set in this block replace the ones chosen by GEflag
		' above, except in Global Explorer mode.
		If Language = "ENG" Then
			MnuClose.Text = "Close"
			MnuReSet.Text = "Reset"
			Help.Text = "Help"
			NMexeButton.Text = "Execute"
			EscButton.Text = "Cancel"
			CloseButton.Text = "Close"
			If GEflag <> 1 Then
				Me.Text = "Execute Nelder-Mead Simplex"
				Label_iter.Text = "Max Number for iterrations"
			End If
			ScopeLabel.Text = "[Variable scope for starting point search]"
			VariScopeLabel.Text = "Fractional scope for non-zero variable "
			Label2.Text = "(except N1, NV)"
			CvScopeLabel.Text = "Scope for zero value of CV "
			ThScopeLabel.Text = "Scope for zero value of TH "
			ConicScopeLabel.Text = "Scope for zero value of CC "
			CoefScopeLabel.Text = "Scope for zero value of aspheric coefficient"
			N1ScopeLabel.Text = "Scope for N1"
			NVScopeLabel.Text = "Scope for NV"
			Label1.Text = "Initialize of random number seed for variable scope"
			Label3.Text = "[Parameters for Escape Function of Global Explorer]"
			EscIterMaxLabel.Text = "Max number of Escape Trials"
			EscapeHsLabel.Text = "Initial value for 'H' of Escape function"
			EscHscaleLabel.Text = "Multiplier for scaling 'H' of Escape function"
			EscapeWsLabel.Text = "Initial value for 'W' of Escape function"
			EscWscaleLabel.Text = "Multiplier for scaling 'W' of Escape function"
			EscapeDtTLabel.Text = "Min Distance from Local Sol to continue Escape Trials"
		Else
			MnuClose.Text = "閉じる"
			MnuReSet.Text = "リセット"
			Help.Text = "ヘルプ"
			NMexeButton.Text = "実行"
			EscButton.Text = "中止"
			CloseButton.Text = "キャンセル"
			If GEflag <> 1 Then
				Me.Text = "Simplex自動補正の実行設定"
				Label_iter.Text = "逐次近似の最大回数"
			End If
			ScopeLabel.Text = "[初期探索点は以下の変数域内で、疑似乱数を使って探索されます。]"
			VariScopeLabel.Text = "現在値が0でない変数の±変数域比率"
			Label2.Text = "（N1,NV以外）"
			CvScopeLabel.Text = "現在値が0のCVの±変数域"
			ThScopeLabel.Text = "現在値が0のTHの±変数域"
			ConicScopeLabel.Text = "現在値が0のCCの±変数域"
			CoefScopeLabel.Text = "現在値が0の非球面係数の±変数域"
			N1ScopeLabel.Text = "N1の±変数域"
			NVScopeLabel.Text = "NVの±変数域"
			Label1.Text = "疑似乱数シード値の初期化"
			Label3.Text = "[以下、Global Explorerの制御パラメータ]"
			EscIterMaxLabel.Text = "エスケープ試行の最大回数"
			EscapeHsLabel.Text = "エスケープ関数の高さＨの初期値"
			EscHscaleLabel.Text = "エスケープ関数の高さＨのスケーリング乗数"
			EscapeWsLabel.Text = "エスケープ関数の幅Ｗの初期値"
			EscWscaleLabel.Text = "エスケープ関数の幅Ｗのスケーリング乗数"
			EscapeDtTLabel.Text = "エスケープ成功判定の解距離閾値"
		End If
		' The first random-seed option is selected again on every open, whatever was chosen last
		' time.
		RanButton(0).Checked = True
		' The cancel button starts hidden whatever position the GEflag block gave it.
		EscButton.Visible = False
		' Manual start position makes Windows Forms keep the Top and Left set here, placed at the
		' offset from MIVIRO saved on the last close.
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Top = MIVIRO.Top + OutNMY
		Me.Left = MIVIRO.Left + OutNMX
		' A saved offset can put the form off the top or left of the screen, for example when
		' MIVIRO sits near the edge; such a coordinate is moved to 30.
		If Me.Top <= 0 Then
			Me.Top = 30
		End If
		If Me.Left <= 0 Then
			Me.Left = 30
		End If
		If LensDrawnFlag = 1 Then
			' The lens drawing window is kept on top while this dialog is open.
			LensDrawG.TopMost = True
		End If
		' MIVIRO and the lens drawing stay disabled while the dialog is open; FormClosed enables them
		' again.
		MIVIRO.Enabled = False
		If LensDrawnFlag = 1 Then
			LensDrawG.Enabled = False
		End If
		' The lens grid cell at LDcol, LDrow is selected again, and FormClosed selects the same
		' cell again on close.
		MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow)
		Me.TopMost = True
	End Sub
	
	Private Sub NelderMeadOptim_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		' The offset from MIVIRO is kept so the next open appears in the same place relative to the
		' main window.
		OutNMY = Me.Top - MIVIRO.Top
		OutNMX = Me.Left - MIVIRO.Left
		MIVIRO.Enabled = True
		' IoptimState is set to 0 when the dialog closes.
		IoptimState = 0
		If LensDrawnFlag = 1 Then
			LensDrawG.Enabled = True
		End If
		' The result window OptimHyouji is closed together with this dialog.
		OptimHyouji.Close()
		MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow)
		MIVIRO.Lens.Focus()
	End Sub
	
	Public Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
		' &H70 is the virtual-key code of F1; a key press followed by a key release makes
		' HelpProvider1 open the topic set in Load.
		KeybdEvent(&H70S, 0, 0, 0)
		KeybdEvent(&H70S, 0, KEYEVENTF_KEYUP, 0)
	End Sub
	
	Public Sub MnuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuClose.Click
		'メニュー[閉じる]→本ルーチン呼び出し→OS閉じるフォーム
		Me.Close()
		OptimHyouji.Close()
		Mout.Close()
		MIVIRO.Enabled = True
	End Sub
	
	Public Sub MnuReSet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuReSet.Click
		' Both the Simplex iteration limit and DlsIterMaxV go back to their defaults.
		NM_ItMaxSave = NM_ItMaxDefault
		DlsIterMaxV = LM_ItMaxDefault
		
		VariabScope = 0.5
		CvScope = 0.05
		ThScope = 0.5
		ConicScope = 0.1
		CoefScope = 0.001
		' The AdScope to AgScope defaults are set here, but this form shows no box for them.
		AdScope = 0.0000001
		AeScope = 0.0000000001
		AfScope = 0.0000000000001
		AgScope = 0.0000000000000001
		
		N1scope = 0.5
		NVscope = 5.0
		
		Label_msg.Text = ""
		' &H80000005 is the system window-background colour, so any highlight on the message label
		' is cleared.
		Label_msg.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
		TextBox_Iters.Focus()
		' The inner format gives an integer string; "@@@@@" then right-aligns it in five
		' characters.
		TextBox_Iters.Text = VB6.Format(VB6.Format(NM_ItMaxSave, "0"), "@@@@@")
		Dim ValNum As Double
		ValNum = Val(CStr(VariabScope))
		' A zero value stays fixed-point. Values of 1e5 or more, or below 1e-5, use scientific
		' notation. For example, CvScope 0.05 shows as "0.050000", while 1E-07 would show as
		' "1.000000E-07".
		If ValNum = 0 Then
			VariScopeBox.Text = VB6.Format(ValNum, "0.000000")
		ElseIf Math.Abs(ValNum) >= 10 ^ 5 Or Math.Abs(ValNum) < 10 ^ -5 Then
			VariScopeBox.Text = VB6.Format(ValNum, "0.000000E+00")
		Else
			VariScopeBox.Text = VB6.Format(ValNum, "0.000000")
		End If
		' Sixteen "@" characters right-align the text, so "0.500000" gets eight leading spaces and
		' the decimals line up across boxes.
		VariScopeBox.Text = VB6.Format(VariScopeBox.Text, "@@@@@@@@@@@@@@@@")
		ValNum = Val(CStr(CvScope))
		If ValNum = 0 Then
			CvScopeBox.Text = VB6.Format(ValNum, "0.000000")
		ElseIf Math.Abs(ValNum) >= 10 ^ 5 Or Math.Abs(ValNum) < 10 ^ -5 Then
			CvScopeBox.Text = VB6.Format(ValNum, "0.000000E+00")
		Else
			CvScopeBox.Text = VB6.Format(ValNum, "0.000000")
		End If
		CvScopeBox.Text = VB6.Format(CvScopeBox.Text, "@@@@@@@@@@@@@@@@")
		ValNum = Val(CStr(ThScope))
		If ValNum = 0 Then
			ThScopeBox.Text = VB6.Format(ValNum, "0.000000")
		ElseIf Math.Abs(ValNum) >= 10 ^ 5 Or Math.Abs(ValNum) < 10 ^ -5 Then
			ThScopeBox.Text = VB6.Format(ValNum, "0.000000E+00")
		Else
			ThScopeBox.Text = VB6.Format(ValNum, "0.000000")
		End If
		ThScopeBox.Text = VB6.Format(ThScopeBox.Text, "@@@@@@@@@@@@@@@@")
		ValNum = Val(CStr(ConicScope))
		If ValNum = 0 Then
			ConicScopeBox.Text = VB6.Format(ValNum, "0.000000")
		ElseIf Math.Abs(ValNum) >= 10 ^ 5 Or Math.Abs(ValNum) < 10 ^ -5 Then
			ConicScopeBox.Text = VB6.Format(ValNum, "0.000000E+00")
		Else
			ConicScopeBox.Text = VB6.Format(ValNum, "0.000000")
		End If
		ConicScopeBox.Text = VB6.Format(ConicScopeBox.Text, "@@@@@@@@@@@@@@@@")
		ValNum = Val(CStr(CoefScope))
		If ValNum = 0 Then
			CoefScopeBox.Text = VB6.Format(ValNum, "0.000000")
		ElseIf Math.Abs(ValNum) >= 10 ^ 5 Or Math.Abs(ValNum) < 10 ^ -5 Then
			CoefScopeBox.Text = VB6.Format(ValNum, "0.000000E+00")
		Else
			CoefScopeBox.Text = VB6.Format(ValNum, "0.000000")
		End If
		CoefScopeBox.Text = VB6.Format(CoefScopeBox.Text, "@@@@@@@@@@@@@@@@")
		ValNum = Val(CStr(N1scope))
		If ValNum = 0 Then
			N1ScopeBox.Text = VB6.Format(ValNum, "0.000000")
		ElseIf Math.Abs(ValNum) >= 10 ^ 5 Or Math.Abs(ValNum) < 10 ^ -5 Then
			N1ScopeBox.Text = VB6.Format(ValNum, "0.000000E+00")
		Else
			N1ScopeBox.Text = VB6.Format(ValNum, "0.000000")
		End If
		N1ScopeBox.Text = VB6.Format(N1ScopeBox.Text, "@@@@@@@@@@@@@@@@")
		ValNum = Val(CStr(NVscope))
		If ValNum = 0 Then
			NVScopeBox.Text = VB6.Format(ValNum, "0.000000")
		ElseIf Math.Abs(ValNum) >= 10 ^ 5 Or Math.Abs(ValNum) < 10 ^ -5 Then
			NVScopeBox.Text = VB6.Format(ValNum, "0.000000E+00")
		Else
			NVScopeBox.Text = VB6.Format(ValNum, "0.000000")
		End If
		NVScopeBox.Text = VB6.Format(NVScopeBox.Text, "@@@@@@@@@@@@@@@@")
		' The escape parameters are not given defaults by this reset; their current values are
		' only shown again in their boxes.
		EscIterMaxBox.Text = VB6.Format(VB6.Format(EscIterMaxV, "0"), "@@@@@")
		ValNum = EscapeHsV
		If ValNum = 0 Then
			EscapeHsBox.Text = VB6.Format(ValNum, "0.000000")
		ElseIf Math.Abs(ValNum) >= 10 ^ 5 Or Math.Abs(ValNum) < 10 ^ -5 Then
			EscapeHsBox.Text = VB6.Format(ValNum, "0.000000E+00")
		Else
			EscapeHsBox.Text = VB6.Format(ValNum, "0.000000")
		End If
		EscapeHsBox.Text = VB6.Format(EscapeHsBox.Text, "@@@@@@@@@@@@@@@@")
		ValNum = EscapeWsV
		If ValNum = 0 Then
			EscapeWsBox.Text = VB6.Format(ValNum, "0.000000")
		ElseIf Math.Abs(ValNum) >= 10 ^ 5 Or Math.Abs(ValNum) < 10 ^ -5 Then
			EscapeWsBox.Text = VB6.Format(ValNum, "0.000000E+00")
		Else
			EscapeWsBox.Text = VB6.Format(ValNum, "0.000000")
		End If
		EscapeWsBox.Text = VB6.Format(EscapeWsBox.Text, "@@@@@@@@@@@@@@@@")
		ValNum = EscapeDtTV
		If ValNum = 0 Then
			EscapeDtTBox.Text = VB6.Format(ValNum, "0.000000")
		ElseIf Math.Abs(ValNum) >= 10 ^ 5 Or Math.Abs(ValNum) < 10 ^ -5 Then
			EscapeDtTBox.Text = VB6.Format(ValNum, "0.000000E+00")
		Else
			EscapeDtTBox.Text = VB6.Format(ValNum, "0.000000")
		End If
		EscapeDtTBox.Text = VB6.Format(EscapeDtTBox.Text, "@@@@@@@@@@@@@@@@")

		If Language = "ENG" Then
			MsgBox("Reset the parameters for optimization to default values.", MsgBoxStyle.OkOnly, AppName)
		Else
			MsgBox("最適化の実行パラメータをデフォルト値にリセットしました。", MsgBoxStyle.OkOnly, AppName)
		End If
		TextBox_Iters.Focus()
	End Sub
	Private Sub N1ScopeBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles N1ScopeBox.Click
		N1ScopeBox.SelectAll()
	End Sub
	
	Private Sub N1ScopeBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles N1ScopeBox.Enter
		'Tagにはエスケープキーで戻すための以前の値を持っておく
		N1ScopeBox.Tag = N1ScopeBox.Text
		N1ScopeBox.SelectAll()
	End Sub
	Private Sub N1ScopeBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles N1ScopeBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Up and Down arrows move focus to the boxes above and below, CoefScopeBox and NVScopeBox.
		' Any other key is marked handled.
		If KeyCode = System.Windows.Forms.Keys.Up Then
			CoefScopeBox.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
			NVScopeBox.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub N1ScopeBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles N1ScopeBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Select Case Chr(KeyAscii)
			' On Enter, the text is parsed with Val and rewritten in the shared format. The
			' N1scope variable is not assigned in these handlers.
			Case vbCr
				TempText = ""
				Dim N1ScopeVal As Double
				N1ScopeVal = Val(N1ScopeBox.Text)
				If N1ScopeVal = 0 Then
					N1ScopeBox.Text = VB6.Format(N1ScopeVal, "0.000000")
				ElseIf Math.Abs(N1ScopeVal) >= 10 ^ 5 Or Math.Abs(N1ScopeVal) < 10 ^ -5 Then 
					N1ScopeBox.Text = VB6.Format(N1ScopeVal, "0.000000E+00")
				Else
					N1ScopeBox.Text = VB6.Format(N1ScopeVal, "0.000000")
				End If
				N1ScopeBox.Text = VB6.Format(N1ScopeBox.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				' Every other character goes to InpFloat with a width of 16. KeyAscii is then set
				' to 0, so the text box never inserts the character itself.
				InpFloat(N1ScopeBox, 16, Chr(KeyAscii), 0)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		' After every key handled here, the whole text is selected again.
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			N1ScopeBox.SelectAll()
		End If
	End Sub
	Private Sub N1ScopeBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles N1ScopeBox.KeyUp

		If e.KeyCode = Keys.Escape Then
			' Escape restores the text saved in Tag by the Enter handler, undoing edits made since
			' the box got focus.
			N1ScopeBox.Text = N1ScopeBox.Tag '以前の値に戻す
			N1ScopeBox.SelectAll()
		End If
	End Sub
	Private Sub N1ScopeBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles N1ScopeBox.Leave
		Dim N1ScopeVal As Double
		TempText = ""
		' Val reads only the leading number, so text such as "abc" gives 0 and the box then shows
		' "0.000000".
		N1ScopeVal = Val(N1ScopeBox.Text)
		If N1ScopeVal = 0 Then
			N1ScopeBox.Text = VB6.Format(N1ScopeVal, "0.000000")
		ElseIf Math.Abs(N1ScopeVal) >= 10 ^ 5 Or Math.Abs(N1ScopeVal) < 10 ^ -5 Then 
			N1ScopeBox.Text = VB6.Format(N1ScopeVal, "0.000000E+00")
		Else
			N1ScopeBox.Text = VB6.Format(N1ScopeVal, "0.000000")
		End If
		N1ScopeBox.Text = VB6.Format(N1ScopeBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub
#End Region
End Class
