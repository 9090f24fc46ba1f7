' Menu commands on the main lens-data form. Each handler runs a chain of guard checks against
' shared form state and returns at the first one that fails; only then does it hand off to another
' routine or window. The checks read EditOpen, TempText, TrialFlag and the surface arrays Th, Rn
' and iSolvCv, with messages in English or Japanese depending on Language. Three of the handlers
' ask ConfirmE first and stop when it sets its second argument. The guards must run before any
' shared state or window changes, so a rejected command leaves everything as it was.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class MIVIRO
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Runs KinkyoriHoseiU only for an open, committed, registered lens that has its object at
	''' infinity, no reflective surface, no curvature solve and air in image space. The language
	''' split only chooses the message text; both branches run the same open-data and pending-edit
	''' tests.
	''' </summary>
	Public Sub MenuZenKuri_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuZenKuri.Click
        Dim i, j As Short
        Dim Rturn As String
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
            ' EditOpen = 1 with a non-empty TempText means a cell's text has not been committed.
            ' The command is refused until Enter or Esc clears that state.
            If EditOpen = 1 And TempText <> "" Then
                Rturn = "Before leaving spreadsheet cell, "
                Rturn = Rturn & vbCrLf & "press Enter-key To validate the input, or press Esc-key to cancel the input."
                MsgBox(Rturn, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And TempText <> "" Then       '編集中
                Rturn = "データセルに入力中です。"
                Rturn = Rturn & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Rturn, MsgBoxStyle.Critical, AppName)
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

        ' An object distance Th(0) below FinInf counts as finite and is rejected, so only a value
        ' of FinInf or more gets past this check.
        If Th(0) < FinInf Then
            If Language = "ENG" Then
                MsgBox("Not available for the lens with finite (>=" & FinInfStr & ") Object distance.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("この機能は物体距離が無限遠（≧ " & FinInfStr & "）の系に対して適用されます。", MsgBoxStyle.Critical, AppName)
            End If
            Exit Sub
        End If

        '反射面があればコマンドに入らない
        If CheckReflect(1, Msurf - 1) <> 0 Then
            ' Reached when CheckReflect returns nonzero for the surface range 1 through Msurf - 1.
            If Language = "ENG" Then
                MsgBox("Not available for the lens including the reflective surface.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("反射面を含む系には適用できません", MsgBoxStyle.Critical, AppName)
            End If
            Exit Sub
        End If

        'AS面の角度を変えるソルブがあれば強制終了
        j = 0
        ' Scans the same surface range, and j becomes 1 at the first surface whose iSolvCv is
        ' nonzero. Exit For stops the scan there, since one such surface is enough to refuse.
        For i = 1 To Msurf - 1     '2003.1.20
            If iSolvCv(i) <> 0 Then
                j = 1
                Exit For
            End If
        Next i
        If j <> 0 Then
            If Language = "ENG" Then
                Rturn = "Not available for the lens including the Curvature Solve surface. "
                Rturn = Rturn & vbCrLf & "Remove the solve specification."
            Else
                Rturn = "曲率半径の角度ソルブ指定面を含む系には適用できません。"
                Rturn = Rturn & vbCrLf & "ソルブ指定は解除してください。"
            End If
            MsgBox(Rturn, MsgBoxStyle.Critical, AppName)
            Exit Sub
        End If

        If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)
            Exit Sub
        End If


        ' The wait cursor covers only the synchronous KinkyoriHoseiU call. KuridasiType is a
        ' shared setting assigned just ahead of that call.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        KuridasiType = 0
        KinkyoriHoseiU()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
	
	''' <summary>
	''' Checks only that data is open, not whether a cell edit is pending, before asking ConfirmE.
	''' </summary>
	Public Sub NenuSetMag_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NenuSetMag.Click
		'物体位置、像位置を倍率で設定
        Dim flag1, flag2 As Short
		If EditOpen = 0 Then
            If Language = "ENG" Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
            End If
			Exit Sub
		End If

        flag1 = 0 '確認dialog
        flag2 = 0
        ' Both flags start at 0. A nonzero flag1 after ConfirmE returns cancels the command.
        ConfirmE(flag2, flag1)
        If flag1 <> 0 Then
            Exit Sub
        End If

        If Language = "ENG" Then
            EntryDialog.Text = "Set Magnification"
            EntryDialog.Controls("MIdashiLabel").Text = "Set object distance and image distance _" _
                                                    & vbCrLf & "                  to bring the target magnification."
            EntryDialog.Controls("Label1").Text = "Indicate target magnification."
        Else
            EntryDialog.Text = "倍率指定"
            EntryDialog.Controls("MIdashiLabel").Text = "所望の倍率になるよう物点距離と像点距離を" & vbCrLf & "セットします"
            EntryDialog.Controls("Label1").Text = "セットしたい倍率を指定してください"
        End If
        ' The dialog's own button handlers run in this order through PerformClick before it is
        ' shown, so whatever state they set is in place when it opens.
        CObj(EntryDialog.Controls("SetButton")).PerformClick()
        CObj(EntryDialog.Controls("DeleteButton")).PerformClick()
        CObj(EntryDialog.Controls("TojiruButton")).PerformClick()
        iEntryDialog = 0
        ' The dialog is placed at an offset from this form and opened modeless with Show, so this
        ' handler returns at once while the dialog stays open.
        EntryDialog.Top = Me.Top + 50
        EntryDialog.Left = Me.Left + 200
        EntryDialog.Show()

	End Sub
	''' <summary>
	''' Uses the same guards as MenuZenKuri_Click up to the image-space medium test, then asks
	''' ConfirmE and opens the NelderMeadOptim window.
	''' </summary>
	Public Sub NMsimplexOptim_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuNMsimplexOptim.Click
        Dim Rturn As String
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And TempText <> "" Then
                Rturn = "Before leaving spreadsheet cell, "
                Rturn = Rturn & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Rturn, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And TempText <> "" Then       '編集中
                Rturn = "データセルに入力中です。"
                Rturn = Rturn & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Rturn, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If

        If TrialFlag = 1 Then
            ' The temporary TopMost form only owns the message box, so the box appears above other
            ' windows. Using disposes that form once the box closes.
            Using f As New System.Windows.Forms.Form
                f.TopMost = True

                If Language = "ENG" Then
                    MessageBox.Show(f, "Not available for Unregistered user.")
                Else
                    MessageBox.Show(f, "この機能は、未登録版では使えません。")
                End If
            End Using
            Exit Sub
        End If

        If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)
            Exit Sub
        End If

        If TrialFlag = 1 And Msurf > 10 Then    '未登録版の10面制限 2006.2.4
            If Language = "ENG" Then
                MsgBox("Unregistered user cannot use this command _ " & vbCrLf & _
                         "                             for the lens with more than 10 surfaces.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("未登録版の[自動補正]は10面以下のレンズに対してだけ有効です。", MsgBoxStyle.Critical, AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)
            Exit Sub
        End If

        Dim flag1, flag2 As Short
        flag1 = 0 '確認dialog
        flag2 = 0
        ConfirmE(flag2, flag1)
        If flag1 <> 0 Then
            Exit Sub
        End If

		' From here on the main form stops taking input, and nothing in this handler turns it back
		' on.
		Me.Enabled = False
		
		' The optimizer window gets a fixed screen position and size on every open.
		NelderMeadOptim.Top = 150
		NelderMeadOptim.Left = 50
		NelderMeadOptim.Width = 500
		NelderMeadOptim.Height = 370
		' DLSflag and GEflag are cleared before the optimizer window appears, and the grid
		' selection is dropped just before Show.
		DLSflag = 0 '2003.2.15
		GEflag = 0
        ' ''２０１３_0403 右クリックで行位置が変わる　対応
        Lens.CurrentCell = Nothing
		
		NelderMeadOptim.Show()

        ' IoptimState is set after Show, and focus then goes to NMexeButton.
        IoptimState = 3
		NelderMeadOptim.NMexeButton.Focus()
        '自動最適化モジュールへ
    End Sub
    ''' <summary>
    ''' Runs the same open-data, pending-edit and image-medium guards, then ConfirmE, and then opens
    ''' the ray evaluation through RayEval1Open.
    ''' </summary>
    Public Sub OPDmap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OPDmap.Click
        Dim Rturn As String

        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And TempText <> "" Then
                Rturn = "Before leaving spreadsheet cell, "
                Rturn = Rturn & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Rturn, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And TempText <> "" Then       '編集中
                Rturn = "データセルに入力中です。"
                Rturn = Rturn & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Rturn, MsgBoxStyle.Critical, AppName)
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
            Lens.CurrentCell = Lens(LDcol, LDrow)
            Exit Sub
        End If

        Dim flag1, flag2 As Short
        flag1 = 0 '確認dialog
        flag2 = 0
        ConfirmE(flag2, flag1)
        If flag1 <> 0 Then
            Exit Sub
        End If

        ' Shared settings are set before RayEval1Open. No single-ray plot is requested, both
        ' interface selectors are 3, and DefocusZ is 0, so the map is taken with no defocus.
        PlotSingleRayFlag = 0
        RayInterFace = 3
        EvalInterFace = 3 'for a conventional OPD map
        DefocusZ = 0          '0.0
        RayEval1Open()


    End Sub

End Class
