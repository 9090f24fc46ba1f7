' Draws three side-by-side aberration panels on the bitmap held in DrawR.Image: longitudinal
' spherical aberration, astigmatism and distortion. Each panel has a base routine that draws axes,
' titles and scale labels, and a data routine that plots markers and hands the points to
' SchemeAkimaPlot2. All routines share the form-level panel state: As_xzero/As_yzero give the
' origin, As_xsca/As_ysca the pixels per unit, and Pic_width/Pic_height the panel size. In this
' file only SchemePlotLAYbase creates and clears the bitmap and sets Pic_width/Pic_height, so it
' has to run before the others. Each data routine uses the As_xsca left by the base routine that
' ran before it.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form
	
	
	'**************************************************************
	'SCHEMATIC PLOT SUBROUTINES
	'**************************************************************
	Private Sub SchemePlotASTbase()
		
		'***************************************************
		'--------------Astigmatism-----------
		Dim y1, y2, x1, x2, xlen, ylen As Double
		Dim fanp, i As Short
		Dim vstr, hstr As String
		Dim xtic As Double
		Dim ytic As Short
		Dim dx, dy As Single
		
		'added to provide a custom font for the Drawing legends
		Dim grfx As System.Drawing.Graphics
		Dim drawFont As System.Drawing.Font
		Dim drawBrush As System.Drawing.SolidBrush
		Dim sfSize As System.Drawing.SizeF
		Dim m_x, m_y, m_xf, m_yf As Single
		
		'need to provide a font for the Drawing
		grfx = System.Drawing.Graphics.FromImage(DrawR.Image)
		'creates an instance of a font
		drawFont = New System.Drawing.Font("ＭＳ 明朝", 9, System.Drawing.FontStyle.Regular)
		drawBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
		
		'these are needed to measure the size of existing strings that will be out in the layout
		sfSize = New System.Drawing.SizeF
		
		i = 0
		' Panels sit at quarter-width slots, and this one starts at 1.1 quarters. With DrawR 800
		' wide and Pic_width 140, the origin is 800*0.275+70 = 290, which centres the axis in the
		' second slot. The y origin sits at 80% of the height, because data y grows upward from
		' there.
		As_xzero = DrawR.Width * 0.25 * 1.1 + Pic_width * 0.5
		As_yzero = DrawR.Height * 0.8
		As_ydmin = 0
		As_ydmax = 1
		' A nonzero ASTscaleV is kept unchanged, so a scale persists across redraws until
		' something sets it back to zero; only then is it recomputed from the data.
		If ASTscaleV = 0 Then 'Reset As_scale if At change Field Number
			As_xdmin = 0
			As_xdmax = 0
			' Only fields whose chief ray traced without error (code 0) count. Both tangential
			' (PLAstY) and sagittal (PLAstX) values widen the same range. The range starts at
			' 0..0, so it always includes zero.
			For fanp = 1 To PLObjNbr
				If PLChiefErCode(fanp) = 0 Then
					If PLAstY(fanp) < As_xdmin Then
						As_xdmin = PLAstY(fanp)
					ElseIf PLAstY(fanp) > As_xdmax Then 
						As_xdmax = PLAstY(fanp)
					End If
				End If
				If PLChiefErCode(fanp) = 0 Then
					If PLAstX(fanp) < As_xdmin Then
						As_xdmin = PLAstX(fanp)
					ElseIf PLAstX(fanp) > As_xdmax Then 
						As_xdmax = PLAstX(fanp)
					End If
				End If
			Next fanp
			' Makes the range symmetric about zero using the larger magnitude. For example, min
			' -0.3 and max 0.1 become -0.3..0.3, and the scale becomes 0.3.
			If Math.Abs(As_xdmin) >= Math.Abs(As_xdmax) Then
				As_xdmax = Math.Abs(As_xdmin)
				As_xdmin = -Math.Abs(As_xdmin)
			Else
				As_xdmax = Math.Abs(As_xdmax)
				As_xdmin = -Math.Abs(As_xdmax)
			End If
			ASTscaleV = As_xdmax 'VALUE UPDATES THE SCALE FACTOR
		End If
		' Stops the division below from failing or blowing up when every value is zero.
		If Math.Abs(ASTscaleV) < 0.00001 Then ASTscaleV = 0.00001
		' The scale value maps to half the panel width, so +ASTscaleV lands on the right edge x2.
		' With a half width of 70 and a scale of 0.3, that is about 233 px per unit. Y is a
		' normalized 0..1 field, so 1 maps to the full Pic_height.
		As_xsca = Pic_width * 0.5 / ASTscaleV
		As_ysca = Pic_height / 1
		
		' Frame corners. y2 is above y1 because screen y grows downward.
		y1 = As_yzero
		y2 = As_yzero - Pic_height
		x1 = As_xzero - Pic_width * 0.5
		x2 = As_xzero + Pic_width * 0.5
		
		''draw the Y axis~~~~~
		m_x = As_xzero
		m_y = y1
		m_xf = As_xzero
		m_yf = y2
		grfx.DrawLine(System.Drawing.Pens.Black, m_x, m_y, m_xf, m_yf)
        ''scale unit
        dy = (y2 - y1) / 10
        ' dy is negative, so ticks 1 to 10 climb from the origin to the top, each 10% of full
        ' field. Each tick extends 5% of the panel width either side of the axis.
        dx = (x2 - x1) * 0.05
        m_x = As_xzero - dx
        m_xf = As_xzero + dx
        For ytic = 1 To 10
            m_y = y1 + dy * ytic
            m_yf = m_y
            grfx.DrawLine(System.Drawing.Pens.Black, m_x, m_y, m_xf, m_yf)
        Next
        m_x = x1
        m_y = As_yzero
        m_xf = x2
        m_yf = As_yzero
        grfx.DrawLine(System.Drawing.Pens.Black, m_x, m_y, m_xf, m_yf)
		
        If Language = "ENG" Then
            hstr = "Field Sag"
        Else
            hstr = "非点収差"
        End If
        sfSize = grfx.MeasureString(hstr, drawFont)
        xlen = sfSize.Width
        ylen = sfSize.Height
        m_x = As_xzero - xlen * 0.5
        m_y = y2 - ylen * 2.3
        grfx.DrawString(hstr, drawFont, System.Drawing.Brushes.Black, m_x, m_y)

		If Language = "ENG" Then 
			vstr = "Field 1.00"
		Else
            vstr = "物体高比 1.00"
		End If
        sfSize = grfx.MeasureString(vstr, drawFont)
		xlen = sfSize.Width
        ylen = sfSize.Height
		m_x = As_xzero - xlen * 0.5
		m_y = y2 - ylen * 1.3
		grfx.DrawString(vstr, drawFont, System.Drawing.Brushes.Black, m_x, m_y)
		' Switches to exponent form outside 0.01..10. For example, 0.3 gives "0.30", 0.005 gives
		' "5.00E-03" and 25 gives "2.50E+01".
		vstr = VB6.Format(ASTscaleV, "0.00")
        If Math.Abs(ASTscaleV) > 10 Or Math.Abs(ASTscaleV) < 0.01 Then
            vstr = VB6.Format(ASTscaleV, "0.00E+00")
        End If
        sfSize = grfx.MeasureString(vstr, drawFont)
		xlen = sfSize.Width
        ylen = sfSize.Height
		' The scale label is centred under the right end of the x axis, marking the value that x2
		' represents.
		m_x = x2 - xlen * 0.5
		m_y = y1 + ylen * 0.3
		grfx.DrawString(vstr, drawFont, System.Drawing.Brushes.Black, m_x, m_y)
		
		''Scale line 
		xtic = Pic_width * 0.1
		' Ticks sit at 0% to 40% of the width in from each end. That gives one every 20% of the
		' scale and leaves out the centre, where the y axis already is. Their half height reuses
		' ylen from the last measured string.
		For i = 1 To 5
			m_x = x2 - xtic * (i - 1)
			m_y = y1 + ylen * 0.3
			m_xf = x2 - xtic * (i - 1)
			m_yf = y1 - ylen * 0.3
			grfx.DrawLine(System.Drawing.Pens.Black, m_x, m_y, m_xf, m_yf)
		Next i
		For i = 1 To 5
			m_x = x1 + xtic * (i - 1)
			m_y = y1 + ylen * 0.3
			m_xf = x1 + xtic * (i - 1)
            m_yf = y1 - ylen * 0.3
			grfx.DrawLine(System.Drawing.Pens.Black, m_x, m_y, m_xf, m_yf)
		Next i
		' These objects are created on every call, so each one is disposed here.
		drawBrush.Dispose()
		drawFont.Dispose()
		grfx.Dispose()
		
		
		'************************************************************************
		
	End Sub
	
	''' <summary>
	''' Plots distortion markers in the third quarter-width slot. It uses the As_xsca and As_ysca
	''' left by the previous base routine, because this routine does not set them.
	''' </summary>
	Private Sub SchemePlotDISTdata()
		Dim xplot, yplot, m_x, m_y As Double
        Dim fanp, i As Short
        Dim vstr As String
		Dim drawFont As System.Drawing.Font
		Dim drawBrush As System.Drawing.SolidBrush
		Dim sfSize As System.Drawing.SizeF
		Dim m_xf, m_yf As Single
		Dim grfx As System.Drawing.Graphics
		
		'need to provide a font for the Drawing
		drawFont = New System.Drawing.Font("ＭＳ 明朝", 8, System.Drawing.FontStyle.Regular)
		drawBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
		
		sfSize = New System.Drawing.SizeF
		
		grfx = System.Drawing.Graphics.FromImage(DrawR.Image)
		' At 2.1 quarters the origin is centred in the third slot. With a width of 800 and
		' Pic_width 140, it sits at 490.
		As_xzero = DrawR.Width * 0.25 * 2.1 + Pic_width * 0.5
		As_yzero = DrawR.Height * 0.8
		
		i = 0
        ' Walks the fields from last to first and packs only the traced ones into Xpltemp/Ypltemp
        ' from index 1. The curve routine therefore gets a gap-free list of i points in reverse
        ' field order. Both arrays must hold at least PLObjNbr entries.
        For fanp = 1 To PLObjNbr
            If PLChiefErCode(PLObjNbr - fanp + 1) = 0 Then
                i = i + 1
                Xpltemp(i) = PLDist(PLObjNbr - fanp + 1)
                Ypltemp(i) = PLObjY(PLObjNbr - fanp + 1)
                xplot = As_xzero + PLDist(PLObjNbr - fanp + 1) * As_xsca
                yplot = As_yzero - PLObjY(PLObjNbr - fanp + 1) * As_ysca
                
                vstr = "x"
                sfSize = grfx.MeasureString(vstr, drawFont)
                m_x = sfSize.Width
                m_y = sfSize.Height
                ' Centres the marker glyph on the data point using its measured size.
                m_xf = xplot - m_x * 0.5
                m_yf = yplot - m_y * 0.5

                grfx.DrawString(vstr, drawFont, System.Drawing.Brushes.Black, m_xf, m_yf)
            End If
        Next fanp
        ' The curve is drawn only when at least three valid points exist. With fewer, only the
        ' markers appear.
        If i >= 3 Then
            SchemeAkimaPlot2(1, DrawR.Image, 1, i)
        End If
        drawBrush.Dispose()
        drawFont.Dispose()
        grfx.Dispose()

    End Sub
	
	''' <summary>
	''' Plots tangential (T) and sagittal (S) astigmatism for each traced field. It uses the scale
	''' that SchemePlotASTbase computed from both series.
	''' </summary>
	Private Sub SchemePlotASTdata()
        ''************************Spherital SA3 ****************
        Dim plt_SA3, plt_SA5, xplot, yplot As Double
        Dim fanp, i As Short
        Dim tempstr As String
        Dim grfx As System.Drawing.Graphics
        Dim drawFont As System.Drawing.Font
        Dim drawBrush As System.Drawing.SolidBrush
        Dim sfSize As System.Drawing.SizeF
        Dim m_xf, m_yf As Single

        grfx = System.Drawing.Graphics.FromImage(DrawR.Image)
        'need to provide a font for the Drawing
        drawFont = New System.Drawing.Font("ＭＳ 明朝", 8, System.Drawing.FontStyle.Regular)
        drawBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        'these are needed1 to measure the size of existing strings that will be out in the layout
        sfSize = New System.Drawing.SizeF
        ' The origin is recomputed here because another panel routine may have moved As_xzero
        ' since the base routine ran.
        As_xzero = DrawR.Width * 0.25 * 1.1 + Pic_width * 0.5
        As_yzero = DrawR.Height * 0.8
        i = 0
        ' First pass: tangential values, in reverse field order, packed from index 1 and drawn as
        ' dark green "T" markers.
        For fanp = 1 To PLObjNbr
            If PLChiefErCode(PLObjNbr - fanp + 1) = 0 Then
                i = i + 1
                Xpltemp(i) = PLAstY(PLObjNbr - fanp + 1)
                Ypltemp(i) = PLObjY(PLObjNbr - fanp + 1)
                xplot = As_xzero + PLAstY(PLObjNbr - fanp + 1) * As_xsca
                yplot = As_yzero - PLObjY(PLObjNbr - fanp + 1) * As_ysca

                tempstr = "T"
                sfSize = grfx.MeasureString(tempstr, drawFont)
                plt_SA3 = sfSize.Width
                plt_SA5 = sfSize.Height
                m_xf = xplot - plt_SA3 * 0.5
                m_yf = yplot - plt_SA5 * 0.5
                grfx.DrawString(tempstr, drawFont, System.Drawing.Brushes.DarkGreen, m_xf, m_yf)
            End If
        Next fanp
        ' The curve must be drawn before the second pass, because that pass overwrites the same
        ' Xpltemp/Ypltemp entries.
        If i >= 3 Then
            SchemeAkimaPlot2(1, DrawR.Image, 1, i)
        End If

        ' Second pass: sagittal values, refilled from index 1 and drawn as magenta "S" markers.
        i = 0
        For fanp = 1 To PLObjNbr
            If PLChiefErCode(PLObjNbr - fanp + 1) = 0 Then
                i = i + 1
                Xpltemp(i) = PLAstX(PLObjNbr - fanp + 1)
                Ypltemp(i) = PLObjY(PLObjNbr - fanp + 1)
                xplot = As_xzero + PLAstX(PLObjNbr - fanp + 1) * As_xsca
                yplot = As_yzero - PLObjY(PLObjNbr - fanp + 1) * As_ysca

                tempstr = "S"
                sfSize = grfx.MeasureString(tempstr, drawFont)
                plt_SA3 = sfSize.Width
                plt_SA5 = sfSize.Height
                m_xf = xplot - plt_SA3 * 0.5
                m_yf = yplot - plt_SA5 * 0.5
                grfx.DrawString(tempstr, drawFont, System.Drawing.Brushes.Magenta, m_xf, m_yf)
            End If
        Next fanp
        If i >= 3 Then
            ' The first argument differs from the tangential call (1). It matches the marker color
            ' numbering in SchemePlotLAYdata, where 1 is dark green and 5 is magenta.
            SchemeAkimaPlot2(5, DrawR.Image, 1, i)
        End If
        drawBrush.Dispose()
        drawFont.Dispose()
        grfx.Dispose()


    End Sub
	
	''' <summary>
	''' Starts a fresh report image and draws the first panel, the longitudinal spherical aberration
	''' axes. It also sets the panel size and scale state that the other panels use.
	''' </summary>
	Private Sub SchemePlotLAYbase()
		'***************************************************
		'--------------Longitudinal spherical aberration -----------
		Dim Amax, y1, y2, x1, x2, xlen, ylen As Double
        Dim i, k, j As Short
		Dim hstr, vstr As String
		Dim xtic As Double
		Dim ytic As Short
		Dim dx, dy As Single
		
        Dim grfx As System.Drawing.Graphics
        Dim drawFont As System.Drawing.Font
        Dim drawBrush As System.Drawing.SolidBrush
        Dim sfSize As System.Drawing.SizeF

        grfx = Me.CreateGraphics()
        'need to provide a font for the Drawing
        drawFont = New System.Drawing.Font("ＭＳ 明朝", 9, System.Drawing.FontStyle.Regular)
        drawBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        sfSize = New System.Drawing.SizeF
        ' Replaces DrawR.Image with a blank bitmap the size of the control. The other routines
        ' draw onto this image, so calling this again wipes their output.
        DrawR.Image = CType(New System.Drawing.Bitmap(DrawR.Width, DrawR.Height), System.Drawing.Image)

        Dim sf3, sf5, x1sf, y1sf, x2sf, y2sf As Single
		
        Dim grfx2 As System.Drawing.Graphics
        grfx2 = System.Drawing.Graphics.FromImage(DrawR.Image)
        i = 0
        grfx2.Clear(System.Drawing.Color.White)
		
		' Each panel takes 70% of a quarter of the width and 60% of the height. For 800x600 that
		' gives 140 x 360, with the origin at x = 800*0.025+70 = 90 and y = 480, and the top of
		' the axis at y = 120.
		Pic_width = DrawR.Width * 0.25 * 0.7
		Pic_height = DrawR.Height * 0.6
		As_xzero = DrawR.Width * 0.25 * 0.1 + Pic_width * 0.5
		As_yzero = DrawR.Height * 0.8
		As_ydmin = 0
		As_ydmax = 1
        ' As with the astigmatism scale, zero means recompute. The range covers every wavelength k
        ' and every axial ray j that traced without error, starting from 0..0.
        If SAscaleV = 0 Then
            As_xdmin = 0
            As_xdmax = 0
            For k = 1 To Nwave
                For j = 1 To PLAxRayNbr
                    If PLFanYErCode(k, j) = 0 Then
                        If PLFanLAY(k, j) < As_xdmin Then
                            As_xdmin = PLFanLAY(k, j)
                        ElseIf PLFanLAY(k, j) > As_xdmax Then 
                            As_xdmax = PLFanLAY(k, j)
                        End If
                    End If
                Next j
            Next k
            If Math.Abs(As_xdmin) >= Math.Abs(As_xdmax) Then
                As_xdmax = Math.Abs(As_xdmin)
                As_xdmin = -Math.Abs(As_xdmin)
            Else
                As_xdmax = Math.Abs(As_xdmax)
                As_xdmin = -Math.Abs(As_xdmax)
            End If
            SAscaleV = As_xdmax
        End If
		
		
        If Math.Abs(SAscaleV) < 0.00001 Then SAscaleV = 0.00001
        As_xsca = Pic_width * 0.5 / SAscaleV
        As_ysca = Pic_height / 1

        x1sf = CSng(As_xzero + As_xdmin * As_xsca)
        y1sf = CSng(As_yzero - As_ydmin * As_ysca)
        x2sf = CSng(As_xzero + As_xdmax * As_xsca)
        y2sf = CSng(As_yzero - As_ydmin * As_ysca)

        x1sf = CSng(As_xzero + As_xdmax * As_xsca)
        y1sf = CSng(As_yzero - As_ydmin * As_ysca)
        x2sf = CSng(As_xzero + As_xdmax * As_xsca)
        y2sf = CSng(As_yzero + As_ydmax * As_ysca)

        x1sf = CSng(As_xzero + As_xdmax * As_xsca)
        y1sf = CSng(As_yzero - As_ydmax * As_ysca)
        x2sf = CSng(As_xzero - As_xdmin * As_xsca)
        y2sf = CSng(As_yzero - As_ydmax * As_ysca)

        x1sf = CSng(As_xzero + As_xdmax * As_xsca)
        y1sf = CSng(As_yzero - As_ydmax * As_ysca)
        x2sf = CSng(As_xzero + As_xdmin * As_xsca)
        y2sf = CSng(As_yzero - As_ydmax * As_ysca)

        y1 = As_yzero
        y2 = As_yzero - Pic_height
        x1 = As_xzero - Pic_width * 0.5
        x2 = As_xzero + Pic_width * 0.5
		
		''draw image position 
		
        If Language = "ENG" Then
            hstr = "Image Position: "
        Else
            hstr = "像面評価位置："
        End If

        ' When TH(Msurf) is negative, the "+" is dropped because the formatted number already
        ' carries its minus sign.
        If TH(Msurf) >= 0 Then
			hstr = hstr & "TH(" & (Msurf - 1) & ")+TH(" & CStr(Msurf) & ") = " & VB6.Format(TH(Msurf - 1), "0.000") & "+" & VB6.Format(TH(Msurf), "0.000") & vbCrLf
		Else
			hstr = hstr & "TH(" & (Msurf - 1) & ")+TH(" & CStr(Msurf) & ")=" & VB6.Format(TH(Msurf - 1), "0.000") & VB6.Format(TH(Msurf), "0.000") & vbCrLf
		End If

        sfSize = grfx2.MeasureString(hstr, drawFont)
        ylen = sfSize.Height
        sf3 = CSng(ylen)
        sf5 = CSng(ylen * 0.5)
        ' The line is placed near the top-left corner, offset by one text height across and half a
        ' height down.
        grfx2.DrawString(hstr, drawFont, System.Drawing.Brushes.Black, sf3, sf5)
		
        ''tick
        ''draw the Y axis~~~~~
        x1sf = CSng(As_xzero)
        y1sf = CSng(y1)
        x2sf = CSng(As_xzero)
        y2sf = CSng(y2)

        grfx2.DrawLine(System.Drawing.Pens.Black, x1sf, y1sf, x2sf, y2sf)

        ''scale unit
        dy = CSng((y2 - y1) / 10)
        dx = CSng((x2 - x1) * 0.05)
        x1sf = CSng(As_xzero - dx)
        x2sf = CSng(As_xzero + dx)
        For ytic = 1 To 10
            y1sf = CSng(y1 + dy * ytic)
            y2sf = y1sf
            grfx2.DrawLine(System.Drawing.Pens.Black, x1sf, y1sf, x2sf, y2sf)
        Next
		
        ''draw the X axis~~~~~
        x1sf = CSng(x1)
        y1sf = CSng(As_yzero)
        x2sf = CSng(x2)
        y2sf = CSng(As_yzero)
		grfx2.DrawLine(System.Drawing.Pens.Black, x1sf, y1sf, x2sf, y2sf)

        If Language = "ENG" Then
            hstr = "Londi SA"
        Else
            hstr = "球面収差"
        End If
        sfSize = grfx2.MeasureString(hstr, drawFont)
        xlen = sfSize.Width
        ylen = sfSize.Height
        sf3 = CSng(As_xzero - xlen * 0.5)
        sf5 = CSng(y2 - ylen * 2.3)
        grfx2.DrawString(hstr, drawFont, System.Drawing.Brushes.Black, sf3, sf5)

        ' As_ydmax is set to 1 above, so this label reads the full normalized aperture.
        Amax = As_ydmax
        hstr = VB6.Format(Amax, "0.00")
        If Math.Abs(Amax) > 10 Or Math.Abs(Amax) < 0.01 Then
            hstr = VB6.Format(Amax, "0.00E+00")
        End If
        If Language = "ENG" Then
            vstr = "Aperture " & hstr
        Else
            vstr = "開口比 " & hstr
        End If
        sfSize = grfx2.MeasureString(vstr, drawFont)
        xlen = sfSize.Width
        ylen = sfSize.Height
        sf3 = CSng(As_xzero - xlen * 0.5)
        sf5 = CSng(y2 - ylen * 1.3)
        grfx2.DrawString(vstr, drawFont, System.Drawing.Brushes.Black, sf3, sf5)


        ' The scale label under the right end gives the aberration value that the panel edge
        ' represents.
        Amax = SAscaleV
        vstr = VB6.Format(Amax, "0.00")
        If Math.Abs(Amax) > 10 Or Math.Abs(Amax) < 0.01 Then
            vstr = VB6.Format(Amax, "0.00E+00")
        End If
        sfSize = grfx2.MeasureString(vstr, drawFont)
        xlen = sfSize.Width
        ylen = sfSize.Height
        sf3 = CSng(x2 - xlen * 0.5)
        sf5 = CSng(y1 + ylen * 0.3)
        grfx2.DrawString(vstr, drawFont, System.Drawing.Brushes.Black, sf3, sf5)

        ' These are the same scale ticks as in the astigmatism panel: every 20% of SAscaleV,
        ' centre left out.
        xtic = Pic_width * 0.1
        For i = 1 To 5
            x1sf = CSng(x2 - xtic * (i - 1))
            y1sf = CSng(y1 + ylen * 0.3)
            x2sf = CSng(x2 - xtic * (i - 1))
            y2sf = CSng(y1 - ylen * 0.3)
            grfx2.DrawLine(System.Drawing.Pens.Black, x1sf, y1sf, x2sf, y2sf)
        Next i
        For i = 1 To 5
            x1sf = CSng(x1 + xtic * (i - 1))
            y1sf = CSng(y1 + ylen * 0.3)
            x2sf = CSng(x1 + xtic * (i - 1))
            y2sf = CSng(y1 - ylen * 0.3)
            grfx2.DrawLine(System.Drawing.Pens.Black, x1sf, y1sf, x2sf, y2sf)
        Next i
        grfx2.Dispose()
        drawBrush.Dispose()
        drawFont.Dispose()
        grfx.Dispose()

    End Sub
	
	''' <summary>
	''' Plots longitudinal aberration markers and curves for each wavelength on the bitmap prepared
	''' by SchemePlotLAYbase. It uses that routine's origin and scale.
	''' </summary>
	Private Sub SchemePlotLAYdata()
		'**************************

		Dim xplot, yplot, m_x, m_y As Double
        Dim i, h, k As Short
        Dim grfx As System.Drawing.Graphics
        Dim drawFont As System.Drawing.Font
        Dim drawBrush As System.Drawing.SolidBrush
        Dim sfSize As System.Drawing.SizeF
        Dim m_xf, m_yf As Single
		Dim tempstr As String
		Dim grfx2 As System.Drawing.Graphics

        grfx = Me.CreateGraphics()
        'need to provide a font for the Drawing
        drawFont = New System.Drawing.Font("ＭＳ 明朝", 8, System.Drawing.FontStyle.Regular)
        drawBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        'these are needed1 to measure the size of existing strings that will be out in the layout
        sfSize = New System.Drawing.SizeF
        grfx2 = System.Drawing.Graphics.FromImage(DrawR.Image)

        ' Each wavelength is handled independently. Points are repacked from index 1 in reverse
        ' ray order, and the curve for k is drawn before the next k overwrites the arrays.
        For k = 1 To Nwave

            i = 0
            For h = 1 To PLAxRayNbr
                If PLFanYErCode(k, PLAxRayNbr - h + 1) = 0 Then
                    i = i + 1
                    Xpltemp(i) = PLFanLAY(k, PLAxRayNbr - h + 1)
                    Ypltemp(i) = PLAxialY(PLAxRayNbr - h + 1)
                    xplot = As_xzero + PLFanLAY(k, PLAxRayNbr - h + 1) * As_xsca
                    yplot = As_yzero - PLAxialY(PLAxRayNbr - h + 1) * As_ysca
                    ' The marker is the wavelength number itself, so k = 2 is drawn as "2".
                    tempstr = VB6.Format(VB6.Format(k, "#"), "@")
                    sfSize = grfx2.MeasureString(tempstr, drawFont)
                    m_x = sfSize.Width
                    m_y = sfSize.Height
                    m_xf = xplot - m_x * 0.5
                    m_yf = yplot - m_y * 0.5
                    ' Only k from 1 to 5 have a color. For other values the marker is measured but
                    ' not drawn, and the curve call below still runs.
                    If k = 1 Then
                        grfx2.DrawString(tempstr, drawFont, System.Drawing.Brushes.DarkGreen, m_xf, m_yf)
                    End If
                    If k = 2 Then
                        grfx2.DrawString(tempstr, drawFont, System.Drawing.Brushes.Blue, m_xf, m_yf)
                    End If
                    If k = 3 Then
                        grfx2.DrawString(tempstr, drawFont, System.Drawing.Brushes.Red, m_xf, m_yf)
                    End If
                    If k = 4 Then
                        grfx2.DrawString(tempstr, drawFont, System.Drawing.Brushes.Cyan, m_xf, m_yf)
                    End If
                    If k = 5 Then
                        grfx2.DrawString(tempstr, drawFont, System.Drawing.Brushes.Magenta, m_xf, m_yf)
                    End If
                End If
            Next h
            ' Passing k as the first argument ties the curve to the same wavelength index as its
            ' markers. Fewer than three valid rays yields markers only.
            If i >= 3 Then
                SchemeAkimaPlot2(k, DrawR.Image, 1, i)
            End If
        Next k
        grfx2.Dispose()
        drawBrush.Dispose()
        drawFont.Dispose()
        grfx.Dispose()

    End Sub
End Class
