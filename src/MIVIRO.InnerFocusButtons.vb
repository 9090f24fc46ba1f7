' Handles several button clicks that act on the lens data in the Lens grid. Each handler starts
' with the same guard. It stops if no lens data is open (EditOpen = 0) or if a cell edit is still
' pending (EditOpen = 1 with a non-empty TempText), and it shows its message in English or
' Japanese depending on Language. Handlers that need valid data then call ConfirmE and stop when
' it sets its second ByRef argument to nonzero. The survivors set shared module-level variables
' and then open or reopen a secondary form (Tansaku, Rout or LensDrawG).
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Partial Friend Class MIVIRO
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' After the shared guard and a trial-mode check, the whole save is handed to
	''' SaveLensFileDialog.
	''' </summary>
	Public Sub HozonWithNamae_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HozonWithNamae.Click
		Dim Index As Short = HozonWithNamae.GetIndex(eventSender)

        Dim Message As String
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                Message = "Before leaving spreadsheet cell, "
                Message = Message & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Message, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                Message = "データセルに入力中です。"
                Message = Message & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Message, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If

        If TrialFlag = 1 Then
            ' A temporary TopMost form is used as the message box owner so the notice appears in
            ' front of other windows; Using disposes it once the box is closed.
            Using FrmForMessage As New System.Windows.Forms.Form
                FrmForMessage.TopMost = True
                If Language = "ENG" Then
                    MessageBox.Show(FrmForMessage, "Not available for Unregistered user.")
                Else
                    MessageBox.Show(FrmForMessage, "この機能は、未登録版では使えません。")
                End If
            End Using
            Exit Sub
        End If

        Call SaveLensFileDialog()
    End Sub
	
    Private Sub IndexOptionMnu_Click()
    End Sub
	
	''' <summary>
	''' Checks the lens in a fixed order: infinite object distance, no reflective surface, no
	''' curvature solve, air in image space, then ConfirmE. Only then does it set Mokuteki to 4 and
	''' rebuild Tansaku as the inner-group search dialog.
	''' </summary>
	Public Sub InnerFocus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InnerFocus.Click
		Dim Index As Short = InnerFocus.GetIndex(eventSender)
        Dim X As Short
        Dim i, k, i0 As Short
		Dim Message As String
		
		If Language = "ENG" Then
			If EditOpen = 0 Then
				MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
				Exit Sub
			ElseIf EditOpen = 1 And TempText <> "" Then 
				Message = "Before leaving spreadsheet cell, "
				Message = Message & vbCrLf & "press Enter-key to validate the input, Or press Esc-key to cancel the input."
				MsgBox(Message, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If
		Else 
			If EditOpen = 0 Then
				MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
				Exit Sub
			ElseIf EditOpen = 1 And TempText <> "" Then 
				Message = "データセルに入力中です。"
				Message = Message & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
				MsgBox(Message, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If
		End If
		
		
		If TrialFlag = 1 Then 
			If Language = "ENG" Then 
				MsgBox("Not available for Unregistered user.", MsgBoxStyle.Critical, AppName)
			Else 
				MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.Critical, AppName)
			End If
			Exit Sub
		End If
		
		
        ' The object distance Th(0) is judged by magnitude, so a large negative value counts as
        ' infinite too; anything below FinInf is rejected.
        If Math.Abs(Th(0)) < FinInf Then
            If Language = "ENG" Then
                MsgBox("Not available for the lens with finite ( <" & FinInfStr & ") object distance.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("この機能は物体距離が無限遠（≧ " & FinInfStr & "）の系に対して適用されます。", MsgBoxStyle.Critical, AppName)
            End If
            Exit Sub
        End If

		' CheckReflect is asked about surfaces 1 through Msurf - 1, and any nonzero result means
		' the lens contains a reflective surface.
		If CheckReflect(1, Msurf - 1) <> 0 Then 
			If Language = "ENG" Then 
				MsgBox("Not available for the lens including the reflective surface.", MsgBoxStyle.Critical, AppName)
			Else 
				MsgBox("反射面を含む系には適用できません", MsgBoxStyle.Critical, AppName)
			End If
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		
		'曲率半径の「ソルブ解除」
		k = 0
		' k acts as a found flag and is set by the first surface whose iSolvCv is nonzero; later
		' surfaces are not examined.
		For i = 1 To Msurf - 1
			If iSolvCv(i) <> 0 Then
				k = 1
				Exit For
			End If
		Next 
		If k <> 0 Then 
			If Language = "ENG" Then 
				Message = "Not available for the lens including the 'Curvature Solve' surface. "
				Message = Message & vbCrLf & "Remove the solve specification."
			Else 
				Message = "曲率半径の角度ソルブ指定面を含む系には適用できません。"
				Message = Message & vbCrLf & "ソルブ指定は解除してください。"
			End If
			MsgBox(Message, MsgBoxStyle.Critical, AppName)
			Exit Sub
		End If
		
		' The last medium index must be exactly 1 in absolute value, so 1.0 and -1.0 pass but
		' 1.0001 fails. On failure the grid cursor moves to column 4 of row RowCount - 2 to point
		' at that medium.
		If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then 
			LDrow = Lens.RowCount - 2
			LDcol = 4
			If Language = "ENG" Then 
				MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, AppName)
			Else 
				MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, AppName)
			End If
			Lens.CurrentCell = Lens.Item(LDcol, LDrow)
			Exit Sub
		End If
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' i is cleared before the call because ConfirmE reports failure through it; the wait
        ' cursor covers only the check.
        i = 0 : i0 = 0 : Call ConfirmE(i0, i)
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		If i <> 0 Then Exit Sub
		
		' Mokuteki is set before Tansaku is reopened, so the new dialog starts with this mode
		' already in place.
		Mokuteki = 4
		
		' Tansaku is closed and shown again rather than only refreshed. The English button
		' captions are set just for ENG; otherwise they are left unchanged.
		Hyouji.Close()
		Tansaku.Close()
		If Language = "ENG" Then 
			Tansaku.ExeCute.Text = "Execute"
			Tansaku.TansakuCancell.Text = "Cancel"
			Tansaku.HelpButton.Text = "Help[F1]"
			Tansaku.MemoShokika.Text = "Clear Memory"
			Tansaku.MemoryHozon.Text = "Save to Memory"
			Tansaku.MemoryHyouji.Text = "Display Memory"
		End If
		Tansaku.Show()


        ' ThTemp is cleared for every index from 0 to Msurf inclusive, so the array needs at least
        ' Msurf + 1 elements.
        For X = 0 To Msurf
            ThTemp(X) = 0.0#
        Next X


		If Language = "ENG" Then 
			Tansaku.Text = "Inner Lens Move for finite conjugate" 
        Else 
            Tansaku.Text = "近距離補正（内部移動）" 
        End If
		' F1 help for this dialog is tied to a topic selected by topic ID.
		Tansaku.HelpProvider1.SetHelpNavigator(Tansaku, HelpNavigator.TopicId)
		Tansaku.HelpProvider1.SetHelpKeyword(Tansaku, "15000")
		Tansaku.Controls.Item("Head").Visible = True
		If Language = "ENG" Then 
			Tansaku.Controls.Item("Head").Text = "This function explores the position of the indicated inner component to bring the given Object-Image distance retaining overall length and image distance."
		Else 
			Tansaku.Controls.Item("Head").Text = "内部レンズ群を移動します。全系の全厚と無限共役時の像点距離は保持して、" & vbCrLf & "指定の物像間距離になる位置を探します。"
		End If

		Tansaku.Controls.Item("FocusLabel").Visible = True 
		If Language = "ENG" Then 
			Tansaku.FocusLabel.Text = "Indicate the inner component to move."
		Else 
			Tansaku.Controls.Item("FocusLabel").Text = "移動する内部レンズ群を指定してください" 
        End If
		' Fields the dialog uses in other modes are reused here. FcsNbr is hidden, while BariNbr
		' and CompeNbr take the first and last surface numbers of the group that moves.
		Tansaku.Controls.Item("FcsNbr").Visible = False
		Tansaku.Controls.Item("FcsNbr").Enabled = False

		Tansaku.Controls.Item("BariLabel").Visible = True
		If Language = "ENG" Then 
			Tansaku.BariLabel.Text = "First surf number"
		Else 
			Tansaku.Controls.Item("BariLabel").Text = "開始面番号" 
        End If
		Tansaku.Controls.Item("BariNbr").Visible = True
		Tansaku.Controls.Item("BariNbr").Enabled = True
		Dim aLabel1 As Object = "     "
		Tansaku.Controls.Item("CompeLabel").Visible = True
		If Language = "ENG" Then 
			Tansaku.CompeLabel.Text = "Last surf number"
		Else 
			Tansaku.Controls.Item("CompeLabel").Text = "最終面番号" 
        End If
		Tansaku.Controls.Item("CompeNbr").Visible = True
		Tansaku.Controls.Item("CompeNbr").Enabled = True
		Dim aLabel0 As Object = "     "
		Tansaku.Controls.Item("ObjLabel").Visible = False
		Tansaku.Controls.Item("ObjGiven").Visible = False
		Tansaku.Controls.Item("ObjGiven").Enabled = False
		' ObjGivenV and BfGivenV are set to zero while their input boxes are hidden, so no earlier
		' value stays in them for this mode.
		ObjGivenV = 0.0#
		Tansaku.Controls.Item("ObjComment").Visible = False

		Tansaku.Controls.Item("DefocusLabel").Visible = True 
		If Language = "ENG" Then 
			Tansaku.Controls.Item("DefocusLabel").Text = "Indicate Object-Image Dist (Image dist in Infinite Conjugate is maintained)" 
        Else 
            Tansaku.Controls.Item("DefocusLabel").Text = "物像間距離を指定して下さい（無限共役の像点距離を保存）" 
        End If
		Tansaku.Controls.Item("BfGiven").Visible = False
		Tansaku.Controls.Item("BfGiven").Enabled = False
		BfGivenV = 0.0#
		Tansaku.Controls.Item("DefocusComment").Visible = False
		Tansaku.Controls.Item("ZtargetLabel").Visible = False
		' Only Ztarget stays as an input, without its label, and it takes the requested
		' object-image distance.
		Tansaku.Controls.Item("Ztarget").Visible = True
		Tansaku.Controls.Item("Ztarget").Enabled = True
		Tansaku.Controls.Item("MokuhyoComment").Visible = False

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub

    ''' <summary>
    ''' After the guard, the air check in image space and ConfirmE, it sets both interface flags to
    ''' -1, disables the main form and shows Rout with its graph menu hidden and Copy visible.
    ''' </summary>
    Private Sub Kakunin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Kakunin.Click
        Dim i, i0 As Short
		Dim Message As String
		
		If Language = "ENG" Then 
			If EditOpen = 0 Then 
				MsgBox("Lens data is not open.", MsgBoxStyle.OkOnly, AppName)
				Exit Sub
			ElseIf EditOpen = 1 And TempText <> "" Then 
				Message = "Before leaving spreadsheet cell, "
				Message = Message & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
				MsgBox(Message, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If
		Else 
			If EditOpen = 0 Then 
				MsgBox("レンズデータが開かれていません。", MsgBoxStyle.OkOnly, AppName)
				Exit Sub
			ElseIf EditOpen = 1 And TempText <> "" Then 
				Message = "データセルに入力中です。"
				Message = Message & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
				MsgBox(Message, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If
		End If
		
		If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then 
			LDrow = Lens.RowCount - 2
			LDcol = 4
			If Language = "ENG" Then 
				MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, AppName)
			Else 
				MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, AppName)
			End If
			Lens.CurrentCell = Lens.Item(LDcol, LDrow)
			Exit Sub
		End If
		
        i = 0 : i0 = 0 : Call ConfirmE(i0, i)
		If i <> 0 Then Exit Sub
		
		RayInterFace = -1
		EvalInterFace = -1
		' Rout is opened with Show, which does not block, so disabling this form is what stops
		' input to the grid while Rout is open.
		Me.Enabled = False
		Rout.MnuGraph.Visible = False
		Rout.Copy.Visible = True
		Rout.Show()
    End Sub

	Private Sub Lens_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
	End Sub

	''' <summary>
	''' While an edit is pending (TempText non-empty), any move to another cell snaps the current
	''' cell back to TempCol and TempRow.
	''' </summary>
	Private Sub Lens_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Lens.ForeColor = System.Drawing.ColorTranslator.FromOle(CellForeColor)
		If TempText <> "" Then Lens.CurrentCell = Lens.Item(TempCol, TempRow)
	End Sub
	''' <summary>
	''' A grid with 4 or fewer rows counts as empty, and data that fails ConfirmE is not written.
	''' </summary>
	Private Sub LensBackup_Click()
        Dim i, i0 As Short
		
		If Lens.RowCount <= 4 Then
			MsgBox("ﾚﾝｽﾞﾃﾞｰﾀがありません", MsgBoxStyle.Exclamation, "ﾚﾝｽﾞﾊﾞｯｸｱｯﾌﾟ")
			Exit Sub
		End If
		
        i = 0 : i0 = 0 : Call ConfirmE(i0, i)
		If i <> 0 Then
			MsgBox("ﾚﾝｽﾞﾃﾞｰﾀが不正です。ｾｰﾌﾞされません", MsgBoxStyle.Exclamation, "ﾚﾝｽﾞﾊﾞｯｸｱｯﾌﾟ")
			Exit Sub
		End If
		
        ' Opening in Output mode truncates any existing BackUp.mos in the current working
        ' directory before Out330 is called.
        FileOpen(6, "BackUp.mos", OpenMode.Output)
		Call Out330()
		
		Controls.Item("Lens").Focus()
	End Sub

	''' <summary>
	''' Rejects a stop position that places the entrance pupil on the object surface. It then resets
	''' the drawing variables, selects surfaces 1 to Msurf - 1 and reopens LensDrawG as a form owned
	''' by this one.
	''' </summary>
	Private Sub LensDrawButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LensDrawButton.Click
		Dim Message As String
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                Message = "Before leaving spreadsheet cell, "
                Message = Message & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Message, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                Message = "データセルに入力中です。"
                Message = Message & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Message, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If

        ' The pupil coincides with the object when Th(0) + EntPupil is within 1e-6 of zero. For
        ' example, Th(0) = 100 and EntPupil = -100 give 0 and are rejected, and SCY1 is cleared.
        If Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                Message = "Stop position is inappropriate."
                Message = Message & vbCrLf & "Entrance pupil position is same with object surface."
            Else
                Message = "絞り面の指定が不適切です"
                Message = Message & vbCrLf & "入射瞳が物体面に重なります"
            End If
            MsgBox(Message, MsgBoxStyle.Critical, AppName)
            SCY1 = 0.0#
            Exit Sub
        End If
        Me.WindowState = FormWindowState.Normal
        DrawScaleFactor = 1.0#
        as_xzero_move = 0
        as_yzero_move = 0
        LenSca = 0
        LenScaX = 0
        LenScaY = 0
        LenStaSurf = 1
        LenEndSurf = Msurf - 1
        ' The before and after extents are restored from their saved copies, while scale and
        ' offsets go back to their defaults.
        LenBeforeU = LenBeforeUsaved
        LenAfterU = LenAfterUsaved
        ' Surface 1 is skipped when Th(0) + Th(1) is within 1e-5 of zero and Rn(1, 1) is within
        ' 1e-5 of 1. For example, Th(0) = -5 with Th(1) = 5 in air starts the drawing at surface
        ' 2. Otherwise LenStaSurf stays at 1, because it was just set to 1 and the ElseIf branch
        ' matches.
        If Math.Abs(Th(0) + Th(1)) < 0.00001 And LenStaSurf = 1 And (Math.Abs(Rn(1, 1) - 1) < 0.00001) Then
            LenStaSurf = 2
        ElseIf LenStaSurf <= 1 Then
        Else
            LenStaSurf = LenStaSurf - 1
        End If
        LenEPplot = 0    'open dialog default start =0
        LenDummyPlot = 0
        ' LensDrawG is closed and shown again so it opens with the values set above; as an owned
        ' form it stays in front of this form and minimizes with it.
        LensDrawG.Close()
        LensDrawG.Show()
        AddOwnedForm(LensDrawG)
        LensDrawG.Focus()
    End Sub


End Class
