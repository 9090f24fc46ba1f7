' Draws the ray aberration fan report for each field onto the DrawU bitmap. PlotDYbase clears the
' image, sizes the panels from the control and NFanField, settles the vertical scale COMscaleV and
' draws the left DY axes with field labels. PlotDXbase then adds one-sided DX axes to their right,
' using the same Pic_width, Pic_height and COMscaleV. PlotDYdata and PlotDXdata mark valid rays
' (error code zero) with their wavelength number through the shared scale factors as_xsca and
' as_ysca. When a wavelength has at least three valid points, they pass them to AkimaPlot through
' the shared Xpltemp and Ypltemp buffers. Each field has its own horizontal strip of height
' Pic_height, with the strips stacked down from y=45.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports MIVIRO.Constants
Imports System.Math
Imports MIVIRO.ComFunctions
Imports MIVIRO.ConstantsDefine

Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Draws the DX axes for every field without clearing the bitmap. It reads Pic_width,
	''' Pic_height and COMscaleV as PlotDYbase leaves them, so it must run after that routine.
	''' </summary>
	Private Sub PlotDXbase()
		
		Dim i As Short
		Dim j As Short
		Dim k As Short
		Dim l As Short
		
		Dim scnflag As Short
		Dim jj As Double
		Dim kj As Double
		Dim txt2 As String
		Dim TextWidth As Double
		Dim TextHeight As Double
		Dim yupp As Double
		Dim ylow As Double
		Dim xmin As Double
		Dim xmax As Double
		Dim dely As Single
		
		
		If DrawU.Image Is Nothing Then DrawU.Image = New System.Drawing.Bitmap(DrawU.ClientRectangle.Width, DrawU.ClientRectangle.Height)
		Dim myGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(DrawU.Image)
		Dim myFont As New System.Drawing.Font("ＭＳ 明朝", 9, System.Drawing.FontStyle.Regular)
		Dim myBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
		Dim size As New System.Drawing.SizeF
		
		scnflag = 0
		
		'X方向の尺度を計算するためメリディオナル方向の最大値を得る
		as_xdmin = 0.0#
		as_xdmax = 1.0#
		' Because the range starts at zero, the search below can only widen it, and a set with no
		' valid ray leaves as_ydmax at 0.
		as_ydmin = 0.0#
		as_ydmax = 0.0#
		
		' Rays with a nonzero FanXErCode are skipped. The ElseIf is enough because, with the range
		' starting at zero, no single value can need to move both ends.
		For j = 1 To NFanField
			For k = 1 To Nwave
				For l = 1 To RayXNbrV
					If (FanXErCode(j, k, l) = 0) Then
						'使用できない光線を除く
						
						If (XFanDX(j, k, l) < as_ydmin) Then
							as_ydmin = XFanDX(j, k, l)
						ElseIf (XFanDX(j, k, l) > as_ydmax) Then 
							as_ydmax = XFanDX(j, k, l)
						End If
					End If
				Next 
			Next 
		Next 
		
		' Makes the range symmetric using the larger magnitude, e.g. min -0.03 and max 0.02 give
		' ±0.03. PlotDXdata subtracts this as_ydmax from its buffered values, while the axes
		' themselves are scaled by COMscaleV.
		If (System.Math.Abs(as_ydmin) >= System.Math.Abs(as_ydmax)) Then
			as_ydmax = System.Math.Abs(as_ydmin)
			as_ydmin =  - System.Math.Abs(as_ydmin)
		Else
			as_ydmax = System.Math.Abs(as_ydmax)
			as_ydmin =  - System.Math.Abs(as_ydmax)
		End If
		
		'X軸の描画倍率
		as_xsca = Pic_width * 0.5 / 1.0#
		
		'Y軸の描画倍率
		as_ysca = Pic_height * 0.38 / COMscaleV
		
		' With as_xsca = Pic_width/2, a relative ray coordinate of 1 reaches the end of the
		' half-width axis, and as_ysca maps COMscaleV to 0.38 of the strip height, the axis
		' extent.
		For i = 1 To NFanField
			'描画位置のY座標原点の決定
			as_xzero = 150.0# + Pic_width + 50
			' This panel starts 50 px right of the DY panel, which ends at 150 + Pic_width. Each
			' origin is the middle of its strip, e.g. Pic_height 200 gives y = 145, 345, 545.
			as_yzero = 45.0# + (i - 1) * Pic_height + Pic_height * 0.5
			
			'軸の描画
			yupp = as_yzero + Pic_height * 0.38
			' Screen y grows downward, so yupp is the lower end of the vertical axis and ylow the
			' upper end.
			ylow = as_yzero - Pic_height * 0.38
			xmin = as_xzero
			xmax = as_xzero + Pic_width * 0.5
			With mygraphics
				.DrawLine(pens.Black, CSng(as_xzero), CSng(yupp), CSng(as_xzero), CSng(ylow))
				
				Dim yind As Short
				Dim vert As Single
				Dim tyl As Single
				Dim tyu As Single
				' vert is negative and steps from yupp to ylow in ten intervals, so the 11 ticks
				' are each worth COMscaleV/5.
				vert = CSng(((ylow) - (yupp)) / 10.0#)
				dely = CSng((xmax - xmin) * 0.02)
				tyl = CSng(as_xzero - dely)
				tyu = CSng(as_xzero + dely)
				For yind = 1 To 11
					.DrawLine(Pens.Black, tyl, CSng(yupp + vert * (yind - 1)), tyu, CSng(yupp + vert * (yind - 1)))
				Next 
				
				.DrawLine(pens.Black, CSng(xmin), CSng(as_yzero), CSng(xmax), CSng(as_yzero))
				Dim xind As Short
				Dim hrz As Single
				Dim txl As Single
				Dim txu As Single
				' Five intervals give six ticks at relative coordinates 0, 0.2 and so on up to
				' 1.0.
				hrz = CSng((xmax - xmin) / 5.0#)
				dely = CSng((ylow - yupp) * 0.05)
				txl = CSng(as_yzero - dely)
				txu = CSng(as_yzero + dely)
				For xind = 1 To 6
					.DrawLine(pens.Black, CSng(xmin + hrz * (xind - 1)), txl, CSng(xmin + hrz * (xind - 1)), txu)
				Next 
				txt2 = "DX=" & VB6.Format(COMscaleV, "0.00000")
				size = .MeasureString(txt2, myFont)
				TextWidth = size.Width
				TextHeight = size.height
				'軸尺度表示
				If i = 1 Then
					' The scale label is drawn once, centred on the first field's vertical axis
					' just above its top end.
					jj = CSng(as_xzero - TextWidth * 0.5)
					kj = CSng(ylow - TextHeight)
					.DrawString(txt2, myFont, System.Drawing.Brushes.Black, CSng(jj), CSng(kj))
				End If
			End With
		Next 
			
			' The bitmap stays on DrawU after the Graphics is disposed, and Invalidate makes the
			' control repaint it.
			mygraphics.Dispose()
			myFont.Dispose()
			myBrush.Dispose()
			
			DrawU.Invalidate()
	End Sub
	
	''' <summary>
	''' Starts the report: it clears the bitmap, sets the panel size, fixes COMscaleV when it is
	''' zero, and draws the header, the DY axes and the per-field labels.
	''' </summary>
	Private Sub PlotDYbase()
		
		Dim i As Short
		Dim j As Short
		Dim k As Short
		Dim l As Short
		Dim Temp As Double
		Dim Temp2 As Double
		
		Dim scnflag As Short
		Dim txt2 As String
		Dim txt3 As String
		Dim yupp As Double
		Dim ylow As Double
		Dim xmin As Double
		Dim xmax As Double
		Dim dely As Single
		
		
		If DrawU.Image Is Nothing Then DrawU.Image = New System.Drawing.Bitmap(DrawU.ClientRectangle.Width, DrawU.ClientRectangle.Height)
		Dim myGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(DrawU.Image)
		Dim myFont As New System.Drawing.Font("ＭＳ 明朝", 8, System.Drawing.FontStyle.Regular)
		Dim myBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
		Dim size As New System.Drawing.SizeF
		
		scnflag = 0
		
		'描画エリアの定義
		Pic_width = ((DrawU.ClientRectangle.Width - 150) * 0.85) * 2 / 3 * 0.9
		' For example, client width 1000 gives (850·0.85)·2/3·0.9 = 433.5, and client height 670
		' with three fields gives Pic_height 200.
		Pic_height = (DrawU.ClientRectangle.Height - 70) / NFanField
		
		'このアプリケーション内では、以下2行はほとんど意味がない処理  v14.4
		as_xdmin = -1.0#
		as_xdmax = 1.0#
		' A nonzero COMscaleV is kept as given; only zero triggers a scale taken from the data.
		If COMscaleV = 0.0# Then
			'Y方向の尺度を計算するためメリディオナル方向の最大値を得る
			as_ydmin = 1000000000000000#
			' The ±1E15 sentinels let the first valid DY replace both ends. If no ray is valid,
			' they survive and the symmetric step below yields 1E15.
			as_ydmax =  - 1000000000000000#
			
			For j = 1 To NFanField
				For i = 1 To Nwave
					For k = 1 To RayYNbrV
						If (FanYErCode(j, i, k) = 0) Then
							'使用できない光線を除く
							
							If (YFanDY(j, i, k) < as_ydmin) Then
								as_ydmin = YFanDY(j, i, k)
							End If
							If (YFanDY(j, i, k) > as_ydmax) Then 
								as_ydmax = YFanDY(j, i, k)
							End If
						End If
					Next 
				Next 
			Next 
			
			' COMscaleV takes the larger magnitude, e.g. min -0.004 and max 0.006 give 0.006.
			If (System.Math.Abs(as_ydmin) >= System.Math.Abs(as_ydmax)) Then
				as_ydmax = System.Math.Abs(as_ydmin)
				as_ydmin =  - System.Math.Abs(as_ydmin)
			Else
				as_ydmax = System.Math.Abs(as_ydmax)
				as_ydmin =  - System.Math.Abs(as_ydmax)
			End If
			COMscaleV = as_ydmax
		End If
		' All-zero data would leave COMscaleV at zero, so 0.1 keeps the as_ysca division from
		' dividing by zero.
		If System.Math.Abs(COMscaleV) = 0.0# Then COMscaleV = 0.1
		
		'X軸の描画倍率
		as_xsca = Pic_width * 0.5 / 1.0#
		
		'Y軸の描画倍率
		as_ysca = Pic_height * 0.38 / COMscaleV
		' This is the only clear in these routines, so this routine must run before the other
		' three.
		mygraphics.Clear(System.Drawing.Color.White)
		
		
		'このレポートにおいても、PL面は表示する   14.4
		Dim TOKEN As String = Mid(LensHeadder, 1, 60)
		' Only the height of the first 60 characters of LensHeadder is used, as the line spacing
		' jYSS for the labels below.
		size = mygraphics.MeasureString(TOKEN, myFont)
		Dim jXSS As Double = size.Width
		Dim jYSS As Double = size.Height
		Dim xcc As Single = CSng(jYSS * 0.5)
		Dim ycc As Single = 0
		Dim transTOKEN As String
		If Language = "ENG" Then
			transTOKEN = "Image Position: "
		Else
			transTOKEN = "像面評価位置："
		End If
		' A negative Th(Msurf) already formats with its minus sign, so the plus is left out, e.g.
		' 10.000-0.500.
		If Th(Msurf) >= 0.0# Then
			transTOKEN = transTOKEN & "TH(" & Msurf - 1 & ")+TH(" & Msurf & ") = " & VB6.Format(Th(Msurf - 1), "0.000") & "+" & VB6.Format(Th(Msurf), "0.000") & vbCrLf
		Else
			transTOKEN = transTOKEN & "TH(" & Msurf - 1 & ")+TH(" & Msurf & ")=" & VB6.Format(Th(Msurf - 1), "0.000") & VB6.Format(Th(Msurf), "0.000") & vbCrLf
		End If
		
		size = mygraphics.MeasureString(transTOKEN, myFont)
		xcc = CSng(jYSS * 0.5)
		ycc = CSng(ycc + jYSS)
		mygraphics.DrawString(transTOKEN, myFont, System.Drawing.Brushes.Black, xcc, ycc)
		
		
		For i = 1 To NFanField
			'描画位置のY座標原点の決定
			as_xzero = 150.0# + Pic_width * 0.5
			' The DY panel is centred at 150 + Pic_width/2, so its horizontal axis spans relative
			' coordinates -1 to 1.
			as_yzero = 45.0# + (i - 1) * Pic_height + Pic_height * 0.5
			
			'軸の描画
			yupp = as_yzero + Pic_height * 0.38
			ylow = as_yzero - Pic_height * 0.38
			xmin = as_xzero - Pic_width * 0.5
			xmax = as_xzero + Pic_width * 0.5
			With mygraphics
				
				.DrawLine(pens.Black, CSng(as_xzero), CSng(yupp), CSng(as_xzero), CSng(ylow))
				
				Dim yind As Short
				Dim vert As Single
				Dim tyl As Single
				Dim tyu As Single
				vert = CSng(((ylow) - (yupp)) / 10.0#)
				' The tick half-length is 1% of an axis twice as wide as the DX one, so both
				' panels get ticks of 0.01·Pic_width.
				dely = CSng((xmax - xmin) * 0.01)
				tyl = CSng(as_xzero - dely)
				tyu = CSng(as_xzero + dely)
				For yind = 1 To 11
					.DrawLine(Pens.Black, tyl, CSng(yupp + vert * (yind - 1)), tyu, CSng(yupp + vert * (yind - 1)))
				Next 
				
				
				.DrawLine(pens.Black, CSng(xmin), CSng(as_yzero), CSng(xmax), CSng(as_yzero))
				Dim xind As Short
				Dim hrz As Single
				Dim txl As Single
				Dim txu As Single
				hrz = CSng((xmax - xmin) / 10.0#)
				dely = CSng((ylow - yupp) * 0.05)
				txl = CSng(as_yzero - dely)
				txu = CSng(as_yzero + dely)
				For xind = 1 To 11
					.DrawLine(pens.Black, CSng(xmin + hrz * (xind - 1)), txl, CSng(xmin + hrz * (xind - 1)), txu)
				Next 
				
				'視野に関するデータの描画
				'軸名表示
				txt2 = VB6.Format(FanObjYV(i), "0.000")
				' Scientific notation here depends on the magnitude of RayObjYV, not on this
				' field's value.
				If System.Math.Abs(RayObjYV) >= 100000.0# Then
					txt2 = VB6.Format(FanObjYV(i), "0.000E+00")
				End If
				
				Temp = FanChiefYheight(i)
				txt3 = VB6.Format(Temp, "0.000")
				If System.Math.Abs(Temp) >= 1000.0# Then
					txt3 = VB6.Format(Temp, "0.000E+00")
				End If
				
				xcc = 10.0#
				' Labels start two line heights above the strip's axis and stack downward at the
				' left margin.
				ycc = CSng(as_yzero - 2 * jYSS)
				'4.34 Field  を視野と体角比に分ける
				If (RayAiming = 1 And System.Math.Abs(Th(0)) >= 1.0E+08) Then 
					If Language = "ENG" Then
						txt2 = "Field= " & txt2
					Else
						txt2 = "半画角比=" & txt2
					End If
					.DrawString(txt2, myFont, System.Drawing.Brushes.Black, xcc, ycc)
					xcc = 10.0#
					ycc = CSng(ycc + jYSS)
					Temp2 = FanObjYV(i) * FANG
					' Zero prints as 0.000, while magnitudes of 1000 or more, or of 0.001 or less,
					' switch to E notation.
					If Temp2 = 0 Then 
						transTOKEN = VB6.Format(Temp2, "0.000")
					ElseIf (System.Math.Abs(Temp2) >= 1000.0# Or System.Math.Abs(Temp2) <= 0.001) Then 
						transTOKEN = VB6.Format(Temp2, "0.000E+00")
					Else
						transTOKEN = VB6.Format(Temp2, "0.000")
					End If
					If Language = "ENG" Then
						transTOKEN = "(" & transTOKEN & "deg)"
					Else
						transTOKEN = "(" & transTOKEN & "度)"
					End If
					
					.DrawString(transTOKEN, myFont, System.Drawing.Brushes.Black, xcc, ycc)
				Else
					If Language = "ENG" Then
						txt2 = "Field= " & txt2
					Else
						txt2 = "物体高比＝" & txt2
					End If
					.DrawString(txt2, myFont, System.Drawing.Brushes.Black, xcc, ycc)
					xcc = 10.0#
					ycc = CSng(ycc + jYSS * 0.8)
					' Here the ratio is scaled by SCY0 and shown in mm. When the magnitude of
					' Th(0) is at least 1E+08, the angle goes through the tangent instead, e.g.
					' 0.5 with FANG 20 gives atan(0.5·tan 20°) ≈ 10.3 deg rather than 10.
					Temp2 = FanObjYV(i) * SCY0
					If System.Math.Abs(Th(0)) >= 1.0E+08 Then 
						Temp2 = System.Math.Atan(FanObjYV(i) * System.Math.Tan(FANG / 180 * Pi))
						Temp2 = Temp2 * 180 / Pi
					End If
					If Temp2 = 0 Then 
						transTOKEN = VB6.Format(Temp2, "0.000")
					ElseIf (System.Math.Abs(Temp2) >= 1000.0# Or System.Math.Abs(Temp2) <= 0.001) Then 
						transTOKEN = VB6.Format(Temp2, "0.000E+00")
					Else
						transTOKEN = VB6.Format(Temp2, "0.000")
					End If
					If System.Math.Abs(Th(0)) < 1.0E+08 Then 
						transTOKEN = "(" & transTOKEN & "mm)"
					Else
						If Language = "ENG" Then
							transTOKEN = "(" & transTOKEN & "deg)"
						Else
							transTOKEN = "(" & transTOKEN & "度)"
						End If
					End If
					.DrawString(transTOKEN, myFont, System.Drawing.Brushes.Black, xcc, ycc)
					
				End If
				
				If Language = "ENG" Then
					txt2 = "Im Ht= " & txt3 & "mm"
				Else
					txt2 = "像高=" & txt3 & "mm"
				End If
				size = .MeasureString(txt2, myFont)
				jXSS = size.Width
				jYSS = size.height
				xcc = 10.0#
				ycc = CSng(ycc + jYSS * 0.8)
				.DrawString(txt2, myFont, System.Drawing.Brushes.Black, xcc, ycc)
				
				txt2 = "DY=" & VB6.Format(COMscaleV, "0.00000")
				size = .MeasureString(txt2, myFont)
				jXSS = size.Width
				jYSS = size.height
				'軸尺度表示
				If i = 1 Then
					xcc = CSng(as_xzero - jXSS * 0.5)
					ycc = CSng(ylow - jYSS)
					.DrawString(txt2, myFont, System.Drawing.Brushes.Black, xcc, ycc)
				End If
				
			End With
		Next 
			
			mygraphics.Dispose()
			myFont.Dispose()
			myBrush.Dispose()
			
			DrawU.Invalidate()
	End Sub
	
	''' <summary>
	''' Plots each valid DX value as its wavelength number, using the origins of PlotDXbase. Because
	''' y is subtracted from as_yzero, positive DX plots upward.
	''' </summary>
	Private Sub PlotDXdata()
		
		Dim i As Short
		Dim j As Short
		Dim k As Short
		Dim l As Short
		Dim m As Short
		
		Dim txt2 As String
		Dim TextWidth As Double
		Dim TextHeight As Double
		Dim xd As Double
		Dim yd As Double
		
		
		If DrawU.Image Is Nothing Then DrawU.Image = New System.Drawing.Bitmap(DrawU.ClientRectangle.Width, DrawU.ClientRectangle.Height)
		Dim myGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(DrawU.Image)
		Dim myFont As New System.Drawing.Font("ＭＳ 明朝", 8, System.Drawing.FontStyle.Regular)
		Dim myBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
		Dim size As New System.Drawing.SizeF
		
		
		For l = 1 To NFanField
			'描画位置のX,Y座標原点の決定
			as_xzero = 150.0# + Pic_width + 50
			as_yzero = 45.0# + (l - 1) * Pic_height + Pic_height * 0.5
			
			For j = 1 To Nwave
				m = 0
				For k = 1 To RayXNbrV
					' Rays are walked from the last index to the first, so the buffers hold only
					' valid entries, packed from index 1 in reverse ray order.
					If (FanXErCode(l, j, RayXNbrV - k + 1) = 0) Then
						'データが有効なものを拾い出す
						
						m = (m + 1)
						Xpltemp(m) = XFanXreL(RayXNbrV - k + 1)
						' The buffered value is shifted by PlotDXbase's as_ydmax, e.g. DX 0.01
						' with as_ydmax 0.03 stores -0.02; the marker below uses the unshifted
						' value.
						Ypltemp(m) = (XFanDX(l, j, RayXNbrV - k + 1) - as_ydmax)
						
						'各波長のビームスポットのプロット
						xd = as_xzero + XFanXreL(RayXNbrV - k + 1) * as_xsca
						yd = as_yzero - XFanDX(l, j, RayXNbrV - k + 1) * as_ysca
						
						Dim chr As String
						chr = j.ToString("0")
						size = mygraphics.MeasureString(chr, myFont)
						TextWidth = size.Width
						TextHeight = size.height
						Dim nX As Single
						Dim nY As Single
						' Each digit is centred on its point, but only wavelengths 1 to 5 have a
						' colour, so a higher index draws no marker.
						nX = CSng(xd - TextWidth * 0.5)
						nY = CSng(yd - TextHeight * 0.5)
						If j = 1 Then mygraphics.DrawString(chr, myFont, System.Drawing.Brushes.DarkGreen, nX, nY)
						If j = 2 Then mygraphics.DrawString(chr, myFont, System.Drawing.Brushes.Blue, nX, nY)
						If j = 3 Then mygraphics.DrawString(chr, myFont, System.Drawing.Brushes.Red, nX, nY)
						If j = 4 Then mygraphics.DrawString(chr, myFont, System.Drawing.Brushes.Cyan, nX, nY)
						If j = 5 Then mygraphics.DrawString(chr, myFont, System.Drawing.Brushes.Magenta, nX, nY)
						
						
					End If
				Next 
				
				' Xpltemp and Ypltemp are reused for every wavelength, so AkimaPlot must take
				' entries 1 to m before the next wavelength overwrites them.
				If m >= 3 Then
					Call AkimaPlot(j, 1, m)
				End If
			Next 
		Next 
			
			
			mygraphics.Dispose()
			myFont.Dispose()
			myBrush.Dispose()
			
			
			DrawU.Invalidate()
	End Sub
	
	''' <summary>
	''' Does the same marking as PlotDXdata on the DY panel, and also records in NcountDY how many
	''' valid rays each field and wavelength has.
	''' </summary>
	Private Sub PlotDYdata()
		
		Dim i As Short
		Dim j As Short
		Dim k As Short
		Dim l As Short
		Dim m As Short
		
		
		Dim scnflag As Short
		Dim jj As Double
		Dim kj As Double
		Dim txt2 As String
		Dim TextWidth As Double
		Dim TextHeight As Double
		Dim xd As Double
		Dim yd As Double
		
		
		If DrawU.Image Is Nothing Then DrawU.Image = New System.Drawing.Bitmap(DrawU.ClientRectangle.Width, DrawU.ClientRectangle.Height)
		Dim myGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(DrawU.Image)
		Dim myFont As New System.Drawing.Font("ＭＳ 明朝", 8, System.Drawing.FontStyle.Regular)
		Dim myBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
		Dim size As New System.Drawing.SizeF
		
		
		For l = 1 To NFanField
			'描画位置のX,Y座標原点の決定
			as_xzero = 150.0# + Pic_width * 0.5
			as_yzero = 45.0# + (l - 1) * Pic_height + Pic_height * 0.5
			
			For j = 1 To Nwave
				m = 0
				For k = 1 To RayYNbrV
					If (FanYErCode(l, j, RayYNbrV - k + 1) = 0) Then
						'データが有効なものを拾い出す
						
						m = (m + 1)
						' This is written only for valid rays, so a wavelength with none keeps
						' whatever count NcountDY held before.
						NcountDY(l, j) = m
						' X is shifted by as_xdmax, which PlotDYbase sets to 1, so relative
						' coordinates -1 to 1 become -2 to 0.
						Xpltemp(m) = YFanYreL(RayYNbrV - k + 1) - as_xdmax
						Ypltemp(m) = (YFanDY(l, j, RayYNbrV - k + 1) - as_ydmax)
						
						'各波長のビームスポットのプロット
						xd = as_xzero + YFanYreL(RayYNbrV - k + 1) * as_xsca
						yd = as_yzero - YFanDY(l, j, RayYNbrV - k + 1) * as_ysca
						
						Dim chr As String
						chr = j.ToString("0")
						size = mygraphics.MeasureString(chr, myFont)
						TextWidth = size.Width
						TextHeight = size.height
						Dim nX As Single
						Dim nY As Single
						nX = CSng(xd - TextWidth * 0.5)
						nY = CSng(yd - TextHeight * 0.5)
						If j = 1 Then mygraphics.DrawString(chr, myFont, System.Drawing.Brushes.DarkGreen, nX, nY)
						If j = 2 Then mygraphics.DrawString(chr, myFont, System.Drawing.Brushes.Blue, nX, nY)
						If j = 3 Then mygraphics.DrawString(chr, myFont, System.Drawing.Brushes.Red, nX, nY)
						If j = 4 Then mygraphics.DrawString(chr, myFont, System.Drawing.Brushes.Cyan, nX, nY)
						If j = 5 Then mygraphics.DrawString(chr, myFont, System.Drawing.Brushes.Magenta, nX, nY)
						
					End If
				Next 
				
				
				If m >= 3 Then
					Dim M1 As Short
					Dim m2 As Short
					' When GraphReportExeCount is positive, the as_ydmax shift is added back so
					' AkimaPlot receives raw DY, e.g. a stored -0.02 with as_ydmax 0.03 returns to
					' 0.01.
					If GraphReportExeCount > 0 Then
						'再計算後の場合はy値を元に戻す
						m2 = m
						For M1 = 1 To m2
							Ypltemp(M1) = Ypltemp(M1) + as_ydmax
						Next M1
					End If
					Call AkimaPlot(j, 1, m)
				End If
			Next 
		Next 
			
			
			mygraphics.Dispose()
			myFont.Dispose()
			myBrush.Dispose()
			
			
			DrawU.Invalidate()
	End Sub
	
End Class
