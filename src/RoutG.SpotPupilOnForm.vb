' Draws a spot-diagram frame and pupil-point markers directly onto the form surface.
' PlotSPDbase_Form scans the saved spot coordinates for their largest absolute extent and sets the
' shared origin (as_xzero, as_yzero) and pixel scale (as_xsca, as_ysca). It then clears the form
' and draws the axes, the header, the field or height line, the chief ray height, the focus shift
' and the scale labels. PlotPupilData_Form places its markers around the same stored origin, using
' scales passed in by the caller, so the origin must already be set. PlotPupildata and PlotSPDdata
' pick between the form and picture-box variants by FormOrPicFlag.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports System.Drawing.Printing
Partial Friend Class RoutG
	Inherits System.Windows.Forms.Form
	
	Private Sub PlotSPDbase_Form()
		
		Dim H, I As Integer
		Dim J As Short
		Dim M, N, O, S, T As Double
		Dim V As String
		Dim R, Xh, Yh, L, TX As Double
		Dim TY As String
		Dim SizX As Double
		Dim SizY As Double
		Dim dd, Rh, Ll As Double
		Dim Fig1 As System.Drawing.Graphics
		Dim Font1 As System.Drawing.Font
		Dim Brush1 As System.Drawing.SolidBrush
		Dim SSS As Double
		Dim Moji As String
		Dim Item1 As System.Drawing.SizeF
		Item1 = New System.Drawing.SizeF
		Dim L1, L2, L3, L4, L5, L6 As Single
		Dim dh As Single
		' dh is half the client width and as_xzero is a quarter of it, so the diagram is centred
		' in the left half. The vertical centre sits 55% of the way down the area below a 34-pixel
		' top band.
		dh = Me.ClientRectangle.Width * 0.5
		Dim dv As Single
		dv = Me.ClientRectangle.Height - 34
		J = 0
		as_xzero = dh * 0.5
		as_yzero = dv * 0.55 + 34
        On Error GoTo PlotSPDbase_ErrorHandler
        ' The wait cursor is reset to default on both the normal exit and the error exit.
        Cursor.Current = Cursors.WaitCursor
		as_xdmin = 0 : as_xdmax = 0
		as_ydmin = 0 : as_ydmax = 0
		For I = 1 To Nwave
			If NSPDsave(I) > 0 Then
				For H = 1 To NSPDsave(I)
					' Only points whose SPDtran entry is 0 contribute to the plotted extent.
					If SPDtran(H, I) = 0 Then
						M = Math.Abs(SPDXsave(H, I))
						If as_xdmax < M Then
							as_xdmax = M
						ElseIf as_xdmin > M Then 
							as_xdmin = M
						End If 
						M = Math.Abs(SPDYsave(H, I))
						If as_ydmax < M Then 
							as_ydmax = M
						ElseIf as_ydmin > M Then 
							as_ydmin = M
						End If 
					End If 
				Next H
			End If 
		Next I
		' The minimums are replaced by the negated maximums, so the frame is always symmetric
		' about the origin in both axes.
		as_xdmin = as_xdmax * (-1)
		as_ydmin = as_ydmax * (-1)
		' A zero SpdPlotScale means automatic scaling: the larger of max |x| and max |y| is stored
		' back, so later redraws keep that scale. For example, max |x| 0.03 and max |y| 0.05 give
		' 0.05.
		If SpdPlotScale = 0 Then 
			SpdPlotScale = as_xdmax
			If as_ydmax >= as_xdmax Then SpdPlotScale = as_ydmax
			' The same factor is used for both axes, so half an axis (SpdPlotScale * as_xsca) is
			' always 0.35*dh pixels. For example, with width 800, dh=400 and each half-axis is 140
			' pixels. A scale of 0.05 then gives 2800 pixels per unit.
			as_xsca = dh * 0.35 / SpdPlotScale
			as_ysca = as_xsca
		Else 
			as_xsca = dh * 0.35 / SpdPlotScale
			as_ysca = as_xsca
		End If 
		O = as_yzero - as_ydmin * as_ysca
		S = as_yzero - as_ydmax * as_ysca
		N = as_xzero + as_xdmin * as_xsca
		T = as_xzero + as_xdmax * as_xsca
		Fig1 = Me.CreateGraphics()
		Fig1.Clear(Color.White)
		Font1 = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
		Brush1 = New SolidBrush(Color.Black)
		L1 = as_xzero : L2 = as_yzero - SpdPlotScale * as_ysca
		L3 = as_xzero : L4 = as_yzero + SpdPlotScale * as_ysca
		Fig1.DrawLine(Pens.Black, L1, L2, L3, L4)
		L1 = as_xzero - SpdPlotScale * as_xsca : L2 = as_yzero
		L3 = as_xzero + SpdPlotScale * as_xsca : L4 = as_yzero
		Fig1.DrawLine(Pens.Black, L1, L2, L3, L4)
		
		' Only the first 60 characters of the lens header are drawn, placed just below the
		' 34-pixel top band.
		Moji = VB.Mid(LensHeadder, 1, 60)
		Item1 = Fig1.MeasureString(Moji, Font1)
		SizX = Item1.Width
		SizY = Item1.Height
		L1 = SizY * 0.5
		L2 = SizY * 0.5 + 34
		Fig1.DrawString(Moji, Font1, Brushes.Black, L1, L2)
		
		SSS = RayObjYV
		' Values print in fixed three-decimal form unless their magnitude is at least 1000 or at
		' most 0.001, which switches to exponent form. For example, 0.0005 prints as 5.000E-04,
		' while an exact zero stays 0.000.
		If SSS = 0 Then 
			V = VB6.Format(SSS, "0.000")
		ElseIf Math.Abs(SSS) >= 1000 Or Math.Abs(SSS) <= 0.001 Then 
			V = VB6.Format(SSS, "0.000E+00")
		Else 
			V = VB6.Format(SSS, "0.000")
		End If 
		Item1 = Fig1.MeasureString(V, Font1)
		SizX = Item1.Width
		SizY = Item1.Height
		L2 = L2 + SizY
		L1 = SizY * 0.5
		' When ray aiming is 1 and the object is at infinity, the label gives the field fraction
		' and a linear angle FANG*fraction. For example, FANG 20 and fraction 0.7 show 14.000deg.
		If RayAiming = 1 And Math.Abs(Th(0)) >= 1.0E+08 Then 'Gaussian angle
			If Language = "ENG" Then
				V = "Frac Field Angle =" & V & "(" & VB6.Format(FANG * SSS, "0.000") & "deg)"
			Else
				V = "半画角比率＝" & V & "(" & VB6.Format(FANG * SSS, "0.000") & "度)"
			End If
		Else 
			' For a finite object the bracketed value is the object height in mm, SCY0 times the
			' fraction.
			TX = SCY0 * RayObjYV
			' An object thickness of magnitude 1E+08 or more counts as an object at infinity. The label then
			' shows the real field angle, atan(frac*tan(FANG)). For example, frac 0.5 with FANG 45
			' gives 26.565 deg rather than 22.5.
			If Math.Abs(Th(0)) >= 1.0E+08 Then TX = Math.Atan(RayObjYV * Math.Tan(FANG / 180 * Pi())) * 180 / Pi() 'Gaussian angle
			If TX = 0 Then 
				TY = VB6.Format(TX, "0.000")
			ElseIf Math.Abs(TX) >= 1000 Or Math.Abs(TX) <= 0.001 Then 
				TY = VB6.Format(TX, "0.000E+00")
			Else 
				TY = VB6.Format(TX, "0.000")
			End If 
			If Language = "ENG" Then
				If Math.Abs(Th(0)) < 1.0E+08 Then 
					V = "Frac Obj Ht =" & V & "(" & TY & "mm)"
				Else 
					V = "Frac Obj Ht =" & V & "(" & TY & "deg)"
				End If 
			Else
				If Math.Abs(Th(0)) < 1.0E+08 Then 
					V = "物体高比率＝" & V & "(" & TY & "mm)"
				Else 
					V = "物体高比率＝" & V & "(" & TY & "度)"
				End If 
			End If
		End If 
		' The chief-ray height is taken from ChiefMemory(1) and appended to the same line as the
		' field text.
		SSS = ChiefMemory(1)
		If SSS = 0 Then 
			TY = VB6.Format(SSS, "0.000")
		ElseIf Math.Abs(SSS) >= 1000 Or Math.Abs(SSS) <= 0.001 Then 
			TY = VB6.Format(SSS, "0.000E+00")
		Else 
			TY = VB6.Format(SSS, "0.000")
		End If 
		' The line height is measured before the chief-ray text is appended. Only SizY is used
		' from this measurement, to step later lines down.
		Item1 = Fig1.MeasureString(V, Font1)
		SizX = Item1.Width
		SizY = Item1.Height
		If Language = "ENG" Then
			V = V & " Chief Ray Ht=" & TY
		Else
			V = V & "  主光線像高＝" & TY
		End If
		Fig1.DrawString(V, Font1, Brushes.Black, L1, L2)
		' The image-position line appears only in development mode or when DispBfPos is 1.
		If DevelopMode = 1 Or DispBfPos = 1 Then 
			If Language = "ENG" Then
				V = "Image Position："
			Else
				V = "基準像面位置："
			End If
			' The sum shows the two thicknesses before the image. When Th(Msurf) is negative, no
			' "+" is inserted because its formatted minus sign serves as the operator. For
			' example, 50 and -0.2 give "50.000-0.200".
			If Th(Msurf) >= 0 Then 
				V = V & "TH(" & Msurf - 1 & ")+TH(" & Msurf & ") = " & VB6.Format(Th(Msurf - 1), "0.000") & "+" & VB6.Format(Th(Msurf), "0.000") & vbCrLf
			Else 
				V = V & "TH(" & Msurf - 1 & ")+TH(" & Msurf & ")=" & VB6.Format(Th(Msurf - 1), "0.000") & VB6.Format(Th(Msurf), "0.000") & vbCrLf
			End If 
			Item1 = Fig1.MeasureString(V, Font1)
			' This step uses SizY from the earlier measurement, not from the string just measured.
			L1 = SizY * 0.5
			L2 = L2 + SizY
			Fig1.DrawString(V, Font1, Brushes.Black, L1, L2)
		End If 
		SSS = DefocusZ
		If SSS = 0 Then 
			V = VB6.Format(SSS, "0.000")
		ElseIf Math.Abs(SSS) >= 1000 Or Math.Abs(SSS) <= 0.001 Then 
			V = VB6.Format(SSS, "0.000E+00")
		Else 
			V = VB6.Format(SSS, "0.000")
		End If 
		Item1 = Fig1.MeasureString(V, Font1)
		SizX = Item1.Width
		SizY = Item1.Height
		L2 = L2 + SizY
		L1 = SizY * 0.5
		If Language = "ENG" Then
			Fig1.DrawString("Focus Shift = " & V, Font1, Brushes.Black, L1, L2)
		Else
			Fig1.DrawString("デフォーカス位置＝" & V, Font1, Brushes.Black, L1, L2)
		End If
		' The scale label keeps five decimals unless the scale is at least 1000 or below 0.001.
		' This threshold is strict, unlike the "<= 0.001" rule used for the other values.
		If SpdPlotScale = 0 Then 
			Moji = VB6.Format(SpdPlotScale, "0.00000")
		Else 
			If SpdPlotScale >= 1000 Or SpdPlotScale < 0.001 Then 
				Moji = VB6.Format(SpdPlotScale, "0.000E+00")
			Else 
				Moji = VB6.Format(SpdPlotScale, "0.00000")
			End If 
		End If 
		Item1 = Fig1.MeasureString(Moji, Font1)
		SSS = Item1.Width
		SizY = Item1.Height
		' The label is placed just right of the horizontal axis end and centred vertically on the
		' axis.
		Rh = as_xzero + SpdPlotScale * as_xsca + SizY * 0.1
		Ll = as_yzero - SizY * 0.5
		L1 = Rh : L2 = Ll
		Fig1.DrawString(Moji, Font1, Brushes.Black, L1, L2)
		Rh = as_xzero - SSS * 0.5
		' The label is placed above the top of the vertical axis and centred horizontally on it.
		Ll = as_yzero - SpdPlotScale * as_ysca - SizY * 1.1
		L1 = Rh : L2 = Ll
		Fig1.DrawString(Moji, Font1, Brushes.Black, L1, L2)
		Fig1.Dispose()
		Font1.Dispose()
		Brush1.Dispose()
		
		' OutP is invalidated after the form drawing has finished.
		OutP.Invalidate()
		Cursor.Current = Cursors.Default
		Exit Sub
PlotSPDbase_ErrorHandler: 
        ' The handler is switched off first, so a failure during cleanup is raised rather than
        ' looping back into this handler. The handler disposes only the drawing objects that were
        ' actually created.
        On Error GoTo 0
        If Not Fig1 Is Nothing Then Fig1.Dispose()
        If Not Font1 Is Nothing Then Font1.Dispose()
        If Not Brush1 Is Nothing Then Brush1.Dispose()

        Cursor.Current = Cursors.Default
        If Language = "ENG" Then
            ' Nspdi is shown to help locate the failing state.
            MsgBox("Unexpected Error--PlotSPDbase Nspdi=" & Nspdi, MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました--PlotSPDbase Nspdi=" & Nspdi, MsgBoxStyle.OkOnly, AppName)
        End If
    End Sub
	''' <summary>
	''' Under Option Strict Off, the scales travel as late-bound Objects and are forwarded unchanged
	''' to the chosen drawing routine.
	''' </summary>
	Private Sub PlotPupildata(ByRef outq_ysca As Object, ByRef outq_xsca As Object)
		If FormOrPicFlag = 0 Then
			PlotPupilData_Form(outq_ysca, outq_xsca)
		Else 
            PlotPupilData_PicBox(outq_ysca, outq_xsca)
		End If 
	End Sub
	''' <summary>
	''' Points are positioned around as_xzero/as_yzero, which PlotSPDbase_Form stores. Column 2 of
	''' PupilMemory is x and column 1 is y, with y drawn upward.
	''' </summary>
	Private Sub PlotPupilData_Form(ByRef outq_ysca As Object, ByRef outq_xsca As Object)
		Dim I As Integer
		Dim V As String
		V = ""
		Dim SizX, SizY As Double
		Dim Fig1 As System.Drawing.Graphics
		Dim Font1 As System.Drawing.Font
		Dim Brush1 As System.Drawing.SolidBrush
		Dim SSS, T As Double
		Dim Moji As String
		Dim Item1 As System.Drawing.SizeF
		Item1 = New System.Drawing.SizeF
		Dim L1, L2 As Single
		Fig1 = Me.CreateGraphics()
		Font1 = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
		Brush1 = New SolidBrush(Color.Black)
		For I = 1 To Npupili(1)
			' A zero IPupilMemory entry is drawn as a dark green "0". Each point is mirrored left
			' and right. When RayObjYV is 0 (on-axis), it is also mirrored top and bottom, giving
			' four copies.
			If IPupilMemory(I) = 0 Then
				Dim myFont As System.Drawing.Font
				' A fresh 6-point font is created and disposed for every point.
				myFont = New System.Drawing.Font("ＭＳ 明朝", 6, System.Drawing.FontStyle.Regular)
				V = "0"
				Item1 = Fig1.MeasureString(V, myFont)
				SizX = Item1.Width
				SizY = Item1.Height
				L1 = as_xzero + PupilMemory(I, 2) * outq_xsca - (SizX * 0.5)
				L2 = as_yzero - PupilMemory(I, 1) * outq_ysca - (SizY * 0.5)
				Fig1.DrawString(V, myFont, Brushes.DarkGreen, L1, L2)
				L1 = as_xzero - PupilMemory(I, 2) * outq_xsca - (SizX * 0.5)
				L2 = as_yzero - PupilMemory(I, 1) * outq_ysca - (SizY * 0.5)
				Fig1.DrawString(V, myFont, Brushes.DarkGreen, L1, L2)
                If RayObjYV = 0 Then
                    L1 = as_xzero + PupilMemory(I, 2) * outq_xsca - (SizX * 0.5)
                    L2 = as_yzero + PupilMemory(I, 1) * outq_ysca - (SizY * 0.5)
                    Fig1.DrawString(V, myFont, Brushes.DarkGreen, L1, L2)
                    L1 = as_xzero - PupilMemory(I, 2) * outq_xsca - (SizX * 0.5)
                    L2 = as_yzero + PupilMemory(I, 1) * outq_ysca - (SizY * 0.5)
                    Fig1.DrawString(V, myFont, Brushes.DarkGreen, L1, L2)
                End If
				myFont.Dispose()
			Else 
				Dim myFont As System.Drawing.Font
				myFont = New System.Drawing.Font("ＭＳ 明朝", 6, System.Drawing.FontStyle.Regular)
				' This first choice only sets the glyph to measure, so it can be centred on the
				' point. The blocks below repeat the same test to pick the colour as well.
				If ASTOP = 0 Then
					V = "＋"
				ElseIf IPupilMemory(I) < 0 Then
					V = "V"
				ElseIf IPupilMemory(I) < ASTOP Then
					V = "×"
				ElseIf Not IPupilMemory(I) < ASTOP Then
					V = "＋"
				End If
				Item1 = Fig1.MeasureString(V, myFont)
				SizX = Item1.Width
				SizY = Item1.Height
				L1 = as_xzero + PupilMemory(I, 2) * outq_xsca - (SizX * 0.5)
				L2 = as_yzero - PupilMemory(I, 1) * outq_ysca - (SizY * 0.5)
                ' With ASTOP 0, every point gets a magenta "＋". Otherwise a negative entry gets a
                ' red "V", an entry below ASTOP gets a red "×", and the rest get a magenta "＋".
                ' For example, with ASTOP 5: -2 gives V, 3 gives ×, and 5 or 7 give ＋.
                If ASTOP = 0 Then
                    V = "＋"
                    Fig1.DrawString(V, myFont, Brushes.Magenta, L1, L2)
                ElseIf IPupilMemory(I) < 0 Then
                    V = "V"
                    Fig1.DrawString(V, myFont, Brushes.Red, L1, L2)
                ElseIf IPupilMemory(I) < ASTOP Then
                    V = "×"
                    Fig1.DrawString(V, myFont, Brushes.Red, L1, L2)
                ElseIf Not IPupilMemory(I) < ASTOP Then
                    V = "＋"
                    Fig1.DrawString(V, myFont, Brushes.Magenta, L1, L2)
                End If
				L1 = as_xzero - PupilMemory(I, 2) * outq_xsca - (SizX * 0.5)
				L2 = as_yzero - PupilMemory(I, 1) * outq_ysca - (SizY * 0.5)
                If ASTOP = 0 Then
                    V = "＋"
                    Fig1.DrawString(V, myFont, Brushes.Magenta, L1, L2)
                ElseIf IPupilMemory(I) < 0 Then
                    V = "V"
                    Fig1.DrawString(V, myFont, Brushes.Red, L1, L2)
                ElseIf IPupilMemory(I) < ASTOP Then
                    V = "×"
                    Fig1.DrawString(V, myFont, Brushes.Red, L1, L2)
                ElseIf Not IPupilMemory(I) < ASTOP Then
                    V = "＋"
                    Fig1.DrawString(V, myFont, Brushes.Magenta, L1, L2)
                End If
                ' As with the zero markers, the top-bottom mirror is drawn only for an on-axis
                ' object.
                If RayObjYV = 0 Then
                    L1 = as_xzero + PupilMemory(I, 2) * outq_xsca - (SizX * 0.5)
                    L2 = as_yzero + PupilMemory(I, 1) * outq_ysca - (SizY * 0.5)
                    If ASTOP = 0 Then
                        V = "＋"
                        Fig1.DrawString(V, myFont, Brushes.Magenta, L1, L2)
                    ElseIf IPupilMemory(I) < 0 Then
                        V = "V"
                        Fig1.DrawString(V, myFont, Brushes.Red, L1, L2)
                    ElseIf IPupilMemory(I) < ASTOP Then
                        V = "×"
                        Fig1.DrawString(V, myFont, Brushes.Red, L1, L2)
                    ElseIf Not IPupilMemory(I) < ASTOP Then
                        V = "＋"
                        Fig1.DrawString(V, myFont, Brushes.Magenta, L1, L2)
                    End If
                    L1 = as_xzero - PupilMemory(I, 2) * outq_xsca - (SizX * 0.5)
                    L2 = as_yzero + PupilMemory(I, 1) * outq_ysca - (SizY * 0.5)
                    If ASTOP = 0 Then
                        V = "＋"
                        Fig1.DrawString(V, myFont, Brushes.Magenta, L1, L2)
                    ElseIf IPupilMemory(I) < 0 Then
                        V = "V"
                        Fig1.DrawString(V, myFont, Brushes.Red, L1, L2)
                    ElseIf IPupilMemory(I) < ASTOP Then
                        V = "×"
                        Fig1.DrawString(V, myFont, Brushes.Red, L1, L2)
                    ElseIf Not IPupilMemory(I) < ASTOP Then
                        V = "＋"
                        Fig1.DrawString(V, myFont, Brushes.Magenta, L1, L2)
                    End If
                End If
				myFont.Dispose()
			End If 
		Next I
		Fig1.Dispose()
		Font1.Dispose()
		Brush1.Dispose()
	End Sub
	''ピックアップデータのプロット 
	Private Sub PlotSPDdata()
		' A FormOrPicFlag of 0 draws the spot data straight onto the form. Any other value uses
		' the picture-box routine.
		If FormOrPicFlag = 0 Then
			PlotSPDdata_Form()
		Else 
            PlotSPDdata_PicBox()
		End If 
	End Sub
End Class
