' Two click handlers on the main form check the open lens data, then close, reopen and set up the
' shared Tansaku form for a zoom-position search: 2 groups for G2tansaku and 3 groups for
' G3Tansaku. Both refuse to start when no lens data is open or a grid cell edit is pending. Both
' also stop when ConfirmE returns a nonzero local YugenFlag, or when the last medium index
' Rn(Msurf - 1, 1) is not ±1. Each handler writes Mokuteki, Gunsu and Finite into DEFINI and
' resets DEFINI's per-field values to 0 for the inputs it hides. It then sets which of Tansaku's
' labels and input boxes are visible and enabled. The 3-group handler adds checks on trial mode,
' reflective surfaces, solves, pickups and finite object distance.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class MIVIRO
	Inherits System.Windows.Forms.Form
	
#Region "Windows フォーム デザイナによって生成されたコード "
#End Region 
	
	Public Sub G2tansaku_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles G2tansaku.Click
		Dim Index As Short = G2tansaku.GetIndex(eventSender)
		
		Dim Dummy As String
		
		' Both language branches run the same two guards and differ only in message text. EditOpen
		' = 0 means no lens data is open. EditOpen = 1 with a non-empty TempText means a cell edit
		' is still pending, and the user must commit it with Enter or cancel it with Esc before
		' searching.
		If Language = "ENG" Then
			If DEFINI.EditOpen = 0 Then
				MsgBox("Lens data Is Not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
				Exit Sub
			End If
			If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
				Dummy = "Before leaving spreadsheet cell, "
				Dummy = Dummy & vbCrLf & "press Enter-key to validate the input, Or press Esc-key to cancel the input."
				MsgBox(Dummy, vbCritical, DEFINI.AppName)
				Exit Sub
			End If
		Else
			If DEFINI.EditOpen = 0 Then
				MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
				Exit Sub
			End If
			If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
				Dummy = "データセルに入力中です。"
				Dummy = Dummy & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
				MsgBox(Dummy, vbCritical, DEFINI.AppName)
				Exit Sub
			End If
		End If
		
		'REFLECTION CHECK
		If System.Math.Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
			'REFLECTION
			ComAnalysis.LDrow = Lens.RowCount - 2
			' With the row index RowCount - 2, column 4 picks the grid cell that is made current
			' after the message. This points the user at the image-space medium that failed the
			' |Rn| = 1 test.
			ComAnalysis.LDcol = 4
			If Language = "ENG" Then
				MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
			Else
				MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
			End If
			Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
			Exit Sub
		End If
		
		System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
		Dim YugenFlag As Short = 0
		Dim Tlimit As Short = 0
		' The wait cursor is shown only while ConfirmE runs. A nonzero local YugenFlag afterwards
		' ends the handler before Tansaku is touched.
		ConfirmE(Tlimit, YugenFlag)
		System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
		If YugenFlag <> 0 Then Exit Sub
		
		' This handler goes on only when DEFINI.YugenFlag is nonzero. The 3-group handler does the
		' reverse and rejects DEFINI.YugenFlag = 1.
		If DEFINI.YugenFlag = 0 Then Exit Sub
		
		' Gunsu is 2 here and 3 in the 3-group handler; in both handlers Mokuteki is 1.
		DEFINI.Mokuteki = 1
		DEFINI.Gunsu = 2
		
		' Tansaku is closed before it is shown again, and the grid's current cell is cleared in
		' between. Here Finite is set only after Show, while the 3-group handler sets it before
		' Close.
		Tansaku.Close()
		
		Lens.CurrentCell = Nothing
		
		Tansaku.Show()
		DEFINI.Finite = 0
		
		Tansaku.Text = "2群ズームのポジション探索"
		Tansaku.Controls("Head").Visible = True
		
		Tansaku.Controls("Head").Text = "結像2群ズームレンズに対して、指定の焦点距離をもたらす群間距離を探索します。物体距離は無限遠のデータを扱います。"
		
		' In the 2-group dialog only BariNbr is left visible and enabled. FcsNbr, CompeNbr,
		' ObjGiven and BfGiven are hidden and disabled, and their DEFINI values are set to 0, so
		' no number from an earlier search remains in them.
		Tansaku.Controls("FocusLabel").Visible = False
		Tansaku.Controls("FocusLabel").Text = "第1群の最終面番号"
		Tansaku.Controls("FcsNbr").Visible = False
		Tansaku.Controls("FcsNbr").Enabled = False
		DEFINI.FcsNbrV = 0
		
		Tansaku.Controls("BariLabel").Visible = True
		Tansaku.Controls("BariLabel").Text = "前群の最終面番号"
		Tansaku.Controls("BariNbr").Visible = True
		Tansaku.Controls("BariNbr").Enabled = True
		
		Tansaku.Controls("CompeLabel").Visible = False
		Tansaku.Controls("CompeLabel").Text = "第3群の最終面番号"
		Tansaku.Controls("CompeNbr").Visible = False
		Tansaku.Controls("CompeNbr").Enabled = False
		DEFINI.CompeNbrV = 0
		
		Tansaku.Controls("ObjLabel").Visible = False
		Tansaku.Controls("ObjLabel").Text = "物点距離:"
		Tansaku.Controls("ObjGiven").Visible = False
		Tansaku.Controls("ObjGiven").Enabled = False
		DEFINI.ObjGivenV = 0
		Tansaku.Controls("ObjComment").Visible = False
		Tansaku.Controls("ObjComment").Text = "0の時､ﾚﾝｽﾞﾃﾞｰﾀを採用"
		
		Tansaku.Controls("DefocusLabel").Visible = False
		Tansaku.Controls("DefocusLabel").Text = "ﾃﾞﾌｫｰｶｽ量"
		Tansaku.Controls("BfGiven").Visible = False
		Tansaku.Controls("BfGiven").Enabled = False
		Tansaku.Controls("DefocusComment").Visible = False
		Tansaku.Controls("DefocusComment").Text = "0の時､ｶﾚﾝﾄﾊﾞｯｸを採用"
		DEFINI.BfGivenV = 0
		
	End Sub
	
	''' <summary>
	''' Runs the same open-data and pending-edit guards, then refuses trial users, reflective
	''' systems, solve or pickup surfaces and finite object distance, before setting up Tansaku for
	''' a 3-group search.
	''' </summary>
	Public Sub G3Tansaku_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles G3Tansaku.Click
		Dim s, i As Short
		Dim Dummy As String
		
		If Language = "ENG" Then
			If DEFINI.EditOpen = 0 Then
				MsgBox("Lens data Is Not open.", MsgBoxStyle.Critical, DEFINI.AppName)
				Exit Sub
			End If
			If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
				Dummy = "Before leaving spreadsheet cell, "
				Dummy = Dummy & vbCrLf & "press Enter-key to validate the input, Or press Esc-key to cancel the input."
				MsgBox(Dummy, vbCritical, DEFINI.AppName)
				Exit Sub
			End If
		Else
			If DEFINI.EditOpen = 0 Then
				MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
				Exit Sub
			End If
			If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
				Dummy = "データセルに入力中です。"
				Dummy = Dummy & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
				MsgBox(Dummy, vbCritical, DEFINI.AppName)
				Exit Sub
			End If
		End If
		
		If Language = "ENG" Then
			If DEFINI.TrialFlag = 1 Then
				MsgBox("Not available for the unregistered user.", MsgBoxStyle.Critical, DEFINI.AppName)
				Exit Sub
			End If
		Else
			If DEFINI.TrialFlag = 1 Then
				MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.Critical, DEFINI.AppName)
				Exit Sub
			End If
		End If
		
		' CheckReflect scans surfaces 1 through Msurf - 1; any nonzero result blocks the search.
		If ComAnalysis.CheckReflect(1, DEFINI.Msurf - 1) <> 0 Then
			If Language = "ENG" Then
				MsgBox("Not available for the lens including reflective surface.", MsgBoxStyle.Critical, DEFINI.AppName)
			Else
				MsgBox("反射面を含む系には適用できません", MsgBoxStyle.Critical, DEFINI.AppName)
			End If
			System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
			Exit Sub
		End If
		
		' i becomes 1 at the first surface that has a curvature or thickness solve, or a nonzero
		' pickup coefficient in column 1 or 2, and the loop stops there. For example, if only
		' surface 3 has iSolvTh(3) = 2, the loop ends at s = 3 with i = 1. Under Option Strict
		' Off, a nonzero PickCoef(s, 2) counts as True even without a comparison.
		i = 0
		For s = 1 To DEFINI.Msurf - 1
			If ComAnalysis.iSolvCv(s) <> 0 Or ComAnalysis.iSolvTh(s) <> 0 Then
				i = 1
				Exit For
			End If
			If (ComAnalysis.PickCoef(s, 1) <> 0 Or ComAnalysis.PickCoef(s, 2)) Then
				i = 1
				Exit For
			End If
		Next s
		If Language = "ENG" Then
			If i Then
				Dummy = "Not available for the lens including Solve Or PickUp surface. "
				Dummy = Dummy & vbCrLf & "Remove those specifications."
				MsgBox(Dummy, vbCritical, DEFINI.AppName)
				Exit Sub
			End If
		Else
			If i Then
				Dummy = "曲率半径や面間隔のソルブまたはピックアップ指定面を含む系"
				Dummy = Dummy & vbCrLf & "には適用できません。これらの指定は解除してください。"
				MsgBox(Dummy, vbCritical, DEFINI.AppName)
				Exit Sub
			End If
		End If
		
		System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
		Dim YugenFlag As Short = 0
		Dim Tlimit As Short = 0
		ConfirmE(Tlimit, YugenFlag)
		System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
		If YugenFlag <> 0 Then Exit Sub
		
		' Only infinite-conjugate data passes this check. The message box title names the 3-group
		' search rather than AppName.
		If DEFINI.YugenFlag = 1 Then
			If Language = "ENG" Then
				Dummy = "Not available for the lens with finite distance."
				MsgBox(Dummy, vbCritical, "Zoom position for 3-group zoom lens")
			Else
				Dummy = "このメニューは無限遠物点距離のレンズデータに対してだけ有効です。"
				MsgBox(Dummy, vbCritical, "３群ズームのポジション探索")
			End If
			Exit Sub
		End If
		
		'REFLECTION CHECK
		If System.Math.Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
			'REFLECTION
			ComAnalysis.LDrow = Lens.RowCount - 2
			ComAnalysis.LDcol = 4
			If Language = "ENG" Then
				MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
			Else
				MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
			End If
			Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
			Exit Sub
		End If
		
		' Unlike the 2-group handler, DEFINI's mode values are all set before Tansaku is closed
		' and shown.
		DEFINI.Mokuteki = 1
		DEFINI.Gunsu = 3
		DEFINI.Finite = 0
		Tansaku.Close()
		
		' Button captions are set per language before Show, so they already appear when the form
		' is first drawn.
		If Language = "ENG" Then
			Tansaku.ExeCute.Text = "Execute"
			Tansaku.TansakuCancell.Text = "Cancel"
			Tansaku.HelpButton.Text = "Help[F1]"
			Tansaku.MemoShokika.Text = "Clear Memory"
			Tansaku.MemoryHozon.Text = "Save to Memory"
			Tansaku.MemoryHyouji.Text = "Display Memory"
		Else
			Tansaku.ExeCute.Text = "実行"
			Tansaku.TansakuCancell.Text = "閉じる"
			Tansaku.HelpButton.Text = "ヘルプ[F1]"
			Tansaku.MemoShokika.Text = "メモリー初期化"
			Tansaku.MemoryHozon.Text = "メモリーへ保存"
			Tansaku.MemoryHyouji.Text = "メモリー表示"
		End If
		
		' The help button is hidden even though its caption is set. Help for the form goes through
		' HelpProvider1, which looks it up by topic ID.
		Tansaku.HelpButton.Visible = False
		
		Tansaku.Show()
		If Language = "ENG" Then
			Tansaku.Text = "Zoom position for 3-group zoom lens"
		Else
			Tansaku.Text = "3群ズームのポジション探索"
		End If
		
		Tansaku.HelpProvider1.SetHelpNavigator(Tansaku, System.Windows.Forms.HelpNavigator.TopicId)
		Tansaku.HelpProvider1.SetHelpKeyword(Tansaku, "10000")
		
		Tansaku.Controls("Head").Visible = True
		If Language = "ENG" Then
			Tansaku.Head.Text = "This function calculates the position of the 3rd group component(G3) for the indicated space between the 1st group component(G1) And the 2nd group component(G2) to yield the indicated EFL of the infinite conjugate mechanical zoom lens."
		Else
			Tansaku.Controls("Head").Text = "機械補正型3群ズームレンズに対して、指定の焦点距離をもたらす群間距離を探索します。物体距離は無限遠の結像系を対象とします。"
		End If
		
		' Going by the labels, FcsNbr takes G1's last surface number, BariNbr takes G2's, and
		' BfGiven takes the G1-G2 space. The compensator and object-distance inputs stay hidden.
		Tansaku.Controls("FocusLabel").Visible = True
		If Language = "ENG" Then
			Tansaku.FocusLabel.Text = "Last surf number of G1"
		Else
			Tansaku.Controls("FocusLabel").Text = "第1群の最終面番号"
		End If
		Tansaku.Controls("FcsNbr").Visible = True
		Tansaku.Controls("FcsNbr").Enabled = True
		
		Tansaku.Controls("BariLabel").Visible = True
		If Language = "ENG" Then
			Tansaku.BariLabel.Text = "Last surf number of G2"
		Else
			Tansaku.Controls("BariLabel").Text = "第2群の最終面番号"
		End If
		Tansaku.Controls("BariNbr").Visible = True
		Tansaku.Controls("BariNbr").Enabled = True
		
		Tansaku.Controls("CompeLabel").Visible = False
		Tansaku.Controls("CompeNbr").Visible = False
		Tansaku.Controls("CompeNbr").Enabled = False
		
		Tansaku.Controls("ObjLabel").Visible = False
		Tansaku.Controls("ObjGiven").Visible = False
		Tansaku.Controls("ObjGiven").Enabled = False
		DEFINI.ObjGivenV = 0
		Tansaku.Controls("ObjComment").Visible = False
		
		Tansaku.Controls("DefocusLabel").Visible = True
		If Language = "ENG" Then
			Tansaku.DefocusLabel.Text = "G1-G2 Space"
		Else
			Tansaku.Controls("DefocusLabel").Text = "第1-2群間隔"
		End If
		Tansaku.Controls("BfGiven").Visible = True
		Tansaku.Controls("BfGiven").Enabled = True
		DEFINI.BfGivenV = 0
		' The comment label text changes with the language, but the label itself stays hidden.
		Tansaku.Controls("DefocusComment").Visible = False
		If Language = "ENG" Then
			Tansaku.Controls("DefocusComment").Text = "0 means image dist."
		Else
			Tansaku.Controls("DefocusComment").Text = "0の時､ｶﾚﾝﾄﾊﾞｯｸを採用"
		End If
		
		Tansaku.Controls("ZtargetLabel").Visible = True
		If Language = "ENG" Then
			Tansaku.ZtargetLabel.Text = "Target value"
		Else
			Tansaku.ZtargetLabel.Text = "目標値"
		End If
		' The target value entered in this dialog is labelled as the effective focal length.
		Tansaku.MokuhyoComment.Text = "(E.F.L.)"
		
		System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
		
	End Sub
	
End Class
