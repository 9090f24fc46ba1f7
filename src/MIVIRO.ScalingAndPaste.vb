' Handles the main form's menu commands for focal-length scaling, factor scaling, opening
' Explorer, and pasting buffered surfaces into the lens grid. Both scaling handlers run the same
' chain of guards on shared form state (EditOpen, TempText, Msurf, the solve and pickup arrays,
' Rn). Only when every guard passes and ConfirmE reports nothing to stop do they open the Chousei
' dialog, with ScaleType telling it which mode to run. The paste handler opens NEditLines blank
' rows through InsDel and fills them from the Edit* buffer arrays. It then rewrites their grid
' cells, rebinds per-cell context menus and calls ConfirmE before restoring the cursor.
Option Strict Off
Option Explicit On
Partial Friend Class MIVIRO
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Each guard shows its message in English or Japanese according to Language and returns early.
	''' The order matters: later checks read Msurf-based arrays that only hold meaningful data once
	''' lens data is open.
	''' </summary>
	Sub EflScaling_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EflScaling.Click
		Dim String1 As String
		Dim NothingToDo, SolveFlag As Short
		Dim Dmy1, j As Short
		Using g As System.Drawing.Graphics = Chousei.CreateGraphics()

		If Language = "ENG" Then
			' EditOpen 0 means no lens data is loaded. EditOpen 1 with a nonempty TempText means a
			' grid cell edit is still uncommitted, so scaling waits until Enter or Esc resolves
			' it.
			If EditOpen = 0 Then
				MsgBox("Lens data is not open.", MsgBoxStyle.Critical, AppName)
				Exit Sub
			ElseIf EditOpen = 1 And TempText <> "" Then
				String1 = "Before leaving spreadsheet cell, "
				String1 = String1 & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
				MsgBox(String1, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If
		Else
			If EditOpen = 0 Then
				MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
				Exit Sub
			ElseIf EditOpen = 1 And TempText <> "" Then
				String1 = "データセルに入力中です。"
				String1 = String1 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
				MsgBox(String1, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If
		End If

		If CheckReflect(1, Msurf - 1) <> 0 Then
			If Language = "ENG" Then
				MsgBox("This function is not applied to the lens including the reflective surface.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("反射面を含む系には適用できません", MsgBoxStyle.Critical, AppName)
			End If
			Cursor.Current = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If

		'曲率半径、面間隔ソルブのチェック；面間隔のピックアップもチェック
		SolveFlag = 0
		' Scans surfaces 1 to Msurf-1 and stops at the first one with a curvature or thickness
		' solve, or a nonzero PickCoef in column 1 or 2. Any single hit rejects the whole system.
		For j = 1 To Msurf - 1
			If iSolvCv(j) <> 0 Or iSolvTh(j) <> 0 Then
				SolveFlag = 1
				Exit For
			ElseIf PickCoef(j, 1) <> 0 Or PickCoef(j, 2) <> 0 Then
				SolveFlag = 1
				Exit For
			End If
		Next j

		If Language = "ENG" Then
			If SolveFlag <> 0 Then
				String1 = "This function is not applied to the lens including Solve or PickUp surface. "
				String1 = String1 & vbCrLf & "Remove those specification."
				MsgBox(String1, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If
		Else
			If SolveFlag <> 0 Then
				String1 = "曲率半径や面間隔のソルブまたはピックアップ指定面を含む系"
				String1 = String1 & vbCrLf & "には適用できません。これらの指定は解除してください。"
				MsgBox(String1, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If
		End If

		' A value of Rn(Msurf-1,1) other than ±1 counts as non-air. LDrow and LDcol are set to
		' column 4 of row RowCount-2 so the cursor lands on that cell after the message.
		If Math.Abs(Rn(Msurf - 1, 1)) <> 1# Then
			'媒質は空気の必要
			LDrow = CShort(Lens.RowCount - 2)
			LDcol = 4
			If Language = "ENG" Then
				MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, AppName)
			Else
				MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, AppName)
			End If
			Lens.CurrentCell = Lens.Item(LDcol, LDrow)
			Exit Sub
		End If

		NothingToDo = 0
		Dmy1 = 0
		' ConfirmE sets NothingToDo nonzero to abort, so the dialog only opens when it stays 0.
		ConfirmE(Dmy1, NothingToDo)

		If NothingToDo <> 0 Then Exit Sub

		'ダイアログの表示
		If Language = "ENG" Then
			Chousei.Text = "EFL scaling"
		Else
			Chousei.Text = "焦点距離スケーリング"
		End If

		Chousei.HelpProvider1.SetHelpNavigator(Chousei, System.Windows.Forms.HelpNavigator.TopicId)
		Chousei.HelpProvider1.SetHelpKeyword(Chousei, "12005")
		' ScaleType 0 selects EFL mode in the shared Chousei dialog. FactorScaling_Click uses the
		' same dialog with ScaleType 1 and help topic 12006.
		ScaleType = 0
		Chousei.Show()
		End Using

	End Sub


	''' <summary>
	''' Runs the same guard sequence as EflScaling_Click; only the caption, help topic and ScaleType
	''' differ. A change to one guard should be mirrored in the other handler.
	''' </summary>
	Sub FactorScaling_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FactorScaling.Click
		Dim String1 As String
		Dim NothingToDo, SolveFlag As Short
		Dim Dmy1, j As Short
		Dim g As System.Drawing.Graphics = Chousei.CreateGraphics()

		If Language = "ENG" Then
			If EditOpen = 0 Then
				MsgBox("Lens data is not open.", MsgBoxStyle.Critical, AppName)
				Exit Sub
			ElseIf EditOpen = 1 And TempText <> "" Then
				String1 = "Before leaving spreadsheet cell, "
				String1 = String1 & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
				MsgBox(String1, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If
		Else
			If EditOpen = 0 Then
				MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
				Exit Sub
			ElseIf EditOpen = 1 And TempText <> "" Then
				String1 = "データセルに入力中です。"
				String1 = String1 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
				MsgBox(String1, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If
		End If

		If CheckReflect(1, Msurf - 1) <> 0 Then
			If Language = "ENG" Then
				MsgBox("This function is not applied to the lens including the reflective surface.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("反射面を含む系には適用できません", MsgBoxStyle.Critical, AppName)
			End If
			Cursor.Current = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If

		'曲率半径、面間隔ソルブのチェック；面間隔のピックアップもチェック
		SolveFlag = 0
		For j = 1 To Msurf - 1
			If iSolvCv(j) <> 0 Or iSolvTh(j) <> 0 Then
				SolveFlag = 1
				Exit For
			ElseIf PickCoef(j, 1) <> 0 Or PickCoef(j, 2) <> 0 Then
				SolveFlag = 1
				Exit For
			End If
		Next j

		If Language = "ENG" Then
			If SolveFlag <> 0 Then
				String1 = "This function is not applied to the lens including Solve or PickUp surface. "
				String1 = String1 & vbCrLf & "Remove those specification."
				MsgBox(String1, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If
		Else
			If SolveFlag <> 0 Then
				String1 = "曲率半径や面間隔のソルブまたはピックアップ指定面を含む系"
				String1 = String1 & vbCrLf & "には適用できません。これらの指定は解除してください。"
				MsgBox(String1, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If
		End If

		If Math.Abs(Rn(Msurf - 1, 1)) <> 1# Then
			'媒質は空気の必要
			LDrow = CShort(Lens.RowCount - 2)
			LDcol = 4
			If Language = "ENG" Then
				MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, AppName)
			Else
				MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, AppName)
			End If
			Lens.CurrentCell = Lens.Item(LDcol, LDrow)
			Exit Sub
		End If

		NothingToDo = 0
		Dmy1 = 0
		ConfirmE(Dmy1, NothingToDo)

		If NothingToDo <> 0 Then Exit Sub

		'ダイアログの表示
		If Language = "ENG" Then
			Chousei.Text = "Factor scaling"
		Else
			Chousei.Text = "定率スケーリング"
		End If

		Chousei.HelpProvider1.SetHelpNavigator(Chousei, System.Windows.Forms.HelpNavigator.TopicId)
		Chousei.HelpProvider1.SetHelpKeyword(Chousei, "12006")
		ScaleType = 1
		Chousei.Show()

	End Sub


	''' <summary>
	''' Starts Windows Explorer as a separate process with normal focus; Index is not read.
	''' </summary>
	Private Sub FileKanri_Click(ByRef Index As Short)
		Dim I As Object

		I = Shell("Explorer.exe", AppWinStyle.NormalFocus)

	End Sub


	''' <summary>
	''' Pastes the buffered surfaces just before the first selected row, then rebinds menus and
	''' re-runs ConfirmE.
	''' </summary>
	Private Sub EditPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EditPaste.Click
		Dim String1 As String
		Dim TempMin, TempMax, TempSwap, LDCounter, j, j2, Dmy1, Dmy2 As Short
		Dim Dmy As Object
		Dim LDCoefx As Double
		Dim LDString As String

		If Language = "ENG" Then
			If EditOpen = 0 Then
				MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
				Exit Sub
			ElseIf EditOpen = 1 And TempText <> "" Then
				String1 = "Before leaving spreadsheet cell, "
				String1 = String1 & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
				MsgBox(String1, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If

			' NEditLines counts the surfaces held in the paste buffer; zero means nothing has been
			' copied or cut.
			If NEditLines < 1 Then
				MsgBox("None of pasted surface in clipboard storage.", MsgBoxStyle.Critical, AppName)
				Lens.Focus()
				Exit Sub
			End If
		Else
			If EditOpen = 0 Then
				MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
				Exit Sub
			ElseIf EditOpen = 1 And TempText <> "" Then
				String1 = "データセルに入力中です。"
				String1 = String1 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
				MsgBox(String1, MsgBoxStyle.Critical, AppName)
				Exit Sub
			End If

			If NEditLines < 1 Then
				MsgBox("クリップボードに貼付け面が保存されていません。", MsgBoxStyle.Critical, AppName)
				Lens.Focus()
				Exit Sub
			End If
		End If

		' Rejects the paste when the surface count after insertion would exceed LensUpLimNbr. For
		' example, 12 grid rows give 10 surfaces, so pasting 3 gives 13 and fails if the limit is
		' 12.
		If Lens.RowCount - 2 + NEditLines > LensUpLimNbr Then
			If Language = "ENG" Then
				MsgBox("Number of surfaces will be larger than Max number (" & CStr(LensUpLimNbr) & "). Request canceled.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("面数が制限(" & CStr(LensUpLimNbr) & ")を超えるので処理を行いません", MsgBoxStyle.OkOnly, AppName)
			End If
			Exit Sub
		End If

		' GetFirstRow and GetLastRow return -1 when no row is selected, which the TempMin <= 0
		' test below turns into the invalid-selection message. The swap keeps TempMin as the
		' smaller index.
		TempMin = Lens.Rows.GetFirstRow(DataGridViewElementStates.Selected)
		TempMax = Lens.Rows.GetLastRow(DataGridViewElementStates.Selected)
		If TempMax < TempMin Then
			TempSwap = TempMin
			TempMin = TempMax
			TempMax = TempSwap
		End If

		' Refuses row 0 and any selection that reaches past row Msurf+1.
		If TempMin <= 0 Or TempMax > Msurf + 1 Then
			If Language = "ENG" Then
				MsgBox("No selected surface, or Invalid selected surface.", MsgBoxStyle.Critical, AppName)
			Else
				MsgBox("選択行(面)が指定されていないか、適切ではありません。", MsgBoxStyle.Critical, AppName)
			End If
			Lens.Focus()
			Exit Sub
		End If

		If LensOrAsp = 1 And TempMin < 1 Then
			If Language = "ENG" Then
				MsgBox("'Paste' just before object surface is not permitted.", MsgBoxStyle.Critical, AppName)
			Else
				MsgBox("第0面の前に面を貼付けすることはできません。", MsgBoxStyle.Critical, AppName)
			End If
			Lens.Focus()
			Exit Sub
		End If


		' A selection past Msurf-1 would place the new rows just before the image surface, which
		' is refused when the last lens surface carries a solve.
		If LensOrAsp = 1 And TempMin > Msurf - 1 Then
			'前面付近にソルブがある場合、後ろに挿入はエラー（無限ループになるので）
			If iSolvCv(Msurf - 1) <> 0 Or iSolvTh(Msurf - 1) <> 0 Then
				If Language = "ENG" Then
					String1 = "If last lens surface have 'Solve' option," & vbCrLf
					String1 = String1 & "paste just before image surface is not permitted."
				Else
					String1 = "レンズ最終面にソルブ指定がある場合、" & vbCrLf
					String1 = String1 & "像面の前に面を貼付けすることはできません。"
				End If
				MsgBox(String1, MsgBoxStyle.Critical, AppName)
				Lens.Focus()
				Exit Sub
			End If
		End If

		' Only LensOrAsp 1 performs the insertion. With other values, or when the user answers No,
		' control falls through to the menu rebinding and ConfirmE.
		If LensOrAsp = 1 Then
			DataInsDelFlag = 1
			InsDelStartV = TempMin
			If Language = "ENG" Then
				String1 = "'Paste' copied or cut surfaces just before surf." & CStr(InsDelStartV) & "."
				Dmy = MsgBox(String1, MsgBoxStyle.YesNo, "Paste")
			Else
				String1 = "第" & CStr(InsDelStartV) & "面の前に複写(切取り)面を貼り付けます"
				Dmy = MsgBox(String1, MsgBoxStyle.YesNo, "複写(切取り)面の貼り付け")
			End If

			Select Case Dmy
				Case MsgBoxResult.Yes
					' The grid stays hidden while rows are opened and rewritten, and every exit
					' path below makes it visible again.
					Lens.Visible = False
					' InsDel takes its row count from InsDelNbrV. The old value is therefore
					' parked in Dmy, replaced by NEditLines for the call, and restored afterwards.
					' Dmy2 comes back nonzero when InsDel fails.
					Dmy = InsDelNbrV
					InsDelNbrV = NEditLines
					Dmy1 = 1
					InsDel(Dmy1, Dmy2)
					InsDelNbrV = CShort(Dmy)

					If Dmy2 <> 0 Then
						Lens.Visible = True
						Exit Sub
					Else
						'その面の下に入れておくデータを挿入 (Place editing data in cleared row)
						For j = 1 To NEditLines
							' Buffer entry j goes to row InsDelStartV-1+j. For example,
							' InsDelStartV 4 with 2 lines fills rows 4 and 5, which InsDel has
							' just opened.
							LDCounter = CShort(InsDelStartV - 1 + j)
							Rd(LDCounter) = EditRd(j)
							cv(LDCounter) = EditCv(j)
							Th(LDCounter) = EditTh(j)
							GLname(LDCounter) = EditGLname(j)
							GTP(LDCounter) = EditGTP(j)
							IREFL(LDCounter) = EditIREFL(j)
							For j2 = 0 To 5
								' Rn always copies slots 0 to 5 regardless of Nwave, and ASPV,
								' TILT and DEC also copy fixed slot ranges. Whole per-surface
								' records move, not just the fields visible in the grid.
								Rn(LDCounter, j2) = EditRn(j, j2)
							Next j2
							Clap(LDCounter) = EditClap(j)
							COBS(LDCounter) = EditCOBS(j)
							IClap(LDCounter) = EditIClap(j)
							Uclap(LDCounter) = EditUclap(j)
							IobsV(LDCounter) = EditIobsV(j)
							ObsXV(LDCounter) = EditObsYV(j)
							CAcom(LDCounter) = EditCAcom(j)
							SPCom(LDCounter) = EditSPCom(j)

							IASPV(LDCounter) = EditIASPV(j)
							For j2 = 0 To 4
								ASPV(LDCounter, j2) = EditASPV(j, j2)
							Next j2
							Conic(LDCounter) = EditConic(j)
							ITILT(LDCounter) = EditITILT(j)
							For j2 = 0 To 3
								TILT(LDCounter, j2) = EditTILT(j, j2)
							Next
							For j2 = 0 To 2
								DEC(LDCounter, j2) = EditDEC(j, j2)
							Next j2

							'スプレッドシートへの数値の書き込み
							LDCoefx = Rd(LDCounter)
							' Values are shown with six decimals and switch to scientific form at
							' magnitude 1e6 or more. For example, 2500000 becomes "2.500000E+06"
							' while 12.5 becomes "12.500000". Columns 1, 3 and 5 receive a single
							' space.
							LDString = LDCoefx.ToString("0.000000")
							If Math.Abs(LDCoefx) >= 1.0E+06 Then
								LDString = LDCoefx.ToString("0.000000E+00")
							End If
							Lens.Item(0, LDCounter).Value = LDString
							Lens.Item(1, LDCounter).Value = " "

							LDCoefx = Th(LDCounter)
							LDString = LDCoefx.ToString("0.000000")
							If Math.Abs(LDCoefx) >= 1.0E+06 Then
								LDString = LDCoefx.ToString("0.000000E+00")
							End If
							Lens.Item(2, LDCounter).Value = LDString
							Lens.Item(3, LDCounter).Value = " "
							LDString = GLname(LDCounter)
							Lens.Item(4, LDCounter).Value = LDString
							Lens.Item(5, LDCounter).Value = " "

							' Wavelength j2 goes to column 5+j2. With Nwave 3 the values fill
							' columns 6 to 8, Clap goes to 9, CAcom to 10 and SPCom to 11.
							For j2 = 1 To Nwave
								LDCoefx = Rn(LDCounter, j2)
								LDString = LDCoefx.ToString("0.000000")
								If Math.Abs(LDCoefx) >= 1.0E+06 Then
									LDString = LDCoefx.ToString("0.000000E+00")
								End If
								Lens.Item(5 + j2, LDCounter).Value = LDString
							Next j2

							LDCoefx = Clap(LDCounter)
							LDString = LDCoefx.ToString("0.000000")
							If Math.Abs(LDCoefx) >= 1.0E+06 Then
								LDString = LDCoefx.ToString("0.000000E+00")
							End If
							Lens.Item(5 + Nwave + 1, LDCounter).Value = LDString

							Lens.Item(5 + Nwave + 2, LDCounter).Value = CAcom(LDCounter)
							Lens.Item(5 + Nwave + 3, LDCounter).Value = SPCom(LDCounter)
						Next j

					End If

				Case Else
			End Select
		End If

		Dim j3, j4 As Short

		' Context menus are bound to cells by row position, so after rows shift every cell is
		' re-evaluated against the current Msurf. Row 1 gets the solve menus in columns 1 and 3,
		' and rows 2 to Msurf-1 get the plain ones. Column 5 from row 3 gets MnuIndex, and the
		' last two comment columns get MnuCA and MnuSP.
		For j3 = 1 To Lens.RowCount - 1
			For j4 = 1 To Lens.ColumnCount - 1
				If j4 = 5 + Nwave + 3 And j3 >= 1 And j3 < Msurf Then
					Lens.Item(j4, j3).ContextMenuStrip = MnuSP
				ElseIf j4 = 5 + Nwave + 2 And j3 >= 1 And j3 < Msurf Then
					Lens.Item(j4, j3).ContextMenuStrip = MnuCA
				ElseIf j4 = 1 And j3 = 1 Then
					Lens.Item(j4, j3).ContextMenuStrip = MnuShapeSolve
				ElseIf j4 = 1 And j3 >= 2 And j3 <= Msurf - 1 Then
					Lens.Item(j4, j3).ContextMenuStrip = MnuShape
				ElseIf j4 = 3 And j3 = 1 Then
					Lens.Item(j4, j3).ContextMenuStrip = MnuThicSolve
				ElseIf j4 = 3 And j3 >= 2 And j3 <= Msurf - 1 Then
					Lens.Item(j4, j3).ContextMenuStrip = MnuThick
				ElseIf j4 = 5 And j3 >= 3 And j3 <= Msurf - 1 Then
					Lens.Item(j4, j3).ContextMenuStrip = MnuIndex
				End If
			Next j4
		Next j3

		Dmy1 = 0
		Dmy2 = 0
		' ConfirmE signals a stop through its second argument. The grid is made visible before
		' leaving because it may have been hidden above.
		Call ConfirmE(Dmy2, Dmy1)
		If Dmy1 <> 0 Then
			Lens.Visible = True
			Exit Sub
		End If

		' Returns the cursor to LDrow and LDcol and highlights that cell in white on midnight
		' blue.
		TempRow = LDrow
		TempCol = LDcol
		Lens.CurrentCell = Lens.Item(TempCol, TempRow)
		Lens.CurrentCell.Style.BackColor = System.Drawing.Color.MidnightBlue
		Lens.CurrentCell.Style.ForeColor = System.Drawing.Color.White
		Lens.Visible = True
		Lens.ClearSelection()
		Lens.Focus()

		' Here the air check only warns, because the paste has already been applied.
		If Math.Abs(Rn(Msurf - 1, 1)) <> 1# Then
			'媒質は空気の必要
			If Language = "ENG" Then
				MsgBox("Medium of image space must be air.", MsgBoxStyle.Exclamation, AppName)
			Else
				MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Exclamation, AppName)
			End If
		End If

	End Sub
End Class
