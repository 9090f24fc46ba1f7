' Checks the evaluation dialog's entries when the execute button is clicked and then starts either
' one evaluation or a run over several MTF fields. ExeButton_Click reads text boxes and option
' buttons into shared fields, choosing which checks apply by the mode held in EvalInterFace. These
' fields are the wavelength number, frequency range, patch size, P-V OPD limit, pupil sampling and
' defocus. A bad entry shows an English or Japanese message, puts focus on the box concerned and
' returns. Mode 7 loads five object values into MTFObj and calls EvalMultiMTF, which calls
' EvalSingle for each distinct value, saves the settings used and shows RoutG; other modes call
' EvalSingle directly.
Option Strict Off
Option Explicit On
Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Walks iMTFfield from 1 to 5 using the Loop1 and SkipField labels instead of a For loop. Each
	''' pass first sets the field's MMTFtyp to 0 and zeroes MMTFG indices 0 to 21 in both rows, so a
	''' field that is skipped or fails holds zeros rather than values from an earlier run.
	''' </summary>
	Private Sub EvalMultiMTF()
		EvalInterFace = 7
		RayInterFace = 7
		' Overrides the 0 that ExeButton_Click puts in iMTFfield before calling here.
		iMTFfield = 1
Loop1: 
		MMTFtyp(iMTFfield) = 0
		Dim iL As Short
		Dim iO As Short
		For iO = 0 To 21
			MMTFG(iMTFfield, 1, iO) = 0
			MMTFG(iMTFfield, 2, iO) = 0
		Next iO
		' A field whose MTFObj equals that of any earlier field is not evaluated again. With
		' values 0, 0.5, 0.5, 1, 1 only fields 1, 2 and 4 run, and fields 3 and 5 stay at type 0.
		If iMTFfield > 1 Then
			
			For iL = 1 To iMTFfield - 1
				If MTFObj(iL) = MTFObj(iMTFfield) Then GoTo SkipField
			Next iL
		End If
		
		' The first attempt uses type 2 with iCheckOPD set to 2. If EvalSingle leaves the type
		' negative, the field is left as it is. If EvalSingle has changed iCheckOPD to 1, the same
		' field is run again as type 1.
		iCheckOPD = 2
		MMTFtyp(iMTFfield) = 2
		EvalSingle()
		If MMTFtyp(iMTFfield) < 0 Then
			
		ElseIf iCheckOPD = 1 Then 
			MMTFtyp(iMTFfield) = 1
			EvalSingle()
			If MMTFtyp(iMTFfield) < 0 Then GoTo SkipField
		Else
			
		End If
SkipField: 
		
		' The bound of 5 matches the five MTFObj entries that ExeButton_Click fills in mode 7.
		iMTFfield = iMTFfield + 1
		If iMTFfield <= 5 Then GoTo Loop1
		
		
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Me.Visible = False
        
        ' Copies the settings in force for this run into the mm fields once all five fields are
        ' done.
        mmSPDwaveNbr = SPDwaveNbr
        mmNPupilDev = NpupilDev
        mmNfftGrid = NfftGrid
        mmPVopdLim = PVopdLim
        mmDefocusZ = DefocusZ
        
        ' RoutG opens 30 pixels down and right of MIVIRO at 730 by 550. Show does not wait, so
        ' MIVIRO, and LensDrawG when LensDrawnFlag is 1, are disabled while RoutG is open.
        RoutG.MenuNumeric.Visible = True
        RoutG.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        RoutG.Top = MIVIRO.Top + 30
        RoutG.Left = MIVIRO.Left + 30
        RoutG.Height = 550
        RoutG.Width = 730
        
        RoutG.Show()
        
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False

	End Sub
	Private Sub ExeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExeButton.Click
		
		Dim iw1, iw2 As Short
		Dim M1 As String
		Dim Marg3 As Double
		Dim jj As Short
		Dim EvalInterFaceB As Short
		
		' The mode is copied once at the start. The copy picks which checks run, and each error
		' exit writes it back into RayInterFace.
		EvalInterFaceB = EvalInterFace
		SPDwaveNbr = Val(SPDwaveNbrBox.Text)
		' Range allowed for the wavelength number. Mode 2 allows 0 to Nwave, mode 3 allows 1 to
		' Nwave, and modes 4 to 7 allow only 0 or 1. A mode not listed keeps both bounds at 0, so
		' only 0 passes.
		Select Case EvalInterFaceB
			Case 2
				iw1 = 0
				iw2 = Nwave
			Case 3
				iw1 = 1
				iw2 = Nwave
			Case 4
				iw1 = 0
				iw2 = 1
			Case 5
				iw1 = 0
				iw2 = 1
			Case 51
				iw1 = 0
				iw2 = 1
			Case 6
				iw1 = 0
				iw2 = 1
			Case 61
				iw1 = 0
				iw2 = 1
			Case 7
				iw1 = 0
				iw2 = 1
		End Select
		
		If SPDwaveNbr < iw1 Or SPDwaveNbr > iw2 Then
			If Language = "ENG" Then
				M1 = "Invalid Wavelength Number"
			Else
				M1 = "波長指定が不適切です"
			End If
			MsgBox(M1, MsgBoxStyle.OkOnly, AppName)
			SPDwaveNbrBox.Focus()
			RayInterFace = EvalInterFaceB
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
		End If
		
		' Frequency checks apply only to the MTF modes 4, 6, 61 and 7. The cutoff is
		' 2·ImgNA/(WaveLen·0.001); for example NA 0.25 and WaveLen 0.5 give 2·0.25/0.0005 = 1000.
		If EvalInterFaceB = 4 Or EvalInterFaceB = 6 Or EvalInterFaceB = 61 Or EvalInterFaceB = 7 Then
			Dim Fnumber, CutoffFrequency As Double
			Dim imax As Short
			Dim nAlpha As Double
			Dim i As Short
			Dim MaxWaveLen, Fcutoff As Double
			With Num2Box
				Fnumber = ImgNA
				' Wavelength number 0 means all wavelengths, so the cutoff uses the longest
				' wavelength that has a positive weight. The search starts from wavelength 1
				' whatever its weight. Any other number uses WaveLen(1).
				If SPDwaveNbr = 0 Then
					iwStart = 1
					iwEnd = Nwave
					
					CutoffFrequency = 0
					imax = 1
					MaxWaveLen = WaveLen(imax)
					For i = 1 To Nwave
						If WaveWgt(i) > 0 Then
							If MaxWaveLen < WaveLen(i) Then
								imax = i
								MaxWaveLen = WaveLen(i)
							End If
						End If
					Next 
					CutoffFrequency = 2 * Fnumber / (MaxWaveLen * 0.001)
				Else
					imax = 1
					CutoffFrequency = 2 * Fnumber / (WaveLen(1) * 0.001)
				End If
				
				' A maximum frequency of 0 means use a default: 100 if the cutoff is above 100,
				' otherwise the cutoff less 0.5 rounded by F0. For example a cutoff of 57.3 gives
				' 56.8, which rounds to 57.
				MTFfrqMax = Val(Num2Box.Text)
				If MTFfrqMax < 0 Then
					If Language = "ENG" Then
						M1 = "Invalid 'Max Frequency'"
					Else
						M1 = "最大周波数に負値が指定されています。"
					End If
					MsgBox(M1, MsgBoxStyle.OkOnly, AppName)
					Num2Box.Focus()
					RayInterFace = EvalInterFaceB
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
				ElseIf MTFfrqMax > CutoffFrequency Then 
					If Language = "ENG" Then
						M1 = "'Max Frequency' exceeds 'Cutoff" & " Frequency'(2NA/wv" & imax & "=" & CutoffFrequency.ToString("F2") & ")."
					Else
						M1 = "最大周波数が遮断周波数(2NA/wv" & imax & "=" & CutoffFrequency.ToString("F2") & ")を超えます。"
					End If
					MsgBox(M1, MsgBoxStyle.OkOnly, AppName)
					Num2Box.Focus()
					RayInterFace = EvalInterFaceB
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
				ElseIf MTFfrqMax = 0 Then 
					If CutoffFrequency > 100 Then
						MTFfrqMax = 100
					Else
						MTFfrqMax = Val((CutoffFrequency - 0.5).ToString("F0"))
					End If
				End If
				
				Dim itemp As Short
				' An interval of 0 gives 10 steps of MTFfrqMax/10. Otherwise the step count is
				' MTFfrqMax/interval + 0.05, capped at 21 and rounded into a Short. For example
				' 100/5 gives 20 and passes, while 100/4 gives 25, is capped at 21 and is rejected
				' below.
				MTFfrqInterval = Val(Num3Box.Text)
				If MTFfrqInterval < 0 Then
					If Language = "ENG" Then
						M1 = "Frequency Interval must be >0 ."
					Else
						M1 = "周波数ステップ間隔に負値が指定されています。"
					End If
					MsgBox(M1, MsgBoxStyle.OkOnly, AppName)
					Num3Box.Focus()
					RayInterFace = EvalInterFaceB
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
				ElseIf MTFfrqInterval = 0 Then 
					itemp = 10
					MTFfrqInterval = MTFfrqMax / 10
				Else
					itemp = Math.Min(MTFfrqMax / MTFfrqInterval + 0.05, 21)
				End If
				
				If itemp > 20 Then
					If Language = "ENG" Then
						M1 = "Arrange the 'Max Frequency' or 'Frequency Interval'"
						M1 = M1 & "not to make the number of frequency steps larger than 20."
					Else
						M1 = "周波数間隔ステップ数が20以下になるように、"
						M1 = M1 & "最大周波数または周波数間隔を調整してください。"
					End If
					MsgBox(M1, MsgBoxStyle.OkOnly, AppName)
					Num2Box.Focus()
					RayInterFace = EvalInterFaceB
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
				End If
				MTFstepNbr = itemp
				
			End With
		End If
		
		' Every mode that has checks here rejects a selected wavelength whose weight is zero.
		' Modes 5 and 51 also reject a negative patch size, and modes 6, 61 and 7 also reject a
		' P-V OPD limit of zero or less.
		If EvalInterFaceB = 4 Then
			If SPDwaveNbr > 0 And WaveWgt(SPDwaveNbr) = 0 Then
				If Language = "ENG" Then
					M1 = "Zero weight specified for indicated wavelengths."
					M1 = M1 & vbCrLf & "(Weight is reset in the window of [Edit][Evaluation Condition] menu.)"
				Else
					M1 = "指定波長の荷重がゼロに指定されています。"
					M1 = M1 & vbCrLf & "(波長荷重は[編集][計算条件の指定]メニューを選ぶと再指定できます。)"
				End If
				MsgBox(M1, MsgBoxStyle.OkOnly, AppName)
				SPDwaveNbrBox.Focus()
				RayInterFace = EvalInterFaceB
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
			End If
		ElseIf EvalInterFaceB = 5 Or EvalInterFaceB = 51 Then 
			If SPDwaveNbr > 0 And WaveWgt(SPDwaveNbr) = 0 Then
				If Language = "ENG" Then
					M1 = "Zero weight specified for indicated wavelengths."
					M1 = M1 & vbCrLf & "(Weight is reset in the window of [Edit][Evaluation Condition] menu.)"
				Else
					M1 = "指定波長の荷重がゼロに指定されています。"
					M1 = M1 & vbCrLf & "(波長荷重は[編集][計算条件の指定]メニューを選ぶと再指定できます。)"
				End If
				MsgBox(M1, MsgBoxStyle.OkOnly, AppName)
				SPDwaveNbrBox.Focus()
				RayInterFace = EvalInterFaceB
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
			End If
			IntensityPatch = Val(Arg3Box.Text)
			If IntensityPatch < 0 Then
				If Language = "ENG" Then
					MsgBox("'Image Patch Size' must be > 0.0 .")
				Else
					MsgBox("点像分布表示サイズには正値が必要です。")
				End If
				Arg3Box.Focus()
				RayInterFace = EvalInterFaceB
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
			End If
		ElseIf EvalInterFaceB = 6 Or EvalInterFaceB = 61 Then 
			If SPDwaveNbr > 0 And WaveWgt(SPDwaveNbr) = 0 Then
				If Language = "ENG" Then
					M1 = "Zero weight specified for indicated wavelengths."
					M1 = M1 & vbCrLf & "(Weight is reset in the window of [Edit][Evaluation Condition] menu.)"
				Else
					M1 = "指定波長の荷重がゼロに指定されています。"
					M1 = M1 & vbCrLf & "(波長荷重は[編集][計算条件の指定]メニューを選ぶと再指定できます。)"
				End If
				MsgBox(M1, MsgBoxStyle.OkOnly, AppName)
				SPDwaveNbrBox.Focus()
				RayInterFace = EvalInterFaceB
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
			End If
			PVopdLim = Val(Arg2Box.Text)
			If PVopdLim <= 0# Then
				If Language = "ENG" Then
					MsgBox("'P-V OPD' must be >0.0 .")
				Else
					MsgBox("上限P-V OPDには正値が必要です。")
				End If
				Arg2Box.Focus()
				RayInterFace = EvalInterFaceB
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
			End If
		ElseIf EvalInterFaceB = 7 Then 
			If SPDwaveNbr > 0 And WaveWgt(SPDwaveNbr) = 0 Then
				If Language = "ENG" Then
					M1 = "Zero weight specified for indicated wavelengths."
					M1 = M1 & vbCrLf & "(Weight is reset in the window of [Edit][Evaluation Condition] menu.)"
				Else
					M1 = "指定波長の荷重がゼロに指定されています。"
					M1 = M1 & vbCrLf & "(波長荷重は[編集][計算条件の指定]メニューを選ぶと再指定できます。)"
				End If
				MsgBox(M1, MsgBoxStyle.OkOnly, AppName)
				SPDwaveNbrBox.Focus()
				RayInterFace = EvalInterFaceB
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
			End If
			PVopdLim = Val(Arg2Box.Text)
			If PVopdLim <= 0# Then
				If Language = "ENG" Then
					MsgBox("'P-V OPD for D/G switchover' must be >0.0 .")
				Else
					MsgBox("D/G切替P-V OPDには正値が必要です。")
				End If
				Arg2Box.Focus()
				RayInterFace = EvalInterFaceB
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
			End If
		End If
		
		' Mode 7 takes its five field values from five separate boxes, stored in MTFObj(1) to
		' MTFObj(5).
		If EvalInterFaceB = 7 Then
			MTFObj(1) = Val(RayObjY.Text)
			MTFObj(2) = Val(RayObjX.Text)
			MTFObj(3) = Val(RayObjZ.Text)
			MTFObj(4) = Val(RayObjY4.Text)
			MTFObj(5) = Val(RayObjY5.Text)
		End If
		
		' When RayAiming is 1 and |Th(0)| is at least 1e8, the object value is a fraction of FANG.
		' FANG·value must be under 90 degrees, and TempObjHtRate becomes
		' tan(FANG·value)/tan(FANG). For example FANG 20 and value 0.5 give tan10°/tan20° ≈
		' 0.4845. In mode 7 only the fifth field's RayObjYV and rate remain once the loop ends.
		If EvalInterFaceB = 7 Then
			For jj = 1 To 5
				RayObjYV = MTFObj(jj)
				RayObjXV = 0
				RayObjZV = 0
				If RayAiming = 1 And System.Math.Abs(Th(0)) >= 100000000.0# Then
					Marg3 = FANG * RayObjYV
					If System.Math.Abs(Marg3) >= 90 Then
						If Language = "ENG" Then
							MsgBox("Field Angle must be less than 90deg.",  , AppName)
						Else
							MsgBox("90度以上の角度が指定されました",  , AppName)
						End If
						Select Case jj
							Case 1
								RayObjY.Focus()
							Case 2
								RayObjX.Focus()
							Case 3
								RayObjZ.Focus()
							Case 4
								RayObjY4.Focus()
							Case 5
								RayObjY5.Focus()
						End Select
						Exit Sub
					End If
					Marg3 = System.Math.Tan(Marg3 * 3.14159265358979 / 180) / System.Math.Tan(FANG * 3.14159265358979 / 180)
					TempObjHtRate = Marg3
				End If
			Next 
		Else
			RayObjYV = Val(RayObjY.Text)
			RayObjXV = 0
			RayObjZV = 0
			If RayAiming = 1 And System.Math.Abs(Th(0)) >= 100000000.0# Then
				Marg3 = FANG * RayObjYV
				If System.Math.Abs(Marg3) >= 90 Then
					If Language = "ENG" Then
						MsgBox("Field Angle must be less than 90deg.",  , AppName)
					Else
						MsgBox("90度以上の角度が指定されました",  , AppName)
					End If
					RayObjY.Focus()
                    Exit Sub
				End If
				Marg3 = System.Math.Tan(Marg3 * 3.14159265358979 / 180) / System.Math.Tan(FANG * 3.14159265358979 / 180)
				TempObjHtRate = Marg3
			End If
		End If
		
		' Defocus is read in every mode and has no range check.
		DefocusZ = Val(Parm1Box.Text)
		
		' Modes 2, 3, 4 and 7 map the five option buttons to pupil sampling of 16, 32, 64, 128 and
		' 256. If no button is checked, NpupilSPD keeps its previous value.
		If EvalInterFaceB = 2 Then
			
			If OptionButton(0).Checked Then
				NpupilSPD = 16
			ElseIf OptionButton(1).Checked Then 
				NpupilSPD = 32
			ElseIf OptionButton(2).Checked Then 
				NpupilSPD = 64
			ElseIf OptionButton(3).Checked Then 
				NpupilSPD = 128
			ElseIf OptionButton(4).Checked Then 
				NpupilSPD = 256
			End If
			
		ElseIf EvalInterFaceB = 3 Then 
			
			If OptionButton(0).Checked Then
				NpupilSPD = 16
			ElseIf OptionButton(1).Checked Then 
				NpupilSPD = 32
			ElseIf OptionButton(2).Checked Then 
				NpupilSPD = 64
			ElseIf OptionButton(3).Checked Then 
				NpupilSPD = 128
			ElseIf OptionButton(4).Checked Then 
				NpupilSPD = 256
			End If
			
		ElseIf EvalInterFaceB = 4 Or EvalInterFaceB = 7 Then 
			
			If OptionButton(0).Checked Then
				NpupilSPD = 16
			ElseIf OptionButton(1).Checked Then 
				NpupilSPD = 32
			ElseIf OptionButton(2).Checked Then 
				NpupilSPD = 64
			ElseIf OptionButton(3).Checked Then 
				NpupilSPD = 128
			ElseIf OptionButton(4).Checked Then 
				NpupilSPD = 256
			End If
			
		ElseIf EvalInterFaceB = 5 Then 
			
			Marg3 = Val(Arg1Box.Text)
            If Marg3 < 0 Then
                If Language = "ENG" Then
                    MsgBox("Patch Size must be >0 .",  , AppName)
                Else
                    MsgBox("パッチサイズは正値でなければなりません",  , AppName)
                End If
                Arg1Box.Focus()
                RayInterFace = EvalInterFaceB
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
			' A patch size of 0 takes the default 32·0.5·WaveLen(1)·0.001/ImgNA. For example
			' WaveLen 0.5 and NA 0.25 give 0.032, and PatchHalfInt is half of that.
			If Marg3 = 0# Then
				Marg3 = 0.5 * WaveLen(1) * 0.001 / ImgNA * 32
			End If
			IntensityPatch = Marg3
			PatchHalfInt = Marg3 * 0.5
			
		ElseIf EvalInterFaceB = 51 Then 
			
			' When FftDirectFlag is 1, buttons 3 and 4 give 96 and 128 instead of 128 and 256.
			' NfftGrid is always twice NpupilDev, so 96 gives 192.
			YshiftRSPH = Val(Parm2Box.Text)
			If OptionButton(0).Checked Then NpupilDev = 16
			If OptionButton(1).Checked Then NpupilDev = 32
			If OptionButton(2).Checked Then NpupilDev = 64
			If FftDirectFlag = 0 And OptionButton(3).Checked Then
				NpupilDev = 128
			ElseIf FftDirectFlag = 1 And OptionButton(3).Checked Then 
				NpupilDev = 96
			End If
			If FftDirectFlag = 0 And OptionButton(4).Checked Then
				NpupilDev = 256
			ElseIf FftDirectFlag = 1 And OptionButton(4).Checked Then 
				NpupilDev = 128
			End If
			NfftGrid = NpupilDev * 2
			
		End If
		' Same pupil mapping as mode 51, for the modes that use NpupilDev. PVopdLim is read again
		' here and falls back to PVopdLimDefault when it is not positive, and IntensityPatch is
		' set to 0.
		If EvalInterFaceB = 6 Or EvalInterFaceB = 61 Or EvalInterFaceB = 7 Then
			
			If OptionButton(0).Checked Then NpupilDev = 16
			If OptionButton(1).Checked Then NpupilDev = 32
			If OptionButton(2).Checked Then NpupilDev = 64
			If FftDirectFlag = 0 And OptionButton(3).Checked Then
				NpupilDev = 128
			ElseIf FftDirectFlag = 1 And OptionButton(3).Checked Then 
				NpupilDev = 96
			End If
			If FftDirectFlag = 0 And OptionButton(4).Checked Then
				NpupilDev = 256
			ElseIf FftDirectFlag = 1 And OptionButton(4).Checked Then 
				NpupilDev = 128
			End If
			NfftGrid = NpupilDev * 2
			PVopdLim = Val(Arg2Box.Text)
			If PVopdLim <= 0# Then
				PVopdLim = PVopdLimDefault
			End If
			IntensityPatch = 0
			
		End If
		
		' The dispatch tests EvalInterFace itself rather than the local copy. Mode 7 goes to the
		' multi-field loop and every other mode runs EvalSingle once.
		iMTFfield = 0
		If EvalInterFace = 7 Then
			EvalMultiMTF()
		Else
			EvalSingle()
		End If
	End Sub
End Class
