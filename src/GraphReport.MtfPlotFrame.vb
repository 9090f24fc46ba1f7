' Draws the fixed frame of an MTF graph into the bitmap behind DrawT: axes, tick marks, scale
' labels, a header describing the evaluated object field or fields, a wavelength and weight table,
' and optional notes. The DEFINI.as_* origin and scale fields are set here from the control size,
' MtfFrequency and a fixed 0 to 1 MTF range, and they stay set after the method returns. Text is
' English when ComAnalysis.Language is "ENG" and Japanese otherwise. RayInterFace 7 gives a
' coloured column table of up to five distinct fields; any other value gives a two-line
' description of the single field in DEFINI.RayObjYV.
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form
	
	Private Sub PlotGMTFbase()
		
		Dim i, j As Short
		Dim n, o, s As Double
		Dim strTemp As String
		Dim PEN_A As Double
		Dim wvlbyYzero, wvlth As Double
		Dim YcenterMtf As Double
		Dim StartWave, EndWave As Short
		Dim i1 As Short
		Dim works As String
		Dim lft As Double
		Dim e As Double
		' A bitmap is made only when DrawT has none, so an existing image is drawn over at the
		' size it already has.
		If DrawT.Image Is Nothing Then
			DrawT.Image = New Bitmap(DrawT.ClientRectangle.Width, DrawT.ClientRectangle.Height)
		End If
		
		' All drawing goes to the image, not to the control surface; this Graphics and the font
		' and brush below are disposed at the end of the method.
		Dim g As Graphics = Graphics.FromImage(DrawT.Image)
		Dim mtfFont As System.Drawing.Font
		mtfFont = New Font("ＭＳ 明朝", 9, FontStyle.Regular)
		Dim b As New SolidBrush(Color.Black)
		
		Dim asz As SizeF
		asz = New SizeF
		
		' With SPDwaveNbr 0 the table on the right lists every wavelength from 1 to Nwave;
		' otherwise only wavelength index 1 is listed.
		If (ComAnalysis.SPDwaveNbr = 0) Then
			StartWave = 1
			EndWave = DEFINI.Nwave
		Else
			StartWave = 1
			EndWave = 1
		End If
		j = 0
		
		' The origin is 10% in from the left and 85% down from the top, and screen y grows
		' downward, so data values are subtracted from as_yzero. Example: a 600 by 400 control
		' gives as_xzero 60 and as_yzero 340.
		DEFINI.as_xzero = DrawT.Width * 0.1
		DEFINI.as_yzero = DrawT.Height * 0.85
		DEFINI.as_xdmin = ComAnalysis.MtfFrequency(0)
		' MtfFrequency runs from index 0 to MTFstepNbr, so its first and last entries bound the
		' frequency axis.
		DEFINI.as_xdmax = ComAnalysis.MtfFrequency(CInt(ComAnalysis.MTFstepNbr))
		
		DEFINI.as_ydmin = 0
		DEFINI.as_ydmax = 1
		DEFINI.as_xsca = 0
		' A zero frequency range leaves the scale at 0 instead of dividing by zero. Example: width
		' 600 and frequencies 0 to 100 give 390 / 100 = 3.9 pixels per LP/mm.
		If (DEFINI.as_xdmax - DEFINI.as_xdmin) <> 0 Then
			DEFINI.as_xsca = (DrawT.Width * 0.65) / (DEFINI.as_xdmax - DEFINI.as_xdmin)
		End If
		
		DEFINI.as_ysca = 0
		If (DEFINI.as_ydmax - DEFINI.as_ydmin) <> 0 Then
			' MTF 0 to 1 spans half the control height, so a 400 pixel control gives 200 pixels
			' per unit of MTF.
			DEFINI.as_ysca = (DrawT.Height * 0.5) / (DEFINI.as_ydmax - DEFINI.as_ydmin)
		End If
		g.Clear(Color.White)
		
        g.DrawLine(Pens.Black, CSng(DEFINI.as_xzero + DEFINI.as_xdmin * DEFINI.as_xsca), CSng(DEFINI.as_yzero - DEFINI.as_ydmin * DEFINI.as_ysca), CSng(DEFINI.as_xzero + DEFINI.as_xdmax * DEFINI.as_xsca), CSng(DEFINI.as_yzero - DEFINI.as_ydmin * DEFINI.as_ysca))
        g.DrawLine(Pens.Black, CSng(DEFINI.as_xzero + DEFINI.as_xdmax * DEFINI.as_xsca), CSng(DEFINI.as_yzero - DEFINI.as_ydmin * DEFINI.as_ysca), CSng(DEFINI.as_xzero + DEFINI.as_xdmax * DEFINI.as_xsca), CSng(DEFINI.as_yzero - DEFINI.as_ydmax * DEFINI.as_ysca))
        g.DrawLine(Pens.Black, CSng(DEFINI.as_xzero + DEFINI.as_xdmax * DEFINI.as_xsca), CSng(DEFINI.as_yzero - DEFINI.as_ydmax * DEFINI.as_ysca), CSng(DEFINI.as_xzero + DEFINI.as_xdmin * DEFINI.as_xsca), CSng(DEFINI.as_yzero - DEFINI.as_ydmax * DEFINI.as_ysca))
        g.DrawLine(Pens.Black, CSng(DEFINI.as_xzero + DEFINI.as_xdmin * DEFINI.as_xsca), CSng(DEFINI.as_yzero - DEFINI.as_ydmax * DEFINI.as_ysca), CSng(DEFINI.as_xzero + DEFINI.as_xdmin * DEFINI.as_xsca), CSng(DEFINI.as_yzero - DEFINI.as_ydmin * DEFINI.as_ysca))
		' n is the pixel row of MTF 0 and o that of MTF 1; PEN_A and s are the pixel columns of
		' the lowest and highest frequency. Every later tick and label is placed from these four
		' values. Example: as_yzero 340 and as_ysca 200 give n = 340 and o = 140.
		n = DEFINI.as_yzero - DEFINI.as_ydmin * DEFINI.as_ysca
		o = DEFINI.as_yzero - DEFINI.as_ydmax * DEFINI.as_ysca
		PEN_A = DEFINI.as_xzero + DEFINI.as_xdmin * DEFINI.as_xsca
		s = DEFINI.as_xzero + DEFINI.as_xdmax * DEFINI.as_xsca
		
		g.Clear(Color.White)
		' The vertical axis is drawn at as_xzero, which meets PEN_A only when the lowest frequency
		' is 0.
		g.DrawLine(Pens.Black, CSng(DEFINI.as_xzero), CSng(n), CSng(DEFINI.as_xzero), CSng(o))
		g.DrawLine(Pens.Black, CSng(PEN_A), CSng(DEFINI.as_yzero), CSng(s), CSng(DEFINI.as_yzero))
		
		Dim works2 As String
		Dim kc As Double
		works = Mid(DEFINI.LensHeadder, 1, 60)
		
		' The height of the measured header text sets the line pitch for the text rows that
		' follow.
		asz = g.MeasureString(works, mtfFont)
		lft = asz.Width
		Dim height As Double
		height = asz.Height
		
		Dim XX As Single = height * 0.5
		Dim YY As Single = 0.0
		Dim YY0 As Single
		' Any RayInterFace other than 7 prints two text lines for the single field
		' DEFINI.RayObjYV.
		If (ComAnalysis.RayInterFace <> 7) Then
			wvlth = DEFINI.RayObjYV
			' Numbers use three decimals unless their magnitude is at least 1000 or at most 0.001,
			' which switches to scientific form. Zero is tested first because it would otherwise
			' fall into the small-value case. Example: 0.0005 gives "5.000E-04" and 12.5 gives
			' "12.500".
			If (wvlth = 0) Then
				works = VB6.Format(wvlth, "0.000")
			ElseIf (System.Math.Abs(wvlth) >= 1000 Or System.Math.Abs(wvlth) <= 0.001) Then 
				works = VB6.Format(wvlth, "0.000E+00")
			Else
				works = VB6.Format(wvlth, "0.000")
			End If
			asz = g.MeasureString(works, mtfFont)
			e = asz.Width
			height = asz.Height
			' A magnitude of Th(0) of at least 1.0E+08 selects angle wording in degrees; smaller
			' values use object heights in millimetres.
			If ((ComAnalysis.RayAiming = 1) And System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08) Then
				If (ComAnalysis.Language = "ENG") Then
					' With RayAiming 1 the angle is FANG times the fraction. Example: FANG 20 and
					' fraction 0.5 print "10.000deg".
					works = "Field Angle Fraction = " & works & "(" & VB6.Format((ComAnalysis.FANG * wvlth), "0.000") & "deg)"
				Else
					works = "半画角比率＝" & works & "(" & VB6.Format((ComAnalysis.FANG * wvlth), "0.000") & "度)"
				End If
			Else
				
				' The height case scales SCY0 by the fraction. The angle case instead scales the
				' tangent of FANG and converts back to degrees. Example: FANG 20 and fraction 0.5
				' give atan(0.5 × tan 20°), about 10.31 degrees, not 10.
				wvlth = (ComAnalysis.SCY0 * DEFINI.RayObjYV)
				If (System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08) Then
					wvlth = System.Math.Atan(DEFINI.RayObjYV * System.Math.Tan(ComAnalysis.FANG / 180.0 * LibSpline.Pi()))
					wvlth = wvlth * 180.0 / LibSpline.Pi()
				End If
				If (wvlth = 0) Then
					works2 = VB6.Format(wvlth, "0.000")
				ElseIf (System.Math.Abs(wvlth) >= 1000 Or System.Math.Abs(wvlth) <= 0.001) Then 
					works2 = VB6.Format(wvlth, "0.000E+00")
				Else
					works2 = VB6.Format(wvlth, "0.000")
				End If
				If (ComAnalysis.Language = "ENG") Then
					If (System.Math.Abs(DEFINI.Th(0)) < 1.0E+08) Then
						works = "Object Height Fraction = " & works & "(" & works2 & "mm)"
					Else
						works = "Object Height Fraction = " & works & "(" & works2 & "deg)"
					End If
				Else
					If (System.Math.Abs(DEFINI.Th(0)) < 1.0E+08) Then
						works = "物体高比率＝" & works & "(" & works2 & "mm)"
					Else
						works = "物体高比率＝" & works & "(" & works2 & "度)"
					End If
				End If
			End If
			' The first text row sits one line pitch below the top edge, at half a line in from
			' the left.
			YY = YY + height
			XX = height * 0.5
			g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
			
			' ChiefMemory(1) is printed as the image height on the second row.
			wvlth = DEFINI.ChiefMemory(1)
			If (wvlth = 0) Then
				works2 = VB6.Format(wvlth, "0.000")
			ElseIf (System.Math.Abs(wvlth) >= 1000 Or System.Math.Abs(wvlth) <= 0.001) Then 
				works2 = VB6.Format(wvlth, "0.000E+00")
			Else
				works2 = VB6.Format(wvlth, "0.000")
			End If
			' The reference sphere radius is added only for RayInterFace 6 or 61 when DevelopMode
			' or DispRefSPH is 1. IRefSphereImgPos 2 prints INF in place of the absolute value of
			' SphereImR.
			If (ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61) Then
				If (ComAnalysis.DevelopMode = 1 Or ComAnalysis.DispRefSPH = 1) Then
					If (ComAnalysis.Language = "ENG") Then
						If (ComAnalysis.IRefSphereImgPos = 2) Then
							works2 = works2 & " (Reference Sphere Radius at image space = " & "INF)"
						Else
							kc = System.Math.Abs(ComAnalysis.SphereImR)
							works2 = works2 & " (Reference Sphere Radius at image space = " & VB6.Format(kc, "0.000E+00") & ")"
						End If
					Else
						If (ComAnalysis.IRefSphereImgPos = 2) Then
							works2 = works2 & " (像側参照球面R = " & "INF)"
						Else
							kc = System.Math.Abs(ComAnalysis.SphereImR)
							works2 = works2 & " (像側参照球面R = " & VB6.Format(kc, "0.000E+00") & ")"
						End If
					End If
				End If
			End If
			
			works = works & works2 & vbCrLf
			YY = YY + height
			XX = height * 0.5
			If (ComAnalysis.Language = "ENG") Then
				works = "Image Height = " & works2
			Else
				works = "像高＝" & works2
			End If
			asz = g.MeasureString(works, mtfFont)
			e = asz.Width
			height = asz.Height
			g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
		Else
			XX = 0.0
			' YY0, half a line, is the left margin from which every table column below is placed.
			YY0 = height * 0.5
			If (ComAnalysis.Language = "ENG") Then
				If ((ComAnalysis.RayAiming = 1) And System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08) Then
					works = "Frac Obj Field"
				Else
					works = "Frac Obj Field"
				End If
				' Row labels start 5 pixels from the top, and each following row is one line pitch
				' lower. The data columns use the same rows.
				YY = 5
				XX = height * 0.5
				g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
				If ((ComAnalysis.RayAiming = 1) And System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08) Then
					works = "Obj Ang (deg)"
				ElseIf ((ComAnalysis.RayAiming <> 1) And System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08) Then 
					works = "Obj Ang (deg)"
				Else
					works = " Obj Ht (mm)"
				End If
				YY = YY + height
				XX = height * 0.5
				g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
				works = " Img Ht (mm)"
				YY = YY + height
				XX = height * 0.5
				g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
				' The D/G row label appears only in development mode or when DispDG or DiffNote is
				' 1. Otherwise blank padding is drawn, and the row still takes its place.
				If (ComAnalysis.DevelopMode <> 0 Or ComAnalysis.DispDG = 1 Or ComAnalysis.DiffNote = 1) Then
					works = "D/G Select"
				Else
					works = "          "
				End If
				YY = YY + height
				XX = height * 0.5
				g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
				' This text is only measured, not drawn; its width e sets the left offset and the
				' spacing of the data columns.
				works = " Field deg"
				asz = g.MeasureString(works, mtfFont)
				e = asz.Width
			Else
				If ((ComAnalysis.RayAiming = 1) And System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08) Then
					works = "半画角比率"
				Else
					works = "物体高比率"
				End If
				YY = 5
				XX = height * 0.5
				g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
				If ((ComAnalysis.RayAiming = 1) And System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08) Then
					works = " 半画角deg"
				ElseIf ((ComAnalysis.RayAiming <> 1) And System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08) Then 
					works = " 半画角deg"
				Else
					works = "  物体高mm"
				End If
				YY = YY + height
				XX = height * 0.5
				g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
				works = "    像高mm"
				YY = YY + height
				XX = height * 0.5
				g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
				If (ComAnalysis.DevelopMode <> 0 Or ComAnalysis.DispDG = 1 Or ComAnalysis.DiffNote = 1) Then
					works = "　 選択D/G"
				Else
					works = "          "
				End If
				YY = YY + height
				XX = height * 0.5
				g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
				works = " 半画角deg"
				asz = g.MeasureString(works, mtfFont)
				e = asz.Width
			End If
			
			
			' i1 counts the distinct fields placed so far, so a repeated MTFObj value is skipped
			' without leaving a gap. Example: MTFObj 0, 0.5, 0.5, 1, 0 draws columns for i = 1, 2
			' and 4 at positions 1, 2 and 3. The colour still follows i, so the third column is
			' DarkOrange.
			i1 = 0
			For i = 1 To 5
				If (i > 1) Then
					For j = 1 To i - 1
						If (ComAnalysis.MTFObj(i) = ComAnalysis.MTFObj(j)) Then GoTo WORKNEXT
					Next 
				End If
				i1 = i1 + 1
				YcenterMtf = ComAnalysis.MTFObj(i)
				If (YcenterMtf = 0) Then
					strTemp = VB6.Format(YcenterMtf, "0.000")
				ElseIf (System.Math.Abs(YcenterMtf) >= 1000 Or System.Math.Abs(YcenterMtf) <= 0.001) Then 
					strTemp = VB6.Format(YcenterMtf, "0.000E+00")
				Else
					strTemp = VB6.Format(YcenterMtf, "0.000")
				End If
				
				' RSet right-aligns the text in 11 characters, so numbers of different lengths
				' line up on their right edge.
				strTemp = RSet(strTemp, 11)
				YY = 5
				' Example: line height 12 gives YY0 = 6, and e = 60 puts columns at x = 66, 116
				' and 166, each step being 10/12 of e.
				XX = YY0 + e + (i1 - 1) * e * 10 / 12
				' Each colour is keyed to the field index i, so a field keeps its colour however
				' many duplicates come before it.
				Select Case i
					Case 1
						g.DrawString(strTemp, mtfFont, Brushes.DarkBlue, XX, YY)
					Case 2
						g.DrawString(strTemp, mtfFont, Brushes.DarkMagenta, XX, YY)
					Case 3
						g.DrawString(strTemp, mtfFont, Brushes.DarkGreen, XX, YY)
					Case 4
						g.DrawString(strTemp, mtfFont, Brushes.DarkOrange, XX, YY)
					Case 5
						g.DrawString(strTemp, mtfFont, Brushes.DarkCyan, XX, YY)
				End Select
				Dim wrk As Double
				' The second row uses the same three cases as the header: an angle from FANG, an
				' angle from the tangent of FANG, or an object height from SCY0.
				If ((ComAnalysis.RayAiming = 1) And System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08) Then
					'物体側開き角（FANG=Hのマージナル角U)を用い、主光線Hbarを求める場合
					wrk = ComAnalysis.FANG * ComAnalysis.MTFObj(i)
				ElseIf ((ComAnalysis.RayAiming <> 1) And System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08) Then 
					''物体高を用い、主光線Hbar、物体側開き角（ケラレ計算用、FANG=Hのマージナル角U)を求める場合
					'物体高より指定のPupilMode計算を行い、代表光線高と物体側開き角を求める。
					wrk = ComAnalysis.SCY0 * ComAnalysis.MTFObj(i)
					If (System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08) Then
						wrk = System.Math.Atan(ComAnalysis.MTFObj(i) * System.Math.Tan(ComAnalysis.FANG / 180.0 * LibSpline.Pi()))
						wrk = wrk * 180.0 / LibSpline.Pi()
					End If
				Else
					''物体高を用い、主光線Hbar、物体側開き角（ケラレ計算用、FANG=Hのマージナル角U)を求める場合
					'主光線指定（relativeentrancepupillocationにより開口指定の場合
					wrk = ComAnalysis.SCY0 * ComAnalysis.MTFObj(i)
				End If
				If (wrk = 0) Then
					works2 = VB6.Format(wrk, "0.000")
				ElseIf (System.Math.Abs(wrk) >= 1000 Or System.Math.Abs(wrk) <= 0.001) Then 
					works2 = VB6.Format(wrk, "0.000E+00")
				Else
					works2 = VB6.Format(wrk, "0.000")
				End If
				strTemp = RSet(works2, 11)
				YY = YY + height
				XX = YY0 + e + (i1 - 1) * e * 10 / 12
				Select Case i
					Case 1
						g.DrawString(strTemp, mtfFont, Brushes.DarkBlue, XX, YY)
					Case 2
						g.DrawString(strTemp, mtfFont, Brushes.DarkMagenta, XX, YY)
					Case 3
						g.DrawString(strTemp, mtfFont, Brushes.DarkGreen, XX, YY)
					Case 4
						g.DrawString(strTemp, mtfFont, Brushes.DarkOrange, XX, YY)
					Case 5
						g.DrawString(strTemp, mtfFont, Brushes.DarkCyan, XX, YY)
				End Select
				
				' MTFCht(i) is the field's image height. An MMTFtyp below -2 prints a dash,
				' because no chief-ray image height is available for that field.
				wvlth = ComAnalysis.MTFCht(i)
				If (ComAnalysis.MMTFtyp(i) < -2) Then
					works2 = "-   "
				ElseIf (wvlth = 0) Then 
					works2 = VB6.Format(wvlth, "0.000")
				ElseIf (System.Math.Abs(wvlth) >= 1000 Or System.Math.Abs(wvlth) <= 0.001) Then 
					works2 = VB6.Format(wvlth, "0.000E+00")
				Else
					works2 = VB6.Format(wvlth, "0.000")
				End If
				strTemp = RSet(works2, 11)
				YY = YY + height
				XX = YY0 + e + (i1 - 1) * e * 10 / 12
				Select Case i
					Case 1
						g.DrawString(strTemp, mtfFont, Brushes.DarkBlue, XX, YY)
					Case 2
						g.DrawString(strTemp, mtfFont, Brushes.DarkMagenta, XX, YY)
					Case 3
						g.DrawString(strTemp, mtfFont, Brushes.DarkGreen, XX, YY)
					Case 4
						g.DrawString(strTemp, mtfFont, Brushes.DarkOrange, XX, YY)
					Case 5
						g.DrawString(strTemp, mtfFont, Brushes.DarkCyan, XX, YY)
				End Select
				
				' Negative MMTFtyp codes name the failure in every mode. The geometric and
				' diffraction labels for codes 1 and 2 appear only in the development or D/G
				' display modes and are blank otherwise.
				If (ComAnalysis.DevelopMode <> 0 Or ComAnalysis.DispDG = 1 Or ComAnalysis.DiffNote = 1) Then
					Select Case ComAnalysis.MMTFtyp(i)
						Case -3
							works = "Chf-Err"
						Case -2 
							works = "OPD-Err"
						Case -1
							works = "NoTrans"
						Case 1
							works = "G-MTF"
						Case 2
							works = "D-MTF"
					End Select
				Else
					Select Case ComAnalysis.MMTFtyp(i)
						Case -3
							works = "Chf-Err"
						Case -2 
							works = "OPD-Err"
						Case -1
							works = "NoTrans"
						Case 1
							works = "     "
						Case 2
							works = "     "
					End Select
				End If
				strTemp = RSet(works, 11)
				YY = YY + height
				XX = YY0 + e + (i1 - 1) * e * 10 / 12
				Select Case i
					Case 1
						g.DrawString(strTemp, mtfFont, Brushes.DarkBlue, XX, YY)
					Case 2
						g.DrawString(strTemp, mtfFont, Brushes.DarkMagenta, XX, YY)
					Case 3
						g.DrawString(strTemp, mtfFont, Brushes.DarkGreen, XX, YY)
					Case 4
						g.DrawString(strTemp, mtfFont, Brushes.DarkOrange, XX, YY)
					Case 5
						g.DrawString(strTemp, mtfFont, Brushes.DarkCyan, XX, YY)
				End Select
' Duplicate fields jump here and skip all four rows of that column.
WORKNEXT: 
			Next i
		End If
		' The image position is Th(Msurf-1) plus Th(Msurf). A "+" is added only for a value that
		' is not negative, since a negative value brings its own minus sign. Example: 50 and -0.2
		' print "50.000-0.200".
		Dim tmpa As String
		If (ComAnalysis.Language = "ENG") Then
			If (DEFINI.Th(DEFINI.Msurf) >= 0) Then
				tmpa = "Image Position: TH(" & (DEFINI.Msurf - 1) & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & "+" & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000")
			Else
				tmpa = "Image Position: TH(" & (DEFINI.Msurf - 1) & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000")
			End If
			works = tmpa
		Else
			If (DEFINI.Th(DEFINI.Msurf) >= 0) Then
				tmpa = "像面評価位置：TH(" & (DEFINI.Msurf - 1) & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & "+" & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000")
			Else
				tmpa = "像面評価位置：TH(" & (DEFINI.Msurf - 1) & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000")
			End If
			works = tmpa
		End If
		strTemp = works
		' Both layouts move down one line; the table layout also returns XX to the left margin,
		' because XX still holds the last column's position.
		If (ComAnalysis.RayInterFace <> 7) Then
			YY = YY + height
		Else
			YY = YY + height
			XX = height * 0.5
		End If
		g.DrawString(strTemp, mtfFont, Brushes.Black, XX, YY)
		
		
		If (ComAnalysis.Language = "ENG") Then
			works = " Wavelen   Weight"
		Else
			works = "    波長     荷重"
		End If
		asz = g.MeasureString(works, mtfFont)
		
		
		' The wavelength table is right-aligned. Its header starts 5.5 lines from the top, and
		' each row ends one line height short of the control's right edge.
		If (ComAnalysis.RayInterFace = 7) Then
			lft = asz.Width + height
		Else
			lft = asz.Width + height * 3
		End If
		XX = DrawT.Width - lft
		YY = height * 5.5
		g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
		For i = StartWave To EndWave
			works = VB6.Format(ComAnalysis.WaveLen(i), "0.000000")
			works2 = VB6.Format(ComAnalysis.WaveWgt(i), "0.000")
			works = works & " " & works2
			asz = g.MeasureString(works, mtfFont)
			lft = asz.Width + height
			XX = DrawT.Width - lft
			YY = YY + height
			g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
		Next 
		
		
		If (ComAnalysis.Language = "ENG") Then
			works = "Frequency"
		Else
			works = "周波数"
		End If
		asz = g.MeasureString(works, mtfFont)
		lft = asz.Width
		height = asz.Height
		DrawT.ForeColor = System.Drawing.Color.Black
		' The axis title sits just beyond the right end of the frequency axis and is centred
		' vertically on it.
		XX = s + height * 0.5
		YY = DEFINI.as_yzero - height * 0.5
		g.DrawString(works, mtfFont, Brushes.Black, XX, YY)
		
		
		'X方向の目盛線と序数の記入
		Dim works3 As String
		' The frequency labels switch to scientific form at 100000 or below 0.00001, different
		' limits from the header numbers.
		works3 = VB6.Format(DEFINI.as_xdmax, "0.000")
		If (System.Math.Abs(DEFINI.as_xdmax) >= 100000 Or System.Math.Abs(DEFINI.as_xdmax) < 0.00001) Then
			works3 = VB6.Format(DEFINI.as_xdmax, "0.000E+00")
		End If
		asz = g.MeasureString(works3, mtfFont)
		lft = asz.Width
		height = asz.Height
		XX = s - lft * 0.5
		YY = n + height * 0.3
		g.DrawString(works3 & "LP/mm", mtfFont, Brushes.Black, XX, YY)
		
		' The frequency axis gets ten equal ticks. Ticks 5 and 10 are twice as long, and tick 5 is
		' labelled with half of as_xdmax.
		wvlbyYzero = (s - PEN_A) * 0.1
		For i = 1 To 10
			If (i = 5) Then
                ' Tick lengths follow the most recently measured text height.
                g.DrawLine(Pens.Black, CSng(PEN_A + wvlbyYzero * i), CSng(n), CSng(PEN_A + wvlbyYzero * i), CSng(n - height * 0.6))
				works3 = VB6.Format((DEFINI.as_xdmax * 0.5), "0.000")
				If (System.Math.Abs(DEFINI.as_xdmax * 0.5) >= 100000 Or System.Math.Abs(DEFINI.as_xdmax * 0.5) < 0.00001) Then
					works3 = VB6.Format((DEFINI.as_xdmax * 0.5), "0.000E+00")
				End If
				asz = g.MeasureString(works3, mtfFont)
				lft = asz.Width
				height = asz.Height
				XX = (PEN_A + wvlbyYzero * i) - lft * 0.5
				YY = n + height * 0.3
				g.DrawString(works3, mtfFont, Brushes.Black, XX, YY)
			ElseIf (i = 10) Then 
                g.DrawLine(Pens.Black, CSng(PEN_A + wvlbyYzero * i), CSng(n), CSng(PEN_A + wvlbyYzero * i), CSng(n - height * 0.6))
			Else
                g.DrawLine(Pens.Black, CSng(PEN_A + wvlbyYzero * i), CSng(n), CSng(PEN_A + wvlbyYzero * i), CSng(n - height * 0.3))
			End If
		Next 
		
		
		'Y方向のスケーリングを行う
		works3 = "MTF"
		' The MTF axis title depends on RayInterFace: 4 gives G-MTF, 6 or 61 gives D-MTF, with the
		' PVopdLim limit added when DispPVopdLim or DevelopMode is 1, and 7 or any other value
		' gives MTF.
		If (ComAnalysis.RayInterFace = 4) Then
			works3 = "G-MTF"
		End If
		If (ComAnalysis.RayInterFace = 6 Or ComAnalysis.RayInterFace = 61) Then
			works3 = "D-MTF"
			If (ComAnalysis.DispPVopdLim = 1 Or ComAnalysis.DevelopMode = 1) Then
				If (ComAnalysis.Language = "ENG") Then
					works3 = VB6.Format(ComAnalysis.PVopdLim, "0.0")
					works3 = "D-MTF(Max P-V OPD for Diffraction Calculation = " & works3 & " WVL1)"
				Else
					works3 = VB6.Format(ComAnalysis.PVopdLim, "0.0")
					works3 = "D-MTF(Diff適用の上限PV-OPD指定値=" & works3 & "λ)"
				End If
			End If
		End If
		If (ComAnalysis.RayInterFace = 7) Then
			works3 = "MTF"
		End If
		asz = g.MeasureString(works3, mtfFont)
		lft = asz.Width
		height = asz.Height
		XX = PEN_A
		' The title sits one line above the top of the MTF axis.
		YY = o - height
		g.DrawString(works3, mtfFont, Brushes.Black, XX, YY)
		asz = g.MeasureString(works3, mtfFont)
		lft = asz.Width
		height = asz.Height
		' The MTF axis gets ten ticks of 0.1. The labels 0.5 and 1.0 end at the axis and are
		' centred vertically on their ticks.
		wvlbyYzero = (n - o) * 0.1
		For i = 1 To 10
			If (i = 5) Then
                g.DrawLine(Pens.Black, CSng(PEN_A), CSng(n - wvlbyYzero * i), CSng(PEN_A + height * 0.6), CSng(n - wvlbyYzero * i))
				works3 = "0.5"
				asz = g.MeasureString(works3, mtfFont)
				lft = asz.Width
				height = asz.Height
				XX = PEN_A - lft
				YY = (n - wvlbyYzero * i) - height * 0.5
				g.DrawString(works3, mtfFont, Brushes.Black, XX, YY)
			ElseIf (i = 10) Then 
                g.DrawLine(Pens.Black, CSng(PEN_A), CSng(n - wvlbyYzero * i), CSng(PEN_A + height * 0.6), CSng(n - wvlbyYzero * i))
				works3 = "1.0"
				asz = g.MeasureString(works3, mtfFont)
				lft = asz.Width
				height = asz.Height
				XX = PEN_A - lft
				YY = (n - wvlbyYzero * i) - height * 0.5
				g.DrawString(works3, mtfFont, Brushes.Black, XX, YY)
			Else
                g.DrawLine(Pens.Black, CSng(PEN_A), CSng(n - wvlbyYzero * i), CSng(PEN_A + height * 0.3), CSng(n - wvlbyYzero * i))
			End If
		Next 
		' A footnote along the bottom edge shows the grid settings and PVopdLim to three
		' significant digits. It appears only for RayInterFace 7 when DiffNote or DevelopMode is
		' set. FftDirectFlag 0 also shows NfftGrid.
		If ((ComAnalysis.DiffNote <> 0 Or ComAnalysis.DevelopMode <> 0) And ComAnalysis.RayInterFace = 7) Then
			If (ComAnalysis.Language = "ENG") Then
				If (ComAnalysis.FftDirectFlag = 0) Then
					strTemp = "MTF(FFT) Aerture Grid:" & ComAnalysis.NpupilDev
					strTemp = strTemp & " FFT Grid:" & ComAnalysis.NfftGrid
					strTemp = strTemp & " D/G Switch P-V OPD:" & ComAnalysis.PVopdLim.ToString("G3")
				Else
					strTemp = "MTF(Direct) Aerture Grid:" & ComAnalysis.NpupilDev
					strTemp = strTemp & " D/G Switch P-V OPD:" & ComAnalysis.PVopdLim.ToString("G3")
				End If
			Else
				If (ComAnalysis.FftDirectFlag = 0) Then
					strTemp = "MTF(FFT) 開口グリッド:" & ComAnalysis.NpupilDev
					strTemp = strTemp & " FFTグリッド:" & ComAnalysis.NfftGrid
					strTemp = strTemp & " D/G切替P-V OPD:" & ComAnalysis.PVopdLim.ToString("G3")
				Else
					strTemp = "MTF(直接積分) 開口グリッド:" & ComAnalysis.NpupilDev
					strTemp = strTemp & " D/G切替P-V OPD;" & ComAnalysis.PVopdLim.ToString("G3")
				End If
			End If
			XX = height * 0.5
			YY = DrawT.Height - height * 1.5
			g.DrawString(strTemp, mtfFont, Brushes.Black, XX, YY)
		End If
		' Only the drawing objects are released; the finished image remains in DrawT.Image.
		b.Dispose()
		mtfFont.Dispose()
		g.Dispose()
		
	End Sub
End Class
