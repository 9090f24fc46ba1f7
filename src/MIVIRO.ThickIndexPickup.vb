' Holds the lens-grid handlers that open the pickup, solve, clear-aperture and central-obstruction
' dialogs for the surface in the grid's current row. Each handler takes the current row index as
' the surface number and writes shared fields such as iPickSurf, iPickRTG, tempPickCoef, iSolvSurf
' or iEntrySurf. Only then does it show PickUpOption, SolveOption or EntryDialog, so a dialog
' opens with those values already set. Thickness pickup and thickness solve exclude each other:
' each path refuses with a message while the other is set on that surface.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class MIVIRO
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Opens the positive thickness pickup dialog. A nonzero iSolvTh for the surface stops it with
	''' a message only, leaving every pickup field untouched.
	''' </summary>
	Private Sub PikThick0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim MesStr As String
		' The grid row index is used directly as the surface number, so row 0 is surface 0.
		iPickSurf = CShort(Lens.CurrentCell.RowIndex)
		If iSolvTh(iPickSurf) <> 0 Then
			If Language = "ENG" Then 
				MesStr = "Thickness of this surface has been defined by 'Solve' option."
				MesStr = MesStr & vbCrLf & "Solve option must be removed to use Pickup option."
				MesStr = MesStr & vbCrLf & "Direct input of the thickness to the cell "
				MesStr = MesStr & vbCrLf & "removes 'Solve' option."
			Else
				MesStr = "この面の面間隔はソルブ指定されています。"
				MesStr = MesStr & vbCrLf & "ピックアップ指定のためにはソルブを解除してください。"
				MesStr = MesStr & vbCrLf & "この面の面間隔を直接入力してEnterキーで確定する"
				MesStr = MesStr & vbCrLf & "ことでもソルブは解除されます。"
			End If
			MsgBox(MesStr, MsgBoxStyle.OKOnly, AppName)
		Else
			' The shared fields are written before the dialog is shown. Index 2 is the same
			' thickness slot that MnuThSolve checks through PickCoef(i, 2), and a coefficient of 1
			' marks a positive pickup.
			iPickRTG = 2
			tempPickCoef = 1
			If Language = "ENG" Then 
				My.Forms.PickUpOption.Text = "Positive Pickup of thickness"
				My.Forms.PickUpOption.Controls.Item("Label1").Text = "Pickup definition of Surf." & VB6.Format(iPickSurf, "0")
				' The inner Format turns the stored reference surface into whole-number text. The
				' "@@@@@" mask then right-aligns it in five characters, so 7 becomes four spaces
				' followed by "7".
				My.Forms.PickUpOption.Controls.Item("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG), "0"), "@@@@@")
			Else
				My.Forms.PickUpOption.Text = "面間隔の正ピックアップ"
				My.Forms.PickUpOption.Controls.Item("Label1").Text = "第" & VB6.Format(iPickSurf, "0") & "面の正ピックアップ指定"
				My.Forms.PickUpOption.Controls.Item("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG), "0"), "@@@@@")
			End If
			' Converting pixels to twips and back keeps the pixel value, so on a 900-pixel-high
			' screen the dialog's top lands at 450.
			My.Forms.PickUpOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 0.5)
			My.Forms.PickUpOption.Left = VB6.TwipsToPixelsX(ScrWidth * 0.5)
			My.Forms.PickUpOption.Show()
		End If
	End Sub
	
	''' <summary>
	''' Behaves like PikThick0_Click except for the coefficient and captions. It refuses when a
	''' thickness solve is set and otherwise opens the dialog as a negative thickness pickup.
	''' </summary>
	Private Sub PikThNegative_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikThNegative.Click
		Dim MesStr As String
        iPickSurf = CShort(Lens.CurrentCell.RowIndex)
		If iSolvTh(iPickSurf) <> 0 Then
			If Language = "ENG" Then 
				MesStr = "Thickness of this surface has been defined by 'Solve' option."
				MesStr = MesStr & vbCrLf & "Solve option must be removed to use Pickup option."
				MesStr = MesStr & vbCrLf & "Direct input of the thickness to the cell "
				MesStr = MesStr & vbCrLf & "removes 'Solve' option."
			Else
				MesStr = "この面の面間隔はソルブ指定されています。"
				MesStr = MesStr & vbCrLf & "ピックアップ指定のためにはソルブを解除してください。"
				MesStr = MesStr & vbCrLf & "この面の面間隔を直接入力してEnterキーで確定する"
				MesStr = MesStr & vbCrLf & "ことでもソルブは解除されます。"
			End If
			MsgBox(MesStr, MsgBoxStyle.OKOnly, AppName)
		Else
			iPickRTG = 2
			' A coefficient of -1 is what makes the pickup negative; surface and index are set
			' exactly as in the positive case.
			tempPickCoef = - 1
			If Language = "ENG" Then 
				My.Forms.PickUpOption.Text = "Negative Pickup of thickness"
				My.Forms.PickUpOption.Controls.Item("Label1").Text = "Pickup definition of Surf." & VB6.Format(iPickSurf, "0")
				My.Forms.PickUpOption.Controls.Item("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG), "0"), "@@@@@")
			Else
				My.Forms.PickUpOption.Text = "面間隔の負ピックアップ"
				My.Forms.PickUpOption.Controls.Item("Label1").Text = "第" & VB6.Format(iPickSurf, "0") & "面の負ピックアップ指定"
				My.Forms.PickUpOption.Controls.Item("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG), "0"), "@@@@@")
			End If
			My.Forms.PickUpOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 0.5)
			My.Forms.PickUpOption.Left = VB6.TwipsToPixelsX(ScrWidth * 0.5)
			My.Forms.PickUpOption.Show()
		End If
	End Sub
	
	''' <summary>
	''' Its body matches PikThNegative_Click line for line, so a change to either should be made to
	''' both to keep the two entry points consistent.
	''' </summary>
	Private Sub PikThickNegative0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim MesStr As String
        iPickSurf = CShort(Lens.CurrentCell.RowIndex)
		If iSolvTh(iPickSurf) <> 0 Then
			If Language = "ENG" Then 
				MesStr = "Thickness of this surface has been defined by 'Solve' option."
				MesStr = MesStr & vbCrLf & "Solve option must be removed to use Pickup option."
				MesStr = MesStr & vbCrLf & "Direct input of the thickness to the cell "
				MesStr = MesStr & vbCrLf & "removes 'Solve' option."
			Else
				MesStr = "この面の面間隔はソルブ指定されています。"
				MesStr = MesStr & vbCrLf & "ピックアップ指定のためにはソルブを解除してください。"
				MesStr = MesStr & vbCrLf & "この面の面間隔を直接入力してEnterキーで確定する"
				MesStr = MesStr & vbCrLf & "ことでもソルブは解除されます。"
			End If
			MsgBox(MesStr, MsgBoxStyle.OKOnly, AppName)
		Else
			iPickRTG = 2
			tempPickCoef = - 1
			If Language = "ENG" Then 
				My.Forms.PickUpOption.Text = "Negative Pickup of thickness"
				My.Forms.PickUpOption.Controls.Item("Label1").Text = "Pickup definition of Surf." & VB6.Format(iPickSurf, "0")
				My.Forms.PickUpOption.Controls.Item("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG), "0"), "@@@@@")
			Else
				My.Forms.PickUpOption.Text = "面間隔の負ピックアップ"
				My.Forms.PickUpOption.Controls.Item("Label1").Text = "第" & VB6.Format(iPickSurf, "0") & "面の負ピックアップ指定"
				My.Forms.PickUpOption.Controls.Item("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG), "0"), "@@@@@")
			End If
			My.Forms.PickUpOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 0.5)
			My.Forms.PickUpOption.Left = VB6.TwipsToPixelsX(ScrWidth * 0.5)
			My.Forms.PickUpOption.Show()
		End If
	End Sub
	
	''' <summary>
	''' Opens a glass pickup with index 3 and a positive coefficient. Unlike the thickness handlers
	''' it does not check any solve state first.
	''' </summary>
	Private Sub PikRN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikRN.Click
		iPickSurf = CShort(Lens.CurrentCell.RowIndex)
		iPickRTG = 3
		tempPickCoef = 1
		If Language = "ENG" Then 
			My.Forms.PickUpOption.Text = "Pickup Glass"
			' The Short is concatenated implicitly here, which gives the same text as Format "0"
			' for a whole surface number.
			My.Forms.PickUpOption.Label1.Text = "Surf." & iPickSurf & " Pickup Glass option"
			My.Forms.PickUpOption.iSurfBox.Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG), "0"), "@@@@@")
		Else
			My.Forms.PickUpOption.Text = "硝材のピックアップ"
			My.Forms.PickUpOption.Label1.Text = "第" & VB6.Format(iPickSurf, "0") & "面のピックアップ指定"
			My.Forms.PickUpOption.iSurfBox.Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG), "0"), "@@@@@")
		End If
		' Top uses the pixel height directly. ScrWidth holds twips, so it is converted to pixels.
		My.Forms.PickUpOption.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.5
		My.Forms.PickUpOption.Left = VB6.TwipsToPixelsX(ScrWidth * 0.5)
		My.Forms.PickUpOption.Show()
	End Sub
	
	''' <summary>
	''' Sets index 3 with a coefficient of -1. Its captions are always the Japanese text, whatever
	''' the Language setting.
	''' </summary>
	Private Sub PikRNnegative_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikRNnegative.Click
        iPickSurf = CShort(Lens.CurrentCell.RowIndex)
		iPickRTG = 3
		tempPickCoef = - 1
		My.Forms.PickUpOption.Text = "屈折率の負ピックアップ"
		My.Forms.PickUpOption.Controls.Item("Label1").Text = "第" & VB6.Format(iPickSurf, "0") & "面の負ピックアップ指定"
		My.Forms.PickUpOption.Controls.Item("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG), "0"), "@@@@@")
		My.Forms.PickUpOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 0.5)
		My.Forms.PickUpOption.Left = VB6.TwipsToPixelsX(ScrWidth * 0.5)
		My.Forms.PickUpOption.Show()
	End Sub
	
	''' <summary>
	''' Opens the thickness solve dialog, mirroring the pickup handlers' check. A nonzero thickness
	''' pickup coefficient on the row blocks it with a message only.
	''' </summary>
	Private Sub MnuThSolve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuThSolve.Click
        Dim i As Integer
		Dim MesStr As String
		
        i = Lens.CurrentCell.RowIndex
		If PickCoef(i, 2) <> 0 Then
			If Language = "ENG" Then 
				MesStr = "Thickness of this surface has been defined by 'Pickup' option."
				MesStr = MesStr & vbCrLf & "Pickup option must be removed to use Solve option."
				MesStr = MesStr & vbCrLf & "Direct input of the thickness to the cell "
				MesStr = MesStr & vbCrLf & "removes 'Pickup' option."
			Else
				MesStr = "この面の面間隔はピックアップ指定されています。"
				MesStr = MesStr & vbCrLf & "ソルブ指定のためにはピックアップを解除してください。"
				MesStr = MesStr & vbCrLf & "この面の面間隔を直接入力してEnterキーで確定する"
				MesStr = MesStr & vbCrLf & "ことでもピックアップは解除されます。"
			End If
			MsgBox(MesStr, MsgBoxStyle.OKOnly, AppName)
		Else
			' The surface and solve type 2 must be set before SolveOption is shown, in the same
			' way the pickup handlers prepare their fields.
			iSolvSurf = CShort(i)
			iSolvType = 2
			My.Forms.SolveOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 0.5)
			My.Forms.SolveOption.Left = VB6.TwipsToPixelsX(ScrWidth * 0.5)
			My.Forms.SolveOption.Show()
		End If
	End Sub
	
	''' <summary>
	''' Sets the surface's IClap flag to 1 and lets setCAcom refresh the surface. Only rows 1
	''' through Msurf-1 are accepted, so with Msurf = 10 rows 0 and 10 return silently.
	''' </summary>
	Private Sub SelectON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectON.Click
		Dim i As Short
        i = CShort(Lens.CurrentCell.RowIndex)
		
        If i < 1 Or i > Msurf - 1 Then Exit Sub
		IClap(i) = 1
		setCAcom(i)
	End Sub
	
	''' <summary>
	''' Clears the IClap flag to 0 for the surface and calls setCAcom, using the same range guard as
	''' SelectON_Click.
	''' </summary>
	Private Sub SelectOFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectOFF.Click
		Dim i As Short
        i = CShort(Lens.CurrentCell.RowIndex)
		
        If i < 1 Or i > Msurf - 1 Then Exit Sub
		IClap(i) = 0
		setCAcom(i)
	End Sub
	
	''' <summary>
	''' Prepares EntryDialog for entering a central obstruction radius. It first checks that lens
	''' data is open and the surface number is valid. It then lets ConfirmE cancel the step, and
	''' finally localizes the captions and shows the dialog.
	''' </summary>
	Private Sub Obstruct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Obstruct.Click
        Dim i As Short
		Dim ConfirmError As Short
		Dim j As Short
		
		If EditOpen = 0 Then
			If Language = "ENG" Then 
				MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
			Else
				MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
			End If
			Exit Sub
		End If
		i = CShort(Lens.CurrentCell.RowIndex)
		iEntrySurf = i
		' The upper bound here is Msurf itself, one higher than in the clear-aperture handlers.
		' With Msurf = 10, row 10 is accepted here but rejected by SelectON_Click.
		If i < 1 Or i > Msurf Then
			If Language = "ENG" Then 
				MsgBox("Invalid surface number.", MsgBoxStyle.Critical, AppName)
			Else
				MsgBox("面番号が不適切です", MsgBoxStyle.Critical, AppName)
			End If
			Exit Sub
		End If
		iEntrySurf = i
		ConfirmError = 0
		j = 0
		' A non-zero ConfirmError from ConfirmE cancels the dialog. ConfirmError starts at 0, so only ConfirmE can
		' stop it.
		ConfirmE(j, ConfirmError)
		If ConfirmError <> 0 Then Exit Sub
		
		' Both language branches make DeleteButton visible. The English branch also sets
		' SetButton's text a second time through the Controls collection.
		If Language = "ENG" Then 
			My.Forms.EntryDialog.Text = "Setting obstruction data"
			My.Forms.EntryDialog.SetButton.Text = "Set"
			My.Forms.EntryDialog.DeleteButton.Text = "Delete"
			My.Forms.EntryDialog.TojiruButton.Text = "Close"
			My.Forms.EntryDialog.HelpButton.Text = "Help[F1]"
			My.Forms.EntryDialog.Controls.Item("MIdashiLabel").Text = "Setting Central Obstruction"
			My.Forms.EntryDialog.Controls.Item("Label1").Text = "Enter the radius of central obstruction at the surface " & i
			My.Forms.EntryDialog.Controls.Item("SetButton").Text = "Set"
			My.Forms.EntryDialog.Controls.Item("DeleteButton").Visible = True
		Else
			My.Forms.EntryDialog.Text = "遮蔽データの設定"
			My.Forms.EntryDialog.SetButton.Text = "設定"
			My.Forms.EntryDialog.DeleteButton.Text = "解除"
			My.Forms.EntryDialog.TojiruButton.Text = "閉じる"
			My.Forms.EntryDialog.HelpButton.Text = "ヘルプ[F1]"
			My.Forms.EntryDialog.Controls.Item("MIdashiLabel").Text = "中心遮蔽データを設定します"
			My.Forms.EntryDialog.Controls.Item("Label1").Text = "第" & i & "面の中心遮蔽半径を入力してください"
			My.Forms.EntryDialog.Controls.Item("DeleteButton").Visible = True
		End If
		' EntryDialog is opened with Show rather than as a modal dialog, so the main form is
		' disabled to stop grid input while the entry is pending. iEntryDialog = 1 is set
		' alongside as a shared mode value.
		Me.Enabled = False
		iEntryDialog = 1
		' The dialog is placed 50 pixels below and 100 pixels right of the main form's corner, so
		' it opens over that form rather than at a screen position.
		My.Forms.EntryDialog.Top = Me.Top + 50
		My.Forms.EntryDialog.Left = Me.Left + 100
		My.Forms.EntryDialog.Show()
	End Sub
End Class
