' Rout is an output window whose behaviour is driven by the shared mode value
' ComAnalysis.RayInterFace. On load it labels its menu for the chosen language, places itself
' relative to MIVIRO or RayTraceDialog and disables MIVIRO. On close it records its size and
' offset and hands focus back to the window that matches the mode. The Copy menu sends the shown
' result to the clipboard through a clip routine picked by the same mode. SaveSpdData writes spot
' diagram data to SpdData.txt over a series of calls, one per wave, all sharing file number 9, so
' the calls must run in order from iwStart to iwEnd.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class Rout
	Inherits System.Windows.Forms.Form
	
#Region "Windows フォーム デザイナで生成されたコード "
#End Region 
	
	''' <summary>
	''' Writes one wave's block of spot points. The caller passes a wave index from iwStart to iwEnd
	''' and the count Nspdi of rows in ComAnalysis.SpdMemory to write. On return, iSaveError is 0 on
	''' success or the failing wave's index.
	''' </summary>
	Private Sub SaveSpdData(ByRef iwStart As Object, ByRef iwEnd As Object, ByRef iWave As Object, ByRef Nspdi As Object, ByRef iSaveError As Object)
		' Any runtime error jumps to SxError, which closes file 9 and reports the failure, so the
		' caller only needs to check iSaveError.
		On Error GoTo SxError
		
		Dim bm As String
		Dim fname As String
		Dim name As String
		Dim name1 As String
		Dim name2 As String
		Dim w1sign As Double
		Dim i As Short
		
		iSaveError = 0
		Cursor.Current = Cursors.WaitCursor
		
		' Only the first wave's call creates the file, in Output mode, which replaces any older
		' SpdData.txt. It also writes the header once.
		If iWave = iwStart Then
			
			'ファイル書き込み
			fname = DEFINI.SavePath & "\SpdData.txt"
			' File number 9 stays open between calls, so each later wave adds its block to the
			' same file until the last wave closes it.
			FileOpen(9, fname, OpenMode.Output)
			
			'レンズタイトル保存
			name = DEFINI.LensHeadder
			name1 = "Spot Diagram Data - " & name
			PrintLine(9, name)
			' ChiefMemory entries 1 to 6 go on one header line. Print leaves the line open after
			' each value, and the sixth value's PrintLine ends it.
			w1sign = DEFINI.ChiefMemory(1)
			name = VB6.Format(w1sign, "0.000000E+00")
			name = " " & VB6.Format(name, "@@@@@@@@@@@@@@@@")
			Print(9, w1sign)
			w1sign = DEFINI.ChiefMemory(2)
			name = VB6.Format(w1sign, "0.000000E+00")
			name = " " & VB6.Format(name, "@@@@@@@@@@@@@@@@")
			Print(9, w1sign)
			
			w1sign = DEFINI.ChiefMemory(3)
			name = VB6.Format(w1sign, "0.000000E+00")
			name = " " & VB6.Format(name, "@@@@@@@@@@@@@@@@")
			Print(9, w1sign)
			w1sign = DEFINI.ChiefMemory(4)
			name = VB6.Format(w1sign, "0.000000E+00")
			name = " " & VB6.Format(name, "@@@@@@@@@@@@@@@@")
			Print(9, w1sign)
			w1sign = DEFINI.ChiefMemory(5)
			name = VB6.Format(w1sign, "0.000000E+00")
			name = " " & VB6.Format(name, "@@@@@@@@@@@@@@@@")
			Print(9, w1sign)
			w1sign = DEFINI.ChiefMemory(6)
			name = VB6.Format(w1sign, "0.000000E+00")
			name = " " & VB6.Format(name, "@@@@@@@@@@@@@@@@")
			PrintLine(9, w1sign)
			
			
			' The second header line holds the wave count, iwStart and iwEnd. Each is
			' right-aligned in five characters and led by a space. For example, 3 becomes "    3"
			' and then "     3".
			name = VB6.Format(VB6.Format(ComAnalysis.SPDwaveNbr, "####0"), "@@@@@")
			name = " " & name
			Print(9, name)
			name = VB6.Format(VB6.Format(iwStart, "####0"), "@@@@@")
			name = " " & name
			Print(9, name)
			name = VB6.Format(VB6.Format(iwEnd, "####0"), "@@@@@")
			name = " " & name
			PrintLine(9, name)
			
		End If
		
		' Every call, the first included, writes its point count on its own line before its rows.
		' With Nspdi of 0 this line is all the wave adds.
		name = VB6.Format(VB6.Format(Nspdi, "####0"), "@@@@@")
		name = " " & name
		PrintLine(9, name)
		If Nspdi > 0 Then
			' Each row holds the point index and then SpdMemory columns 3, 4, 6, 7 and 8 of that
			' point, in that order. Column 5 is not written.
			For i = 1 To Nspdi
				w1sign = i
				name = VB6.Format(VB6.Format(i, "####0"), "@@@@@")
				name = " " & name
				Print(9, name)
				w1sign = ComAnalysis.SpdMemory(i, 3)
				name1 = VB6.Format(w1sign, "####0.000000E+00")
				name2 = VB6.Format(name1, "@@@@@@@@@@@@@@@@")
				Print(9, w1sign)
				w1sign = ComAnalysis.SpdMemory(i, 4)
				name1 = VB6.Format(w1sign, "0.000000E+00")
				name2 = VB6.Format(name1, "@@@@@@@@@@@@@@@@")
				Print(9, w1sign)
				w1sign = ComAnalysis.SpdMemory(i, 6)
				name1 = VB6.Format(w1sign, "0.000000E+00")
				name2 = VB6.Format(name1, "@@@@@@@@@@@@@@@@")
				Print(9, w1sign)
				w1sign = ComAnalysis.SpdMemory(i, 7)
				name1 = VB6.Format(w1sign, "0.000000E+00")
				name2 = VB6.Format(name1, "@@@@@@@@@@@@@@@@")
				Print(9, w1sign)
				w1sign = ComAnalysis.SpdMemory(i, 8)
				name1 = VB6.Format(w1sign, "0.000000E+00")
				name2 = VB6.Format(name1, "@@@@@@@@@@@@@@@@")
				PrintLine(9, w1sign)
			Next 
		End If
		
		'終了処理
		If iWave = iwEnd Then
			FileClose(9)
		End If
		
		
		' The wait cursor set at entry is restored on both the normal and the error path.
		Cursor.Current = Cursors.Default
		
		Exit Sub
		
SxError: 
		' The failing wave's index is returned, so the caller learns where the save stopped.
		iSaveError = iWave
		
		Cursor.Current = Cursors.Default
		
		FileClose(9)
		' Error 76 is the VB runtime's "Path not found", so that message also shows the file path.
		' Every other error gets a generic message.
		If Err.Number = 76 Then
			If ComAnalysis.Language = "ENG" Then
				bm = "Folder path not found.--Rout-SaveSpdData" & vbCrLf & fname
			Else
				bm = "パスが見つかりません。--Rout-SaveSpdData" & vbCrLf & fname
			End If
			MsgBox(bm, MsgBoxStyle.OkOnly, DEFINI.AppName)
		Else 
			If ComAnalysis.Language = "ENG" Then
				bm = "Unexpected error.--Rout-SaveSpdData"
			Else
				bm = "予期しないエラーが発生しました--Rout-SaveSpdData"
			End If
			MsgBox(bm, MsgBoxStyle.OkOnly, DEFINI.AppName)
		End If
	End Sub
	Public Sub MnuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuClose.Click
		Me.Close()
	End Sub
	''' <summary>
	''' Copies the current result to the clipboard. The clip routine is chosen by RayInterFace, and
	''' the text is built in bm.
	''' </summary>
	Public Sub Copy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Copy.Click
		Dim bm As String
		bm = ""
		
		' Mode -3 can be copied even when TrialFlag is 1. Every other mode is refused for trial
		' users before any copy is tried.
		If ComAnalysis.RayInterFace = -3 Then
		Else
			If DEFINI.TrialFlag = 1 Then
				If ComAnalysis.Language = "ENG" Then
					MsgBox("'Copy' does not work for unregistered user.", MsgBoxStyle.OkOnly, DEFINI.AppName)
				Else
					MsgBox("未登録版ではコピーできません。", MsgBoxStyle.OkOnly, DEFINI.AppName)
				End If
				Exit Sub
			End If
		End If
		
		Dim mode As Integer
		
		' Modes 4, 6 and 61 all use GmtfClip. Modes 1, 2, 3 and 5, and any value not listed,
		' return without touching the clipboard.
		If ComAnalysis.RayInterFace = -4 Then
			mode = 0
			SagValueClip(bm, mode)
		ElseIf ComAnalysis.RayInterFace = -3 Then 
			If ComAnalysis.Language = "ENG" Then
				mode = 0
				LensListClip_English(bm, mode)
			Else
				mode = 0
				LensListClip(bm, mode)
			End If
		ElseIf ComAnalysis.RayInterFace = -2 Then 
			Seidel3Clip(bm)
		ElseIf ComAnalysis.RayInterFace = -1 Then 
			ParaRayClip(bm)
		ElseIf ComAnalysis.RayInterFace = 0 Then 
			mode = 0
			RayMemoClip(bm, mode)
		ElseIf ComAnalysis.RayInterFace = 1 Then 
			Exit Sub
		ElseIf ComAnalysis.RayInterFace = 2 Then 
			Exit Sub
		ElseIf ComAnalysis.RayInterFace = 3 Then 
			Exit Sub
		ElseIf ComAnalysis.RayInterFace = 4 Then 
			mode = 0
			GmtfClip(bm, mode)
		ElseIf ComAnalysis.RayInterFace = 5 Then 
			Exit Sub
		ElseIf ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Then 
			mode = 0
			GmtfClip(bm, mode)
		ElseIf ComAnalysis.RayInterFace = 7 Then 
			' Mode 7 needs no clip routine. It copies the text already held in
			' ComAnalysis.MojiSave and confirms the copy to the user.
			My.Computer.Clipboard.Clear()
			My.Computer.Clipboard.SetText(ComAnalysis.MojiSave)
			Cursor.Current = Cursors.Default
			If ComAnalysis.Language = "ENG" Then
				bm = "Copied to clipboard." & vbCrLf
			Else
				bm = "クリップボードに表示内容をコピーしました。" & vbCrLf
			End If
			MsgBox(bm, MsgBoxStyle.OkOnly, DEFINI.AppName)
		ElseIf ComAnalysis.RayInterFace = 11 Then 
			FanClip(bm, 0)
		ElseIf ComAnalysis.RayInterFace = 12 Then 
			mode = 0
			LongClip(bm, mode)
		Else
			Exit Sub
		End If
	End Sub
	
	Private Sub Rout_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
	End Sub
	
	''' <summary>
	''' The window stays on top. Its placement is chosen by RayInterFace, and it disables MIVIRO
	''' while it is shown.
	''' </summary>
	Private Sub Rout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.TopMost = True

		If ComAnalysis.Language = "ENG" Then
			MnuClose.Text = "Close"
			Copy.Text = "Copy"
		Else
			MnuClose.Text = "閉じる"
			Copy.Text = "コピー"
		End If

		' For mode -4, SagBox is closed as this window opens. No position or size is set for that
		' mode.
		If ComAnalysis.RayInterFace = -4 Then
			SagBox.Close()
		ElseIf ComAnalysis.RayInterFace = -3 Then 
			' Most modes place the window at MIVIRO's corner plus the OutPX/OutPY offset saved
			' when a Rout window last closed. The size is 800 by 500, or 900 wide for mode -3.
			Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
			Me.Top = MIVIRO.Top + ComAnalysis.OutPY
			Me.Left = MIVIRO.Left + ComAnalysis.OutPX
			Me.Width = 900
			Me.Height = 500
		ElseIf ComAnalysis.RayInterFace = -2 Then 
			Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
			Me.Top = MIVIRO.Top + ComAnalysis.OutPY
			Me.Left = MIVIRO.Left + ComAnalysis.OutPX
			Me.Width = 800
			Me.Height = 500
		ElseIf ComAnalysis.RayInterFace = -1 Then 
			Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
			Me.Top = MIVIRO.Top + ComAnalysis.OutPY
			Me.Left = MIVIRO.Left + ComAnalysis.OutPX
			Me.Width = 800
			Me.Height = 500
		ElseIf ComAnalysis.RayInterFace = 0 Then 
			' Mode 0 opens exactly at RayTraceDialog's top-left corner. No saved offset is added.
			Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
			Me.Top = RayTraceDialog.Top
			Me.Left = RayTraceDialog.Left
			Me.Width = 800
			Me.Height = 500
		ElseIf ComAnalysis.RayInterFace = 1 Then 
		ElseIf ComAnalysis.RayInterFace = 2 Then 
		ElseIf ComAnalysis.RayInterFace = 3 Then 
		ElseIf ComAnalysis.RayInterFace = 4 Then 
			Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
			Me.Top = MIVIRO.Top + ComAnalysis.OutPY
			Me.Left = MIVIRO.Left + ComAnalysis.OutPX
			Me.Width = 800
			Me.Height = 500
		ElseIf ComAnalysis.RayInterFace = 5 Then 
		ElseIf ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Or ComAnalysis.RayInterFace = 7 Then 
			Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
			Me.Top = MIVIRO.Top + ComAnalysis.OutPY
			Me.Left = MIVIRO.Left + ComAnalysis.OutPX
			Me.Width = 800
			Me.Height = 500
		ElseIf ComAnalysis.RayInterFace = 11 Then 
			Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
			Me.Top = MIVIRO.Top + ComAnalysis.OutPY
			Me.Left = MIVIRO.Left + ComAnalysis.OutPX
			Me.Width = 800
			Me.Height = 500
		ElseIf ComAnalysis.RayInterFace = 12 Then 
			Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
			Me.Top = MIVIRO.Top + ComAnalysis.OutPY
			Me.Left = MIVIRO.Left + ComAnalysis.OutPX
			Me.Width = 800
			Me.Height = 500
		Else
		End If
		
		' In modes 4, 6 and 61 the Close and Copy menu items are also made visible.
		If ComAnalysis.RayInterFace = 4 Then
			MnuClose.Visible = True
			Copy.Visible = True
			MIVIRO.Enabled = False
			If ComAnalysis.LensDrawnFlag = 1 Then
				LensDrawG.Enabled = False
			End If
		ElseIf ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Then 
			MnuClose.Visible = True
			Copy.Visible = True
			MIVIRO.Enabled = False
			If ComAnalysis.LensDrawnFlag = 1 Then
				LensDrawG.Enabled = False
			End If
		End If
		' MIVIRO, and LensDrawG when a lens drawing exists, are disabled in every mode, so MIVIRO
		' can't be used while this window is open.
		MIVIRO.Enabled = False
		If ComAnalysis.LensDrawnFlag = 1 Then
			LensDrawG.Enabled = False
		End If
		
		' DrawP is redrawn after the layout and menu settings are applied.
		DrawP.Refresh()
	End Sub

	''' <summary>
	''' Saves the window's size and, in Normal state only, its offset from the parent window, then
	''' restores the windows that match the mode.
	''' </summary>
	Private Sub Rout_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		ComAnalysis.RoutWidth = Me.Width
		ComAnalysis.RoutHeight = Me.Height
		If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
			If ComAnalysis.RayInterFace = 0 Then
				ComAnalysis.OutQY = Me.Top - RayTraceDialog.Top
				' An offset is reset to 30 if the window edge is at or under 30 pixels, or beyond
				' 85% of the primary screen. For example, on a 1080-pixel-high screen, a Top of
				' 950 is past 918, so OutQY becomes 30.
				If Me.Top <= 30 Then ComAnalysis.OutQY = 30
				If Me.Top >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.85 Then ComAnalysis.OutQY = 30
				ComAnalysis.OutQX = Me.Left - RayTraceDialog.Left
				If Me.Left <= 30 Then ComAnalysis.OutQX = 30
				If Me.Left >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.85 Then ComAnalysis.OutQX = 30
			Else
				' MIVIRO-relative offsets go to OutPX/OutPY, which Rout_Load reads the next time
				' it opens. Mode 0 stores its offsets in OutQX/OutQY instead.
				ComAnalysis.OutPY = Me.Top - MIVIRO.Top
				If Me.Top <= 30 Then ComAnalysis.OutPY = 30
				If Me.Top >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.85 Then ComAnalysis.OutPY = 30
				ComAnalysis.OutPX = Me.Left - MIVIRO.Left
				If Me.Left <= 30 Then ComAnalysis.OutPX = 30
				If Me.Left >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.85 Then ComAnalysis.OutPX = 30
			End If
		End If
		
		' Modes -1, -2, -3, 4, 6 and 61 re-enable MIVIRO and LensDrawG. Modes 4, 6 and 61 also
		' close RoutG first.
		If ComAnalysis.RayInterFace = -1 Then
			MIVIRO.Enabled = True
			If ComAnalysis.LensDrawnFlag = 1 Then
				LensDrawG.Enabled = True
			End If
		ElseIf ComAnalysis.RayInterFace = -2 Then 
			MIVIRO.Enabled = True
			If ComAnalysis.LensDrawnFlag = 1 Then
				LensDrawG.Enabled = True
			End If
		ElseIf ComAnalysis.RayInterFace = -3 Then 
			MIVIRO.Enabled = True
			If ComAnalysis.LensDrawnFlag = 1 Then
				LensDrawG.Enabled = True
			End If
		ElseIf ComAnalysis.RayInterFace = 4 Then 
			RoutG.Close()
			MIVIRO.Enabled = True
			If ComAnalysis.LensDrawnFlag = 1 Then
				LensDrawG.Enabled = True
			End If
		ElseIf ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61 Then 
			RoutG.Close()
			MIVIRO.Enabled = True
			If ComAnalysis.LensDrawnFlag = 1 Then
				LensDrawG.Enabled = True
			End If
		ElseIf ComAnalysis.RayInterFace = 0 Then 
			' Modes 0 and 7 return at this point, and no other window is changed.
			Exit Sub
		ElseIf ComAnalysis.RayInterFace = 7 Then 
			Exit Sub
		Else
			' Modes 11 and 12 show and focus RayEval2 or RayEval3 again. Every other remaining
			' mode closes RoutG and re-enables MIVIRO.
			If ComAnalysis.RayInterFace = 11 Then
				RayEval2.Visible = True
				RayEval2.Focus()
			ElseIf ComAnalysis.RayInterFace = 12 Then 
				RayEval3.Visible = True
				RayEval3.Focus()
			Else
				RoutG.Close()
				MIVIRO.Enabled = True
				If ComAnalysis.LensDrawnFlag = 1 Then
					LensDrawG.Enabled = True
				End If
				' The lens grid gets focus again at the column LDcol and row LDrow held in
				' ComAnalysis.
				MIVIRO.Lens.CurrentCell = MIVIRO.Lens(ComAnalysis.LDcol, ComAnalysis.LDrow)
				MIVIRO.Lens.Focus()
			End If
		End If
	End Sub
End Class
