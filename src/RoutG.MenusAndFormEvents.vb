' Event handlers for the RoutG result window, which shows a spot diagram (RayInterFace 2) or an
' MTF graph (4, 6, 61 or 7) and lets the user copy or save it. Load, Activated, Paint and Resize
' branch on the shared RayInterFace value to choose which menu items are visible and whether
' SingleSPDplot or GMTFplot draws the view. Each copy and save handler first refuses to run when
' TrialFlag is 1, then hides MainMenu1, captures this form, OutP or OutQ with CaptureControl,
' writes a PNG under SavePath and shows MainMenu1 again. Closing the window resets off-screen
' coordinates and hands focus back to RayEval1 or the MIVIRO lens grid, depending on the mode.
Option Strict Off
Option Explicit On
Imports System
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports CheckDrive
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class RoutG
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Sets IAiryDisk to 0, while AiryDiskON_Click sets 1, then redraws with SingleSPDplot, the
	''' same routine Paint and Resize use in mode 2.
	''' </summary>
	Public Sub AiryDiskOFF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AiryDiskOFF.Click
		'回折像点像Gフラグのセット,描画
		IAiryDisk = 0
		SingleSPDplot()
	End Sub

	Public Sub AiryDiskON_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AiryDiskON.Click
		'回折像点像Gフラグのセット,描画
		IAiryDisk = 1
		SingleSPDplot()
	End Sub

	Public Sub Close_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Close_Renamed.Click
		Close()
	End Sub

	''' <summary>
	''' Unlike the other copy handlers, it clears the clipboard before capturing, saves to
	''' MultiMtf.PNG whatever the mode is, and confirms only after the image is on the clipboard.
	''' </summary>
	Public Sub Copy2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Copy2.Click
		Dim mBMP As Bitmap
		Dim mSavePath As String

		If TrialFlag = 1 Then
			If Language = "ENG" Then
				MsgBox("Not available for unregistered user", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("未登録版ではコピーできません。", MsgBoxStyle.OkOnly, AppName)
			End If
			Exit Sub
		End If

		' The clipboard is cleared first, so a failed capture leaves it empty rather than holding
		' an older image.
		System.Windows.Forms.Clipboard.Clear()

		'Clipboardにイメージをコピーする
		MainMenu1.Visible = False
		' MainMenu1 is hidden only for the capture and made visible again after the PNG is
		' written.
		mBMP = CaptureControl(Me)
		System.Windows.Forms.Clipboard.SetImage(mBMP)

		mSavePath = SavePath & "\MultiMtf.PNG"
		mBMP.Save(mSavePath, System.Drawing.Imaging.ImageFormat.Png)

		MainMenu1.Visible = True
		mBMP.Dispose()

		' The confirmation names the plot kind by mode: 2 is the spot diagram, 4 the G-MTF, 6 and
		' 61 the D-MTF and 7 the MTF. Any other mode shows no message.
		If Language = "ENG" Then
			If RayInterFace = 2 Then
				MsgBox("Copied Spot Diagram to clipboard.", MsgBoxStyle.OkOnly, AppName)
			ElseIf RayInterFace = 4 Then
				MsgBox("Copied G-MTF to clipboard.", MsgBoxStyle.OkOnly, AppName)
			ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
				MsgBox("Copied D-MTF to clipboard.", MsgBoxStyle.OkOnly, AppName)
			ElseIf RayInterFace = 7 Then
				MsgBox("Copied MTF to clipboard.", MsgBoxStyle.OkOnly, AppName)
			End If
		Else
			If RayInterFace = 2 Then
				MsgBox("クリップボードにスポットダイヤグラム図をコピーしました", vbOKOnly, AppName)
			ElseIf RayInterFace = 4 Then
				MsgBox("クリップボードに幾何光学的MTF図をコピーしました", vbOKOnly, AppName)
			ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
				MsgBox("クリップボードに波動光学的MTF図をコピーしました", vbOKOnly, AppName)
			ElseIf RayInterFace = 7 Then
				MsgBox("クリップボードにMTF図をコピーしました", vbOKOnly, AppName)
			End If
		End If
	End Sub

	''' <summary>
	''' Captures the whole form rather than one picture control. The confirmation appears before the
	''' capture, so the capture starts only after the user closes the message box.
	''' </summary>
	Public Sub CopyAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CopyAll.Click
		Dim mSavePath As String
		Dim mMsg As String
		Dim mBMP As Bitmap

		If TrialFlag = 1 Then
			If Language = "ENG" Then
				MsgBox("Not available for unregistered user.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("未登録版では動作しません。", MsgBoxStyle.OkOnly, AppName)
			End If
			Exit Sub
		End If

		' The file name is chosen only for modes 2 and 7.
		If RayInterFace = 2 Then
			mSavePath = SavePath & "\SpopAperture.png"
		ElseIf RayInterFace = 7 Then
			mSavePath = SavePath & "\MultiMtf.png"
		End If

		MainMenu1.Visible = False

		If Language = "ENG" Then
			mMsg = "Copied the image to clipboard." & vbCrLf
		Else
			mMsg = "表示された図をクリップボードにコピーしました" & vbCrLf
		End If
		MsgBox(mMsg, MsgBoxStyle.OkOnly, AppName)

		'イメージのコピー
		mBMP = CaptureControl(Me)
		' The PNG is written before the bitmap goes to the clipboard, so an error while saving
		' leaves the clipboard unchanged.
		mBMP.Save(mSavePath, System.Drawing.Imaging.ImageFormat.Png)
		System.Windows.Forms.Clipboard.SetImage(mBMP)

		MainMenu1.Visible = True
		mBMP.Dispose()
		' Resets the cursor after the copy, as the save handlers also do.
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

	End Sub

	''' <summary>
	''' Same sequence as CopyAll_Click, but it captures only OutQ and saves to Aperture.png in mode
	''' 2.
	''' </summary>
	Public Sub CopyEnt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CopyEnt.Click
		Dim mSavePath As String
		Dim mMsg As String
		Dim mBMP As Bitmap

		If TrialFlag = 1 Then
			If Language = "ENG" Then
				MsgBox("Not available for unregistered user.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("未登録版ではコピーできません。", MsgBoxStyle.OkOnly, AppName)
			End If
			Exit Sub
		End If

		If RayInterFace = 2 Then
			mSavePath = SavePath & "\Aperture.png"
		ElseIf RayInterFace = 7 Then
			mSavePath = SavePath & "\multiMtf.png"
		End If
		MainMenu1.Visible = False
		If Language = "ENG" Then
			mMsg = "Copied the image to clipboard." & vbCrLf
		Else
			mMsg = "表示された図をクリップボードにコピーしました" & vbCrLf
		End If
		MsgBox(mMsg, MsgBoxStyle.OkOnly, AppName)
		' Clearing here happens after the message box and before the capture.
		My.Computer.Clipboard.Clear()
		'イメージのコピー
		mBMP = CaptureControl(OutQ)
		mBMP.Save(mSavePath, System.Drawing.Imaging.ImageFormat.Png)
		System.Windows.Forms.Clipboard.SetImage(mBMP)

		MainMenu1.Visible = True
		mBMP.Dispose()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

	End Sub

	''' <summary>
	''' Same sequence as CopyEnt_Click, but it captures OutP, the other picture control, and saves
	''' to Spot.png in mode 2.
	''' </summary>
	Public Sub CopySpot_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CopySpot.Click
		Dim mSavePath As String
		Dim mMsg As String
		Dim mBMP As Bitmap

		If TrialFlag = 1 Then
			If Language = "ENG" Then
				MsgBox("Not available for unregistered user.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("未登録版ではコピーできません。", MsgBoxStyle.OkOnly, AppName)
			End If
			Exit Sub
		End If

		If RayInterFace = 2 Then
			mSavePath = SavePath & "\Spot.png"
		ElseIf RayInterFace = 7 Then
			mSavePath = SavePath & "\multiMtf.png"
		End If
		MainMenu1.Visible = False
		If Language = "ENG" Then
			mMsg = "Copied the image to clipboard." & vbCrLf
		Else
			mMsg = "表示された図をクリップボードにコピーしました" & vbCrLf
		End If
		MsgBox(mMsg, MsgBoxStyle.OkOnly, AppName)
		My.Computer.Clipboard.Clear()
		'イメージのコピー
		mBMP = CaptureControl(OutP)
		mBMP.Save(mSavePath, System.Drawing.Imaging.ImageFormat.Png)
		System.Windows.Forms.Clipboard.SetImage(mBMP)

		MainMenu1.Visible = True
		mBMP.Dispose()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

	End Sub

	''' <summary>
	''' Only the MTF modes 4, 6 and 61 do anything here. They hide Copy, SpdScaleMenu and
	''' PlotAiryDisk, show Copy2 and redraw with GMTFplot. Modes 2 and 7 leave the menus and the
	''' drawing as they are.
	''' </summary>
	Private Sub RoutG_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

		If RayInterFace = 2 Then
		ElseIf RayInterFace = 4 Then
			Copy.Visible = False
			Copy2.Visible = True
			SpdScaleMenu.Visible = False
			PlotAiryDisk.Visible = False
			GMTFplot()
		ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
			Copy.Visible = False
			Copy2.Visible = True
			SpdScaleMenu.Visible = False
			PlotAiryDisk.Visible = False
			GMTFplot()
		ElseIf RayInterFace = 7 Then
		End If

	End Sub

	''' <summary>
	''' Every resize redraws the view: mode 2 with SingleSPDplot, modes 4, 6, 61 and 7 with
	''' GMTFplot. An unknown mode draws nothing.
	''' </summary>
	Private Sub RoutG_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		If RayInterFace = 2 Then
			Call SingleSPDplot()
		ElseIf RayInterFace = 4 Then
			Call GMTFplot()
		ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
			Call GMTFplot()
		ElseIf RayInterFace = 7 Then
			Call GMTFplot()
		End If

	End Sub

	''' <summary>
	''' Runs for every close, including those started by the save handlers through Me.Close.
	''' </summary>
	Private Sub RoutG_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' The position checks run only in the Normal window state. They only reset OutPX or OutPY
		' to 30 when the window lies near an edge; the current position is not stored.
		If Me.WindowState = FormWindowState.Normal Then
			If Me.Top <= 30 Then
				OutPY = 30
			End If
			' The limit is 85% of the primary screen. For a height of 1080 it is 918, so a Top of
			' 950 resets OutPY to 30.
			If Me.Top >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.85 Then
				OutPY = 30
			End If
			If Me.Left <= 30 Then
				OutPX = 30
			End If
			If Me.Left >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.85 Then
				OutPX = 30
			End If
		End If

		' Modes 2 and 7 hand focus back to RayEval1 and leave early. Modes 4, 6 and 61 close Rout
		' and re-enable MIVIRO and LensDrawG before the grid gets focus below.
		If RayInterFace = 2 Then
			RayEval1.Visible = True
			RayEval1.Focus()
			Exit Sub
		ElseIf RayInterFace = 4 Then
			Rout.Close()
			MIVIRO.Enabled = True
			If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
		ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
			Rout.Close()
			MIVIRO.Enabled = True
			If LensDrawnFlag = 1 Then LensDrawG.Enabled = True

		ElseIf RayInterFace = 7 Then
			RayEval1.Visible = True
			RayEval1.Focus()
			Exit Sub
		End If
		' Reached only in modes 4, 6 and 61, or in an unknown mode. The MIVIRO lens grid gets its
		' current cell back from LDcol and LDrow before it takes focus.
		MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow)
		MIVIRO.Lens.Focus()
	End Sub

	Private Sub OutP_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles OutP.Paint

	End Sub

	Private Sub OutP_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OutP.Resize

	End Sub

	''' <summary>
	''' Opens EntryDialog without blocking, 50 pixels below and 100 pixels to the right of this
	''' window. iEntryDialog is set to 2 before the dialog is shown.
	''' </summary>
	Public Sub SpdScaleMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SpdScaleMenu.Click
		' This window stays disabled while the dialog is open; nothing in this file enables it
		' again.
		Me.Enabled = False
		iEntryDialog = 2
		EntryDialog.Top = Me.Top + 50
		EntryDialog.Left = Me.Left + 100
		EntryDialog.Show()
		' TopMost is set after Show, which keeps the dialog above other windows.
		EntryDialog.TopMost = True

	End Sub

	''' <summary>
	''' Each paint redraws the whole plot and sets menu visibility again. For the MTF modes this
	''' repeats the Activated and Load settings, so they stay in force after a repaint.
	''' </summary>
	Private Sub RoutG_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

		' Mode 2 shows PlotAiryDisk again on every paint before it draws the spot diagram.
		If RayInterFace = 2 Then
			PlotAiryDisk.Visible = True
			Call SingleSPDplot()
		ElseIf RayInterFace = 4 Then
			Copy.Visible = False
			Copy2.Visible = True
			SpdScaleMenu.Visible = False
			PlotAiryDisk.Visible = False
			Call GMTFplot()
		ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
			Copy.Visible = False
			Copy2.Visible = True
			SpdScaleMenu.Visible = False
			PlotAiryDisk.Visible = False
			Call GMTFplot()
		ElseIf RayInterFace = 7 Then
			Copy.Visible = False
			Copy2.Visible = True
			SpdScaleMenu.Visible = False
			PlotAiryDisk.Visible = False
			Call GMTFplot()
		End If
	End Sub

	''' <summary>
	''' Sets the mode-specific menus, size limits and title-bar buttons once, when the window is
	''' first loaded.
	''' </summary>
	Private Sub RoutG_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		' As an owned form this window is never shown behind MIVIRO and is minimized or closed along
		' with it.
		Owner = MIVIRO

		' Setting TopMost to True and then back to False brings the window to the front once
		' without keeping it above other windows.
		TopMost = True
		TopMost = False

		' Only mode 2 draws during Load. The other modes are drawn by the Paint and Resize
		' handlers.
		If RayInterFace = 2 Then
			MenuNumeric.Visible = False
			Copy.Visible = True
			Copy2.Visible = False
			SaveToFile.Visible = False
			SaveToFile2.Visible = False
			PlotAiryDisk.Visible = True
			' In mode 2 the size is limited to 900×500 up to 1024×600, and the maximize and
			' minimize buttons are removed.
			Me.MinimumSize = New System.Drawing.Size(900, 500)
			Me.MaximumSize = New System.Drawing.Size(1024, 600)
			Me.MaximizeBox = False
			Me.MinimizeBox = False
			Call SingleSPDplot()
		ElseIf RayInterFace = 4 Then
			MenuNumeric.Visible = False
			Copy.Visible = False
			Copy2.Visible = True
			PlotAiryDisk.Visible = False
			Me.MaximizeBox = True
			Me.MinimizeBox = False
			Me.MinimumSize = New System.Drawing.Size(400, 300)
		ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
			MenuNumeric.Visible = False
			Copy.Visible = False
			Copy2.Visible = True
			SpdScaleMenu.Visible = False
			PlotAiryDisk.Visible = False
			Me.MaximizeBox = True
			Me.MinimizeBox = False
			Me.MinimumSize = New System.Drawing.Size(400, 300)
		ElseIf RayInterFace = 7 Then
			' MenuNumeric is shown only in mode 7, so MenuNumeric_Click can only be reached from
			' an MTF view in that mode.
			MenuNumeric.Visible = True
			Copy.Visible = False
			Copy2.Visible = True
			SaveToFile.Visible = False
			SaveToFile2.Visible = False
			SpdScaleMenu.Visible = False
			PlotAiryDisk.Visible = False
			Me.MinimumSize = New System.Drawing.Size(550, 470)
		Else
		End If

	End Sub

	''' <summary>
	''' Refused when TrialFlag is 1, and does nothing in any mode other than 7. In mode 7 it also
	''' loosens this window's limits to a minimum of 400×300 and enables the maximize button.
	''' </summary>
	Private Sub MenuNumeric_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuNumeric.Click
		If TrialFlag = 1 Then
			If Language = "ENG" Then
				MsgBox("Not available for unregistered user.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("この機能は、未登録版では動作しません。", MsgBoxStyle.OkOnly, AppName)
			End If
			Exit Sub
		End If

		' Together with the mode 4, 6 and 61 branches of RoutG_FormClosed, which close Rout and
		' enable MIVIRO again, this forms the open/close pair for Rout.
		If RayInterFace = 7 Then
			Me.MaximizeBox = True
			Me.MinimizeBox = False

			Me.MinimumSize = New System.Drawing.Size(400, 300)

			' Rout opens as the numeric view, with its graph menu hidden and Copy shown. MIVIRO and,
			' when a lens is drawn, LensDrawG are disabled while it is open.
			Rout.MnuGraph.Visible = False
			Rout.Copy.Visible = True
			Rout.Owner = MIVIRO
			Rout.Show()
			MIVIRO.Enabled = False
			If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
		End If

	End Sub

	''' <summary>
	''' Saves only OutP to SpotOnly.PNG (mode 2) or Mtf.PNG (mode 7), without using the clipboard,
	''' then closes this window.
	''' </summary>
	Private Sub SaveSpot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSpot.Click
		Dim mSavePath As String
		Dim mMsg As String
		Dim mBMP As Bitmap

		If TrialFlag = 1 Then
			If Language = "ENG" Then
				MsgBox("Not available For Unregistered uer.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("未登録版では保存できません。", MsgBoxStyle.OkOnly, AppName)
			End If
			Exit Sub
		End If

		If RayInterFace = 2 Then
			mSavePath = SavePath & "\SpotOnly.PNG"
		ElseIf RayInterFace = 7 Then
			mSavePath = SavePath & "\Mtf.PNG"
		End If

		MainMenu1.Visible = False

		If Language = "ENG" Then
			mMsg = "Save the Spotdiagram Image to '" & mSavePath & "' file."
		Else
			mMsg = "スポットイメージをファイル '" & mSavePath & "' に保存します。"
		End If
		' The message is shown before the capture; the path it names is the one the PNG is written
		' to.
		MsgBox(mMsg, MsgBoxStyle.OkOnly, AppName)
		mBMP = CaptureControl(OutP)
		mBMP.Save(mSavePath, System.Drawing.Imaging.ImageFormat.Png)

		MainMenu1.Visible = True

		mBMP.Dispose()

		' Closing runs RoutG_FormClosed, which moves focus away from this window.
		Me.Close()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

	End Sub

	''' <summary>
	''' Same as SaveSpot_Click, but it captures OutQ and writes Aperture.PNG in mode 2.
	''' </summary>
	Private Sub SaveAperture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAperture.Click
		Dim mSavePath As String
		Dim mMsg As String
		Dim mBMP As Bitmap

		If TrialFlag = 1 Then
			If Language = "ENG" Then
				MsgBox("Not available For Unregistered uer.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("未登録版では保存できません。", MsgBoxStyle.OkOnly, AppName)
			End If
			Exit Sub
		End If

		If RayInterFace = 2 Then
			mSavePath = SavePath & "\Aperture.PNG"
		ElseIf RayInterFace = 7 Then
			mSavePath = SavePath & "\Mtf.PNG"
		End If

		MainMenu1.Visible = False

		If Language = "ENG" Then
			mMsg = "Save the Aperture Image to '" & mSavePath & "' file."
		Else
			mMsg = "開口イメージをファイル '" & mSavePath & "' に保存します。"
		End If
		MsgBox(mMsg, MsgBoxStyle.OkOnly, AppName)
		mBMP = CaptureControl(OutQ)
		mBMP.Save(mSavePath, System.Drawing.Imaging.ImageFormat.Png)

		MainMenu1.Visible = True
		mBMP.Dispose()

		Me.Close()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

	End Sub

	''' <summary>
	''' Captures the whole form, writes the PNG, also puts the image on the clipboard, and then
	''' closes.
	''' </summary>
	Private Sub SaveBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBoth.Click
		Dim mSavePath As String
		Dim mMsg As String
		Dim mBMP As Bitmap

		If TrialFlag = 1 Then
			If Language = "ENG" Then
				MsgBox("Not available For Unregistered uer.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("未登録版では保存できません。", MsgBoxStyle.OkOnly, AppName)
			End If
			Exit Sub
		End If

		If RayInterFace = 2 Then
			mSavePath = SavePath & "\Spdaperture.PNG"
		ElseIf RayInterFace = 7 Then
			mSavePath = SavePath & "\Mtf.PNG"
		End If

		MainMenu1.Visible = False

		If Language = "ENG" Then
			mMsg = "Save the displayed image to '" & mSavePath & "' file."
		Else
			mMsg = "表示イメージをファイル '" & mSavePath & "' に保存します。"
		End If
		MsgBox(mMsg, MsgBoxStyle.OkOnly, AppName)

		'イメージのコピーと保存
		mBMP = CaptureControl(Me)
		mBMP.Save(mSavePath, System.Drawing.Imaging.ImageFormat.Png)
		' Of the save handlers, only this one also copies the image to the clipboard.
		System.Windows.Forms.Clipboard.SetImage(mBMP)

		MainMenu1.Visible = True

		mBMP.Dispose()

		Me.Close()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

	End Sub

	Private Sub SaveToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToFile.Click
	End Sub

	''' <summary>
	''' Always writes Mtf.PNG, whatever the mode. The capture happens before the confirmation, so
	''' the message reports a finished save.
	''' </summary>
	Private Sub SaveToFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToFile2.Click
		Dim mSavePath As String
		Dim mMsg As String
		Dim mBMP As Bitmap

		If TrialFlag = 1 Then
			If Language = "ENG" Then
				MsgBox("Not available For Unregistered uer.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("未登録版では保存できません。", MsgBoxStyle.OkOnly, AppName)
			End If
			Exit Sub
		End If

		' Every call writes this same file name, so an earlier Mtf.PNG in SavePath is replaced.
		mSavePath = SavePath & "\Mtf.PNG"

		MainMenu1.Visible = False

		'イメージのコピーと保存
		mBMP = CaptureControl(Me)
		mBMP.Save(mSavePath, System.Drawing.Imaging.ImageFormat.Png)

		MainMenu1.Visible = True

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

		If Language = "ENG" Then
			mMsg = "Saved the displayed data to '" & mSavePath & "' file."
		Else
			mMsg = "表示内容をファイル '" & mSavePath & "' に保存しました。"
		End If
		' The bitmap is disposed only after the user closes this message box.
		MsgBox(mMsg, MsgBoxStyle.OkOnly, AppName)

		mBMP.Dispose()

		' Closing here goes through RoutG_FormClosed, just as the other save handlers do.
		Me.Close()

	End Sub

	Private Sub RoutG_BindingContextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BindingContextChanged

	End Sub
End Class
