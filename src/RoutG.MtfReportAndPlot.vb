' Builds the MTF window. GMTFplot titles the window and, when RayInterFace is 7, writes a lens
' header into MojiSave, plots each distinct field among up to five stored fields and appends one
' text block per field through MmtfClip. MmtfClip turns the current field's T and S MTF values in
' MTFG, the cut-off frequency and the field height into a fixed-width text table appended to a
' caller's string. When WindowOutFlag is 0 it also copies that string to the clipboard. The two
' methods share module state: MTFG, iMTFfield and RayObjYV must be loaded for a field before
' MmtfClip reads them.
Option Strict Off
Option Explicit On
Partial Friend Class RoutG
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Appends the report block for field iMTFfield to Moji. WindowOutFlag 0 also puts the whole of
	''' Moji on the clipboard and shows a confirmation; any other value only appends.
	''' </summary>
	Private Sub MmtfClip(ByRef Moji As String, ByRef WindowOutFlag As Integer)
		
		Dim wK As Double
		Dim mtfNbr As Short
		Dim j As Short
		Dim MfLn As Object
		Dim i As Double
		Dim BaseCos As Double
		Dim wStr As String
		Dim wStr2 As String
		Dim wMsg As String
		Dim wPath As String
		
		
		wStr = ""
		On Error GoTo ErrorHandler
		
		' The cut-off is 2NA/wavelength, with WaveLen scaled by 0.001 before the division. With
		' ImgNA 0.1 and WaveLen 0.5 the result is 2*0.1/0.0005 = 400 cycles/mm.
		wK = ImgNA
		If SPDwaveNbr = 0 Then
			iwStart = 1
			iwEnd = Nwave
			BaseCos = 0
			mtfNbr = 1
			MfLn = WaveLen(mtfNbr)
			' Picks the longest wavelength among wave 1 and the positively weighted waves, which
			' gives the lowest cut-off of the set. mtfNbr keeps its index for the label.
			For j = 1 To Nwave
				If WaveWgt(j) > 0 Then
					If MfLn < WaveLen(j) Then
						mtfNbr = j
						MfLn = WaveLen(j)
					End If
				End If
			Next j
			BaseCos = 2 * wK / (MfLn * 0.001)
		Else
			mtfNbr = 1
			BaseCos = 2 * wK / (WaveLen(1) * 0.001)
		End If
		
		' The cut-off and grid settings are written only for the block whose field equals the
		' first stored field, so the combined report from GMTFplot carries them once, at the top.
		If RayObjYV = MTFObj(1) Then
			i = BaseCos
			' Magnitudes of 99999.99999 or more, or of 0.00001 or less, switch to exponent
			' notation. Zero is tested first so that it prints as 0.00 instead.
			If i = 0 Then
				wStr = VB6.Format(i, "0.00")
			ElseIf Math.Abs(i) >= 99999.99999 Or Math.Abs(i) <= 0.00001 Then 
				wStr = VB6.Format(i, "0.00E+00")
			Else
				wStr = VB6.Format(i, "0.00")
			End If
			If Language = "ENG" Then
				wStr = "Cut Off Frequency = " & wStr & " Cycles/mm ( for 2NA/wv" & mtfNbr & " )"
			Else
				wStr = "遮断周波数(2NA/wv" & mtfNbr & ") = " & wStr & " Cycles/mm"
			End If
			Moji = Moji & wStr & vbCrLf & vbCrLf
			If DiffNote <> 0 Or DevelopMode <> 0 Then
				If Language = "ENG" Then
					If FftDirectFlag = 0 Then
						wStr = "MTF(FFT) Aerture Grid:" & NpupilDev
						wStr = wStr & " FFT Grid:" & CStr(NfftGrid)
						wStr = wStr & " D/G Switch P-V OPD:" & PVopdLim.ToString("G3")
					Else
						wStr = "MTF(Direct) Aerture Grid:" & NpupilDev
						wStr = wStr & " D/G Switch P-V OPD:" & PVopdLim.ToString("G3")
					End If
				Else
					If FftDirectFlag = 0 Then
						wStr = "MTF(FFT) 開口グリッド:" & NpupilDev
						wStr = wStr & " FFTグリッド:" & CStr(NfftGrid)
						wStr = wStr & " D/G切替P-V OPD:" & PVopdLim.ToString("G3")
					Else
						wStr = "MTF(直接積分) 開口グリッド:" & NpupilDev
						wStr = wStr & " D/G切替P-V OPD;" & PVopdLim.ToString("G3")
					End If
				End If
				Moji = Moji & wStr & vbCrLf
			End If
		End If
		
		' Resets the wavelength range: all Nwave waves, or only wave 1 when a single wave is
		' selected.
		If SPDwaveNbr = 0 Then
			iwStart = 1
			iwEnd = Nwave
		Else
			iwStart = 1
			iwEnd = 1
		End If
		Moji = Moji & vbCrLf
		
		i = RayObjYV
		If i = 0 Then
			wStr = VB6.Format(i, "0.000")
		ElseIf Math.Abs(i) >= 1000 Or Math.Abs(i) <= 0.001 Then 
			wStr = VB6.Format(i, "0.000E+00")
		Else
			wStr = VB6.Format(i, "0.000")
		End If
		' With ray aiming on and an object at infinity (thickness of 1e8 or more), the field is
		' shown as a fraction and as FANG times that fraction in degrees.
		If ((RayAiming = 1) And Math.Abs(Th(0)) >= 100000000.0) Then
			If Language = "ENG" Then
				Moji = Moji & vbCrLf & "Frac Field Ang =" & wStr & "(" & VB6.Format(FANG * i, "0.000") & "deg)"
			Else
				Moji = Moji & vbCrLf & "半画角比率＝" & wStr & "(" & VB6.Format(FANG * i, "0.000") & "度)"
			End If
		Else
			' Otherwise a finite object gives a height of SCY0 times the fraction in mm. An
			' infinite one gives atan(fraction*tan(FANG)) in degrees; FANG 20 and fraction 0.5
			' give atan(0.182), about 10.31 deg.
			i = SCY0 * RayObjYV
			If Math.Abs(Th(0)) >= 100000000.0 Then
				i = Math.Atan(RayObjYV * System.Math.Tan(FANG / 180 * Pi()))
				i = i * 180 / Pi()
			End If
			If i = 0 Then
				wStr2 = VB6.Format(i, "0.000")
			ElseIf Math.Abs(i) >= 1000 Or Math.Abs(i) <= 0.001 Then 
				wStr2 = VB6.Format(i, "0.000E+00")
			Else
				wStr2 = VB6.Format(i, "0.000")
			End If
			If Language = "ENG" Then
				If Math.Abs(Th(0)) < 100000000.0 Then
					Moji = Moji & "Frac Obj Ht =" & wStr & "(" & wStr2 & "mm)"
				Else
					Moji = Moji & "Frac Obj Ht = " & wStr & "(" & wStr2 & "deg)"
				End If
			Else
				If Math.Abs(Th(0)) < 100000000.0 Then
					Moji = Moji & "物体高比率＝" & wStr & "(" & wStr2 & "mm)"
				Else
					Moji = Moji & "物体高比率＝" & wStr & "(" & wStr2 & "度)"
				End If
			End If
		End If
		
		' Types 1 and 2 go on to the table. Types -3, -2 and -1 write only an error line and jump
		' to the clipboard step, so no rows appear for such a field. Any other value also falls
		' through to the table.
		If MMTFtyp(iMTFfield) = 1 Then
			GoTo MainProjection
		ElseIf MMTFtyp(iMTFfield) = 2 Then 
			GoTo MainProjection
		ElseIf MMTFtyp(iMTFfield) = -3 Then 
			If Language = "ENG" Then
				wStr = "***** Chief ray not traced *****"
			Else
				wStr = "***** 主光線を追跡できません *****"
			End If
			Moji = Moji & vbCrLf & wStr & vbCrLf
			GoTo MmtfClipEnd
		ElseIf MMTFtyp(iMTFfield) = -2 Then 
			If Language = "ENG" Then
				wStr = "***** ImageOpd Error *****"
			Else
				wStr = "***** ImageOpdエラー *****"
			End If
			Moji = Moji & vbCrLf & wStr & vbCrLf
			GoTo MmtfClipEnd
		ElseIf MMTFtyp(iMTFfield) = -1 Then 
			If Language = "ENG" Then
				wStr = "***** No rays transmitted *****"
			Else
				wStr = "***** 全系を透過した追跡光線がありません *****"
			End If
			Moji = Moji & vbCrLf & wStr & vbCrLf
			GoTo MmtfClipEnd
		End If
		
MainProjection: 
		i = MTFCht(iMTFfield)
		If i = 0 Then
			wStr = VB6.Format(i, "0.000")
		ElseIf Math.Abs(i) >= 1000 Or Math.Abs(i) <= 0.001 Then 
			wStr = VB6.Format(i, "0.000E+00")
		Else
			wStr = VB6.Format(i, "0.000")
		End If
		
		If Language = "ENG" Then
			Moji = Moji & " Img Height= " & wStr & vbCrLf
		Else
			Moji = Moji & "  像高＝" & wStr & vbCrLf
		End If
		
		wStr = ""
		' The D/G line names which MTF kind was selected for this field. It is shown only in
		' development mode or when DispDG or DiffNote is 1.
		If DevelopMode <> 0 Or DispDG = 1 Or DiffNote = 1 Then
			
			If Language = "ENG" Then
				wStr = "D/G Select: "
			Else
				wStr = "選択D/G: "
			End If
			Select Case MMTFtyp(iMTFfield)
				Case -3
					wStr = wStr & "Chf-Err"
				Case -2
					wStr = wStr & "OPD-Err"
				Case -1
					wStr = wStr & "NoTrans"
				Case 1
					wStr = wStr & "G-MTF"
				Case 2
					wStr = wStr & "D-MTF"
			End Select
		End If
		If wStr <> "" Then
			Moji = Moji & wStr & vbCrLf
		End If
		' Header widths match the row columns below: 6 for No., 10 for the frequency and 16 for
		' each MTF.
		Moji = Moji & "   No."
		Moji = Moji & " Cycles/mm"
		Moji = Moji & "           T-MTF"
		Moji = Moji & "           S-MTF" & vbCrLf
		' wK is reused here as the row counter after its earlier use for the NA. Rows run from 0
		' to MTFstepNbr inclusive.
		For wK = 0 To MTFstepNbr
			
			wStr = VB6.Format(wK, "####0")
			' The @ pattern right-aligns the already formatted number in a fixed-width column.
			wStr = VB6.Format(wStr, "@@@@@@")
			Moji = Moji & wStr
			
			i = MtfFrequency(CInt(wK))
			wStr = VB6.Format(i, "0.00")
			wStr = VB6.Format(wStr, "@@@@@@@@@@")
			Moji = Moji & wStr
			
			' Every branch reads the absolute tangential value from MTFG row 1; row 2 below holds
			' the sagittal value.
			If RayInterFace = 4 And RayAiming = 0 Then
				i = Math.Abs(MTFG(1, CInt(wK)))
			ElseIf RayInterFace = 4 And RayAiming = 1 Then 
				i = Math.Abs(MTFG(1, CInt(wK)))
			ElseIf RayInterFace = 6 Or RayInterFace = 61 Then 
				i = Math.Abs(MTFG(1, CInt(wK)))
			Else
				i = Math.Abs(MTFG(1, CInt(wK)))
			End If
			If i = 0 Then
				wStr = VB6.Format(i, "########0.000000")
			ElseIf Math.Abs(i) >= 99999.99999 Or Math.Abs(i) <= 0.00001 Then 
				wStr = VB6.Format(i, "0.000E+00")
			Else
				wStr = VB6.Format(i, "########0.000000")
			End If
			wStr = VB6.Format(wStr, "@@@@@@@@@@@@@@@@")
			Moji = Moji & wStr
			
			If RayInterFace = 4 And RayAiming = 0 Then
				i = Math.Abs(MTFG(2, CInt(wK)))
			ElseIf RayInterFace = 4 And RayAiming = 1 Then 
				i = Math.Abs(MTFG(2, CInt(wK)))
			ElseIf RayInterFace = 6 Or RayInterFace = 61 Then 
				i = Math.Abs(MTFG(2, CInt(wK)))
			Else
				i = Math.Abs(MTFG(2, CInt(wK)))
			End If
			If i = 0 Then
				wStr = VB6.Format(i, "########0.000000")
			ElseIf Math.Abs(i) >= 99999.99999 Or Math.Abs(i) <= 0.00001 Then 
				wStr = VB6.Format(i, "0.000E+00")
			Else
				wStr = VB6.Format(i, "########0.000000")
			End If
			wStr = VB6.Format(wStr, "@@@@@@@@@@@@@@@@")
			Moji = Moji & wStr & vbCrLf
		Next wK
MmtfClipEnd: 
		' The clipboard is filled only when the flag is 0. GMTFplot passes 1, so its per-field
		' calls only add text.
		If WindowOutFlag = 0 Then
			My.Computer.Clipboard.Clear()
			My.Computer.Clipboard.SetText(Moji)
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			If Language = "ENG" Then
				wMsg = "Copied to clipboard." & vbCrLf
			Else
				wMsg = "クリップボードに表示内容をコピーしました。" & vbCrLf
			End If
			MsgBox(wMsg, , AppName)
		End If
		Exit Sub
		
' Closes file number 9 and reports error 76 as a missing path, any other error generically. Moji
' keeps whatever had been appended before the failure.
ErrorHandler: 
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		FileClose(9)
		If Language = "ENG" Then
			If Err.Number = 76 Then
				MsgBox("File Path no found." & vbCrLf & wPath, , AppName)
			Else
				MsgBox("Unexpected Error ocurred.--routGgmtfout", , AppName)
			End If
		Else
			If Err.Number = 76 Then
				MsgBox("パスが見つかりません。" & vbCrLf & wPath, , AppName)
			Else
				MsgBox("予期しないエラーが発生しました--routGgmtfout", , AppName)
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the window title and menu captions from RayInterFace, DiffNote and FftDirectFlag, then
	''' draws the MTF plot. When RayInterFace is 7 it also rebuilds the text report in MojiSave.
	''' </summary>
	Private Sub GMTFplot()
		
		Dim i, j, mtfJ, mtfnbr As Short
		Dim wK As Double
		Dim wStr As String
		Dim wStr2 As String
		
		wStr = ""
		
		mtfnbr = 0
		MnuDirect = 1
		If Language = "ENG" Then
			If RayInterFace = 4 Then
				Me.Text = "Geometric MTF"
			ElseIf RayInterFace = 6 Or RayInterFace = 61 Then 
				Me.Text = "Diffraction MTF"
			ElseIf RayInterFace = 7 Then 
				Me.Text = "MTF"
				If DiffNote = 1 And FftDirectFlag = 0 Then
					Me.Text = "MTF (FFT)"
				ElseIf DiffNote = 1 And FftDirectFlag = 1 Then 
					Me.Text = "MTF (Direct Integral)"
				End If
				Close_Renamed.Text = "Close"
				Copy2.Text = "Copy"
				MenuNumeric.Text = "Numeric"
			End If
		Else
			If RayInterFace = 4 Then
				Me.Text = "幾何光学的MTF"
			ElseIf RayInterFace = 6 Or RayInterFace = 61 Then 
				Me.Text = "波動光学的MTF"
			ElseIf RayInterFace = 7 Then 
				Me.Text = "MTF"
				If DiffNote = 1 And FftDirectFlag = 0 Then
					Me.Text = "MTF (FFT)"
				ElseIf DiffNote = 1 And FftDirectFlag = 1 Then 
					Me.Text = "MTF (直接積分)"
				End If
				Close_Renamed.Text = "閉じる"
				Copy2.Text = "コピー"
				MenuNumeric.Text = "数値表示"
			End If
		End If
		
		OutP.Visible = False
		OutQ.Visible = False
		If RayInterFace = 7 Then
			' MojiSave is restarted here, so each call discards the previous report text.
			MojiSave = vbCrLf & LensHeadder & vbCrLf & vbCrLf
			If DevelopMode = 1 Or DispBfPos = 1 Then
				If Language = "ENG" Then
					MojiSave = MojiSave & "Image Position: "
				Else
					MojiSave = MojiSave & "基準像面位置："
				End If
				' A non-negative second thickness gets an explicit plus sign, while a negative one
				' supplies its own minus; 10.000 and -0.200 print as 10.000-0.200.
				If Th(Msurf) >= 0 Then
					MojiSave = MojiSave & "TH(" & Msurf - 1 & ")+TH(" & CStr(Msurf) & ") = " _
						 & VB6.Format(Th(Msurf - 1), "0.000") & "+" & VB6.Format(Th(Msurf), "0.000") & vbCrLf
				Else
					MojiSave = MojiSave & "TH(" & Msurf - 1 & ")+TH(" & CStr(Msurf) & ")=" _
						 & VB6.Format(Th(Msurf - 1), "0.000") & VB6.Format(Th(Msurf), "0.000") & vbCrLf
				End If
			End If
			wK = DefocusZ
			If wK = 0 Then
				wStr2 = VB6.Format(wK, "0.0000")
			ElseIf Math.Abs(wK) >= 1000 Or Math.Abs(wK) <= 0.001 Then 
				wStr2 = VB6.Format(wK, "0.000E+00")
			Else
				wStr2 = VB6.Format(wK, "0.0000")
			End If
			If Language = "ENG" Then
				MojiSave = MojiSave & "Focus Shift = " & wStr2 & vbCrLf & vbCrLf
			Else
				MojiSave = MojiSave & "デフォーカス量＝" & wStr2 & vbCrLf & vbCrLf
			End If
			If Language = "ENG" Then
				MojiSave = MojiSave & " Wavelen"
			Else
				MojiSave = MojiSave & "  波長  "
			End If
			' The wavelength and weight rows use the iwStart..iwEnd range current at this point.
			' The last entry ends the line.
			For iWave = iwStart To iwEnd
				wStr2 = VB6.Format(WaveLen(iWave), "0.000000")
				wStr2 = VB6.Format(wStr2, "@@@@@@@@")
				If iWave = iwEnd Then
					MojiSave = MojiSave & "  " & wStr2 & vbCrLf
				Else
					MojiSave = MojiSave & "  " & wStr2
				End If
			Next iWave
			If Language = "ENG" Then
				MojiSave = MojiSave & " Weight "
			Else
				MojiSave = MojiSave & "  荷重  "
			End If
			For iWave = iwStart To iwEnd
				wStr2 = VB6.Format(WaveWgt(iWave), "0.000")
				wStr2 = VB6.Format(wStr2, "@@@@@@@@")
				If iWave = iwEnd Then
					MojiSave = MojiSave & "  " & wStr2 & vbCrLf
				Else
					MojiSave = MojiSave & "  " & wStr2
				End If
			Next iWave
			MojiSave = MojiSave & vbCrLf
			PlotGMTFbase()
			' Walks the five stored fields. A field whose MTFObj repeats an earlier one jumps to
			' PlotNextLine, so it is neither plotted nor reported twice.
			For i = 1 To 5
				If i > 1 Then
					For j = 1 To i - 1
						If MTFObj(i) = MTFObj(j) Then
							GoTo PlotNextLine
						End If
					Next j
				End If
				
				mtfJ = mtfJ + 1
				RayObjYV = MTFObj(i)
				RayObjXV = 0
				' Frequency step 0 is set to 1 for both azimuths. Steps 1..MTFstepNbr are copied
				' from the stored per-field MMTFG values into MTFG, which PlotGMTFdata and
				' MmtfClip read.
				MTFG(1, 0) = 1
				MTFG(2, 0) = 1
				For j = 1 To MTFstepNbr
					MTFG(1, j) = MMTFG(i, 1, j)
					MTFG(2, j) = MMTFG(i, 2, j)
				Next j
				' iMTFfield must be set before MmtfClip, which uses it to pick MMTFtyp and MTFCht
				' for this field.
				iMTFfield = i
				
				' Fields with a negative MMTFtyp are not plotted, but they still get a text block
				' carrying their error message.
				If MMTFtyp(i) >= 0 Then
					PlotGMTFdata()
				End If
				
				' Text is skipped when TrialFlag is 1. Passing flag 1 to MmtfClip appends to
				' MojiSave without touching the clipboard.
				If TrialFlag <> 1 Then
					ChiefMemory(12) = MTFChCos(i)
					MmtfClip(MojiSave, 1)
				End If
				
PlotNextLine: 
			Next i
		Else
			
			' Outside mode 7, only the current MTFG contents are plotted and no report text is
			' built.
			PlotGMTFbase()
			PlotGMTFdata()
		End If
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub
End Class
