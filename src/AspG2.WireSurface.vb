' Renders a function of two variables as a shaded 3D surface onto the AspP picture's bitmap, then
' writes fit statistics and the function's range beside it. The surface is sampled on an MwireVt
' by NwireVt grid, each value comes from RevPoland.rpn_calc, and each grid point is rotated by two
' angles given in degrees and scaled into pixels using the shared DEFINI settings. Two passes walk
' the grid, first row by row and then column by column, each in a direction chosen from DEFINI
' view fields. DEFINI.Ydpmin and Ydpmax act as a per-pixel-column horizon, so a point is painted
' only when it extends that horizon. The legend is drawn before the surface, and the z range found
' while sampling feeds the labels drawn last.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class AspG2
	Inherits System.Windows.Forms.Form
	
	Private Sub Plot3DFP(ByRef inisolflag As Short, ByRef D3ColorFlagT As Short, ByRef D3ColorThickMt As Short, ByRef D3ColorThickNt As Object, ByRef MwireVt As Short, ByRef NwireVt As Short, ByRef xAlphat As Double, ByRef yBetat As Double)
		
		'*******************************************************************************
		'*　機能：AspP　に３次元解析曲面プロットを行う                                  *
		'*　入力：MwireVt:ｘ方向のマトリクス分割数                                      *
		'*      ：NwireVt:ｙ方向のマトリクス分割数                                      *
		'*      ：D3ColorFlagT: 1) Grey level  2) Color spectrum                       *
		'*　出力：なし                                                                 *
		'*******************************************************************************
		
		Dim zmax, zmin As Double
		Dim GreenM, RedM, BlueM As Integer
		Dim Curt_Xd, Curt_Zf As Double
		Dim sb_I As Short
		Dim xd, xb, xi, yj, zf, fd, ma, na As Double
		Dim SD_Msg As String
		Dim s As String
		s = ""
		
		' Graphics.FromImage needs an existing bitmap, so one sized to the client area is created
		' on first use; later calls draw over the previous image.
		If AspP.Image Is Nothing Then
			AspP.Image = New System.Drawing.Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
		End If
		
		Dim xp_i, yp_j As Short
		Dim xs, ys As Double
		Dim xph, yph As Short
		Dim xm1, xm2, xm3 As Integer
		Dim xn1, xn2, xn3 As Integer
		Dim sngZi As Double
		Dim MW1, NW1, xk, yk As Short
		Dim dxb, dxd, xav As Double
		Dim z1, z2, mk As Short
		Dim Prev_Xd, Prev_Zf, fontwidth, fontheight As Double
		Dim nx As Short
		
		Dim Cg As Graphics
		Dim Cfont As Font
		Dim SolidBrush1 As System.Drawing.SolidBrush
		Cg = Graphics.FromImage(AspP.Image)
		Cfont = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
		SolidBrush1 = New System.Drawing.SolidBrush(Color.Black)
		Dim strSize As New SizeF
		
		On Error GoTo picPlot_Error
		
		' The legend matches the GreySelect or ColorSelect mapping used below, so both branches
		' test the same flag.
		If D3ColorFlagT = 1 Then
			Call GreyHanrei()
		ElseIf D3ColorFlagT = 2 Then
			Call ColorHanrei()
		End If
		
		' The sign of each division count only switches its pass off, so the magnitude is taken
		' here for array sizes and steps.
		MW1 = System.Math.Abs(MwireVt)
		NW1 = System.Math.Abs(NwireVt)
		
		Dim PointX, PointY As Single
		Dim x1, y1, x2, y2 As Single
		
		Dim x_ij(,) As Single
		Dim z_ij(,) As Single
		Dim y_ij(,) As Single
		Dim px_ij(,) As Integer
		Dim py_ij(,) As Integer
		' Arrays are 0-based but the grid uses indices 1 to MW1 and 1 to NW1, so row and column 0
		' stay unused.
		ReDim x_ij(MW1, NW1)
		ReDim z_ij(MW1, NW1)
		ReDim y_ij(MW1, NW1)
		ReDim px_ij(MW1, NW1)
		ReDim py_ij(MW1, NW1)
		
		For xk = 1 To MW1
			For yk = 1 To NW1
				px_ij(xk, yk) = 0
				py_ij(xk, yk) = 0
			Next
		Next
		
		Dim FillBrush As System.Drawing.SolidBrush
		Dim Pen2 As Pen
		
		' An empty Then branch skips the row pass when its count is negative or its thickness is
		' zero.
		If MwireVt < 0 Or D3ColorThickMt = 0 Then
		Else
			' Each axis needs at least two divisions for a finite step; for example xb from 0 to
			' 10 with MW1 = 11 gives dxb = 1, so row 4 sits at xb = 3.
			dxb = (DEFINI.as_xbmax - DEFINI.as_xbmin) / (MW1 - 1)
			dxd = (DEFINI.as_xdmax - DEFINI.as_xdmin) / (NW1 - 1)
			
			' Degrees to radians, with pi taken as 3.14159.
			xav = 3.14159 / 180
			
			' Resets the floating horizon for pixel columns 1 to 1024: the max starts at 0 and the
			' min at the picture height, so the first point in any column passes both tests.
			For yk = 1 To 1024
				DEFINI.Ydpmax(yk) = 0
				DEFINI.Ydpmin(yk) = AspP.Height
			Next
			
			' When z_pye exceeds z_pys rows run from 1 up to MW1, otherwise from MW1 down to 1;
			' xm3 is the step, so xk - xm3 is always the row visited just before.
			xm1 = MW1
			xm2 = 1
			xm3 = -1
			If DEFINI.z_pye > DEFINI.z_pys Then
				xm1 = 1
				xm2 = MW1
				xm3 = 1
			End If
			
			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
			
			For xk = xm1 To xm2 Step xm3
				
				z1 = 0
				z2 = 0
				For yk = 1 To NW1
					'函数値の計算
					y_ij(xk, yk) = DEFINI.as_xbmin + dxb * (xk - 1)
					' The row index picks xb and the column index picks xd; they are kept in y_ij
					' and x_ij, which is how the projection below treats them.
					xb = y_ij(xk, yk)
					x_ij(xk, yk) = DEFINI.as_xdmin + dxd * (yk - 1)
					xd = x_ij(xk, yk)
					
					' Only modes 1 and 2 evaluate the function; any other flag leaves z at 0.
					If inisolflag = 1 Then
						z_ij(xk, yk) = RevPoland.rpn_calc(xd, xb, 1)
					ElseIf inisolflag = 2 Then
						z_ij(xk, yk) = RevPoland.rpn_calc(xd, xb, 2)
					End If
					
					'リバースポーランドのエラーだけをチェックする。
					If RevPoland.Rpol_Error <> 0 Then
						System.Windows.Forms.Cursor.Current = Cursors.Default
						Cg.Dispose()
						Cfont.Dispose()
						SolidBrush1.Dispose()
						Exit Sub
					End If
					
					' The first visited point seeds zmin and zmax, so the labels show the range of
					' the sampled grid.
					If xk = xm1 And yk = 1 Then
						zmax = z_ij(xk, yk)
						zmin = z_ij(xk, yk)
					Else
						If zmin > z_ij(xk, yk) Then
							zmin = z_ij(xk, yk)
						End If
						If zmax < z_ij(xk, yk) Then
							zmax = z_ij(xk, yk)
						End If
					End If
					
					'============================================
					'■解曲面の色決定
					'============================================
					If (xk <> xm1) And (yk <> 1) Then
						' Each cell is coloured by the mean of the current z and its diagonal
						' neighbour in the previous row, scaled over as_ydmin to as_ydmax; for
						' example z values 2 and 4 give 3. The first row and column have no such
						' neighbour and keep the last colour.
						If D3ColorFlagT = 1 Then
							sngZi = (z_ij(xk, yk) + z_ij(xk - xm3, yk - 1)) * 0.5
							Call GreySelect(sngZi, DEFINI.as_ydmin, DEFINI.as_ydmax, RedM, GreenM, BlueM)
						ElseIf D3ColorFlagT >= 2 Then
							sngZi = (z_ij(xk, yk) + z_ij(xk - xm3, yk - 1)) * 0.5
							Call ColorSelect(sngZi, DEFINI.as_ydmin, DEFINI.as_ydmax, RedM, GreenM, BlueM)
						End If
					End If
					
					'u_i,j = xd_i cosθ + Yi, j *sinθy
					'v_i,j = Zi, j cos θx - (-xdi * sin θy + yj, j * cosθy) * sinθx
					xs = x_ij(xk, yk) * System.Math.Cos(yBetat * xav) + y_ij(xk, yk) * System.Math.Sin(yBetat * xav)
					' With both angles 0 this reduces to xs = x and ys = z, a straight side view;
					' with xAlphat = 90 and yBetat = 0 it gives ys = -y.
					ys = z_ij(xk, yk) * System.Math.Cos(xAlphat * xav) - (-x_ij(xk, yk) * System.Math.Sin(yBetat * xav) + y_ij(xk, yk) * System.Math.Cos(yBetat * xav)) * System.Math.Sin(xAlphat * xav)
					
					' World units become pixels around the as_xzero, as_yzero origin, with y
					' subtracted because screen y grows downward.
					xs = DEFINI.as_xzero + (xs - DEFINI.xpmin) * DEFINI.as_xpsca
					ys = DEFINI.as_yzero - (ys - DEFINI.ypmin) * DEFINI.as_ypsca
					
					' CShort rounds to the nearest whole pixel; a value outside the Short range
					' raises an overflow, which On Error sends to picPlot_Error.
					xph = CShort(xs)
					yph = CShort(ys)
					
					mk = z1 - z2
					If yk = 1 Then
						z2 = 1
						Prev_Xd = xph
						Prev_Zf = yph
					Else
						z2 = z1
						Prev_Xd = Curt_Xd
						Prev_Zf = Curt_Zf
					End If
					Curt_Xd = xph
					Curt_Zf = yph
					z1 = yk
					
					xp_i = CShort(NW1 * xs / (DEFINI.as_xzero + (DEFINI.xpmax - DEFINI.xpmin) * DEFINI.as_xpsca))
					yp_j = CShort(MW1 * ys / (DEFINI.as_yzero + (DEFINI.ypmax - DEFINI.ypmin) * DEFINI.as_ypsca))
					
					' A point is painted only when it rises above the highest point already drawn
					' in its pixel column; the matching test below handles points that drop below
					' the lowest.
					If yph < DEFINI.Ydpmin(xph) Then
						DEFINI.Ydpmin(xph) = yph
						If xk = xm1 Then
						ElseIf (xk <> xm1) And (yk <> 1) Then
							' The cell is filled as the axis-aligned box between the diagonal
							' neighbour's stored pixel and the current one; for example (100, 50)
							' and (108, 44) give a box at (100, 44) of size 8 by 6.
							x1 = px_ij(xk - xm3, yk - 1)
							y1 = py_ij(xk - xm3, yk - 1)
							If Curt_Xd < x1 Then
								x1 = CSng(Curt_Xd)
							End If
							If Curt_Zf < y1 Then
								y1 = CSng(Curt_Zf)
							End If
							x2 = CSng(System.Math.Abs(Curt_Xd - px_ij(xk - xm3, yk - 1)))
							y2 = CSng(System.Math.Abs(Curt_Zf - py_ij(xk - xm3, yk - 1)))
							FillBrush = New System.Drawing.SolidBrush(Color.FromArgb(255, RedM, GreenM, BlueM))
							Cg.FillRectangle(FillBrush, x1, y1, x2, y2)
							FillBrush.Dispose()
						End If
					End If
					
					If yph > DEFINI.Ydpmax(xph) Then
						DEFINI.Ydpmax(xph) = yph
						If xk = xm1 Then
						ElseIf (xk <> xm1) And (yk <> 1) Then
							x1 = px_ij(xk - xm3, yk - 1)
							y1 = py_ij(xk - xm3, yk - 1)
							If Curt_Xd < x1 Then
								x1 = CSng(Curt_Xd)
							End If
							If Curt_Zf < y1 Then
								y1 = CSng(Curt_Zf)
							End If
							x2 = CSng(System.Math.Abs(Curt_Xd - px_ij(xk - xm3, yk - 1)))
							y2 = CSng(System.Math.Abs(Curt_Zf - py_ij(xk - xm3, yk - 1)))
							FillBrush = New System.Drawing.SolidBrush(Color.FromArgb(255, RedM, GreenM, BlueM))
							Cg.FillRectangle(FillBrush, x1, y1, x2, y2)
							FillBrush.Dispose()
						End If
					End If
					
					' Stored pixels are read as the diagonal corner when the next row is visited.
					px_ij(xk, yk) = xph
					py_ij(xk, yk) = yph
				Next
			Next
		End If
		
		' The column pass repeats the same sampling with the loops swapped, so hidden-surface
		' testing runs along the other grid direction.
		If NwireVt < 0 Or D3ColorThickNt = 0 Then
		Else
			dxb = (DEFINI.as_xbmax - DEFINI.as_xbmin) / (MW1 - 1)
			dxd = (DEFINI.as_xdmax - DEFINI.as_xdmin) / (NW1 - 1)
			
			xav = 3.14159 / 180
			
			For yk = 1 To 1024
				DEFINI.Ydpmax(yk) = 0
				' This pass seeds the lower horizon with the form's height instead of the
				' picture's.
				DEFINI.Ydpmin(yk) = Me.Height
			Next
			
			xn1 = NW1
			xn2 = 1
			xn3 = -1
			' As in the row pass, x_pye against x_pys picks the column order, and yk - xn3 is the
			' column visited just before.
			If DEFINI.x_pye > DEFINI.x_pys Then
				xn1 = 1
				xn2 = NW1
				xn3 = 1
			End If
			
			For yk = xn1 To xn2 Step xn3
				
				z1 = 0
				z2 = 0
				For xk = 1 To MW1
					'函数値の計算
					x_ij(xk, yk) = DEFINI.as_xdmin + dxd * (yk - 1)
					xd = x_ij(xk, yk)
					y_ij(xk, yk) = DEFINI.as_xbmin + dxb * (xk - 1)
					xb = y_ij(xk, yk)
					
					If inisolflag = 1 Then
						z_ij(xk, yk) = RevPoland.rpn_calc(xd, xb, 1)
					ElseIf inisolflag = 2 Then
						z_ij(xk, yk) = RevPoland.rpn_calc(xd, xb, 2)
					End If
					
					'リバースポーランドのエラーだけをチェックする。
					If RevPoland.Rpol_Error <> 0 Then
						Cg.Dispose()
						Cfont.Dispose()
						SolidBrush1.Dispose()
						Exit Sub
					End If
					
					' zmin and zmax carry over from the first pass. If that pass was skipped, the
					' first point in walk order seeds them here.
					If yk = xn1 And xk = 1 Then
						If MwireVt < 0 Or D3ColorThickMt = 0 Then
							zmax = z_ij(xk, yk)
							zmin = z_ij(xk, yk)
						End If
					Else
						If zmin > z_ij(xk, yk) Then
							zmin = z_ij(xk, yk)
						End If
						If zmax < z_ij(xk, yk) Then
							zmax = z_ij(xk, yk)
						End If
					End If
					
					'============================================
					'■解曲面の色決定
					'============================================
					If (yk <> xn1) And (xk <> 1) Then
						If D3ColorFlagT = 1 Then
							' The diagonal neighbour here is the previous row in the previous
							' column.
							sngZi = (z_ij(xk, yk) + z_ij(xk - 1, yk - xn3)) * 0.5
							Call GreySelect(sngZi, DEFINI.as_ydmin, DEFINI.as_ydmax, RedM, GreenM, BlueM)
						ElseIf D3ColorFlagT >= 2 Then
							sngZi = (z_ij(xk, yk) + z_ij(xk - 1, yk - xn3)) * 0.5
							Call ColorSelect(sngZi, DEFINI.as_ydmin, DEFINI.as_ydmax, RedM, GreenM, BlueM)
						End If
					End If
					
					xs = x_ij(xk, yk) * System.Math.Cos(yBetat * xav) + y_ij(xk, yk) * System.Math.Sin(yBetat * xav)
					ys = z_ij(xk, yk) * System.Math.Cos(xAlphat * xav) - (-x_ij(xk, yk) * System.Math.Sin(yBetat * xav) + y_ij(xk, yk) * System.Math.Cos(yBetat * xav)) * System.Math.Sin(xAlphat * xav)
					
					xs = DEFINI.as_xzero + (xs - DEFINI.xpmin) * DEFINI.as_xpsca
					ys = DEFINI.as_yzero - (ys - DEFINI.ypmin) * DEFINI.as_ypsca
					
					xph = CShort(xs)
					yph = CShort(ys)
					
					mk = z1 - z2
					If xk = 1 Then
						z2 = 1
						Prev_Xd = xph
						Prev_Zf = yph
					Else
						z2 = z1
						Prev_Xd = Curt_Xd
						Prev_Zf = Curt_Zf
					End If
					z1 = yk
					Curt_Xd = xph
					Curt_Zf = yph
					
					xp_i = CShort(NW1 * xs / (DEFINI.as_xzero + (DEFINI.xpmax - DEFINI.xpmin) * DEFINI.as_xpsca))
					yp_j = CShort(MW1 * ys / (DEFINI.as_yzero + (DEFINI.ypmax - DEFINI.ypmin) * DEFINI.as_ypsca))
					
					If yph < DEFINI.Ydpmin(xph) Then
						DEFINI.Ydpmin(xph) = yph
						' In the first visited column a line segment of width D3ColorThickNt joins
						' consecutive points instead of a filled box; Prev equals Curt at xk = 1,
						' so that point draws a zero-length segment.
						If yk = xn1 Then
							x1 = CSng(Prev_Xd)
							y1 = CSng(Prev_Zf)
							x2 = CSng(Curt_Xd)
							y2 = CSng(Curt_Zf)
							Pen2 = New Pen(Color.FromArgb(255, RedM, GreenM, BlueM), CSng(D3ColorThickNt))
							Cg.DrawLine(Pen2, x1, y1, x2, y2)
							Pen2.Dispose()
						ElseIf (xk <> 1) And (yk <> xn1) Then
							x1 = px_ij(xk - 1, yk - xn3)
							y1 = py_ij(xk - 1, yk - xn3)
							If Curt_Xd < x1 Then
								x1 = CSng(Curt_Xd)
							End If
							If Curt_Zf < y1 Then
								y1 = CSng(Curt_Zf)
							End If
							x2 = CSng(System.Math.Abs(Curt_Xd - px_ij(xk - 1, yk - xn3)))
							y2 = CSng(System.Math.Abs(Curt_Zf - py_ij(xk - 1, yk - xn3)))
							FillBrush = New System.Drawing.SolidBrush(Color.FromArgb(255, RedM, GreenM, BlueM))
							Cg.FillRectangle(FillBrush, x1, y1, x2, y2)
							FillBrush.Dispose()
						End If
					End If
					
					If yph > DEFINI.Ydpmax(xph) Then
						DEFINI.Ydpmax(xph) = yph
						If yk = xn1 Then
							x1 = CSng(Prev_Xd)
							y1 = CSng(Prev_Zf)
							x2 = CSng(Curt_Xd)
							y2 = CSng(Curt_Zf)
							Pen2 = New Pen(Color.FromArgb(255, RedM, GreenM, BlueM), CSng(D3ColorThickNt))
							Cg.DrawLine(Pen2, x1, y1, x2, y2)
							Pen2.Dispose()
						ElseIf (xk <> 1) And (yk <> xn1) Then
							x1 = px_ij(xk - 1, yk - xn3)
							y1 = py_ij(xk - 1, yk - xn3)
							If Curt_Xd < x1 Then
								x1 = CSng(Curt_Xd)
							End If
							If Curt_Zf < y1 Then
								y1 = CSng(Curt_Zf)
							End If
							x2 = CSng(System.Math.Abs(Curt_Xd - px_ij(xk - 1, yk - xn3)))
							y2 = CSng(System.Math.Abs(Curt_Zf - py_ij(xk - 1, yk - xn3)))
							FillBrush = New System.Drawing.SolidBrush(Color.FromArgb(255, RedM, GreenM, BlueM))
							Cg.FillRectangle(FillBrush, x1, y1, x2, y2)
							FillBrush.Dispose()
						End If
					End If
					
					px_ij(xk, yk) = xph
					py_ij(xk, yk) = yph
				Next
			Next
		End If
		
		System.Windows.Forms.Cursor.Current = Cursors.Default
		
		If inisolflag = 1 Then
			' The @ mask right-aligns the number in an 11-character field, padding short text with
			' spaces on the left.
			SD_Msg = VB6.Format(RevPoland.RmsIni, "0.00000E+00")
			SD_Msg = VB6.Format(SD_Msg, "@@@@@@@@@@@")
			SD_Msg = "初期RMS(f値－測定値)=" & SD_Msg
			
			strSize = Cg.MeasureString(SD_Msg, Cfont)
			fontwidth = strSize.Width
			fontheight = strSize.Height
			PointX = CSng(fontheight * 0.5)
			' Label rows are placed at n + 0.1 text heights from the top, so this line sits in row
			' 5 at the left edge.
			PointY = CSng(fontheight * 0.1 + fontheight * 5)
			
			Cg.DrawString(SD_Msg, Cfont, Brushes.Red, PointX, PointY)
			
		ElseIf inisolflag = 2 Then
			ma = 0
			' Solution RMS over the data range: the square root of the mean squared residual;
			' residuals 1 and -3 give sqrt((1 + 9) / 2) ≈ 2.236. An empty range makes nx zero and
			' the result NaN.
			For sb_I = DEFINI.AspStepSV To DEFINI.AspStepEV
				xi = DEFINI.Xdata(sb_I)
				yj = DEFINI.Xdatb(sb_I)
				
				zf = RevPoland.rpn_calc(xi, yj, 2)
				
				fd = DEFINI.Ydata(sb_I)
				ma = ma + (zf - fd) ^ 2
			Next sb_I
			
			nx = DEFINI.AspStepEV - DEFINI.AspStepSV + 1
			ma = System.Math.Sqrt(ma / nx)
			
			' The value is kept in RevPoland.RmsSol so it can be compared with RmsIni.
			RevPoland.RmsSol = ma
			
			SD_Msg = VB6.Format(ma, "0.00000E+00")
			SD_Msg = VB6.Format(SD_Msg, "@@@@@@@@@@@")
			SD_Msg = "解RMS(f値－測定値)=" & SD_Msg
			
			na = 0
			' The ratio to the initial RMS is appended only when RmsIni is nonzero; 2.236 against
			' 4.472 shows as 5.000E-01.
			If RevPoland.RmsIni <> 0 Then
				na = RevPoland.RmsSol / RevPoland.RmsIni
				s = VB6.Format(na, "0.000E+00")
				s = VB6.Format(s, "@@@@@@@@@")
				s = " (初期値比" & s & ")"
			End If
			SD_Msg = SD_Msg & s
			
			strSize = Cg.MeasureString(SD_Msg, Cfont)
			fontwidth = strSize.Width
			fontheight = strSize.Height
			PointX = CSng(fontheight * 0.5)
			PointY = CSng(fontheight * 0.1 + fontheight * 5)
			
			Cg.DrawString(SD_Msg, Cfont, Brushes.Green, PointX, PointY)
		End If
		
		SD_Msg = VB6.Format(zmax, "0.000E+00")
		SD_Msg = VB6.Format(SD_Msg, "@@@@@@@@@")
		SD_Msg = "関数最大値=" & SD_Msg
		
		strSize = Cg.MeasureString(SD_Msg, Cfont)
		fontwidth = strSize.Width
		fontheight = strSize.Height
		' Right-aligned: the text ends one text height in from the picture's right edge, in row 3,
		' with the minimum in row 4 below.
		PointX = CSng(AspP.Width - fontwidth - fontheight)
		PointY = CSng(fontheight * 0.1 + fontheight * 3)
		
		If inisolflag = 1 Then
			Cg.DrawString(SD_Msg, Cfont, Brushes.Red, PointX, PointY)
		ElseIf inisolflag = 2 Then
			Cg.DrawString(SD_Msg, Cfont, Brushes.DarkGreen, PointX, PointY)
		End If
		
		SD_Msg = VB6.Format(zmin, "0.000E+00")
		SD_Msg = VB6.Format(SD_Msg, "@@@@@@@@@")
		SD_Msg = "関数最小値=" & SD_Msg
		
		strSize = Cg.MeasureString(SD_Msg, Cfont)
		fontwidth = strSize.Width
		fontheight = strSize.Height
		PointX = CSng(AspP.Width - fontwidth - fontheight)
		PointY = CSng(fontheight * 0.1 + fontheight * 4)
		
		If inisolflag = 1 Then
			Cg.DrawString(SD_Msg, Cfont, Brushes.Red, PointX, PointY)
		ElseIf inisolflag = 2 Then
			Cg.DrawString(SD_Msg, Cfont, Brushes.Green, PointX, PointY)
		End If
		
		' Invalidate makes AspP repaint so the drawing on its image appears on screen.
		Cg.Dispose()
		Cfont.Dispose()
		SolidBrush1.Dispose()
		AspP.Invalidate()
		Exit Sub
		
		'==============================================================================
		'◆ＥＲＲＯＲ　ＨＡＮＤＬＩＮＧ
		'==============================================================================
picPlot_Error: 
		' On a runtime error the cursor is restored and file number 9 is closed.
		If Err.Number <> 0 Then
			'エラー時の処理です。
			System.Windows.Forms.Cursor.Current = Cursors.Default
			FileClose(9)
			System.Windows.Forms.Cursor.Current = Cursors.Default
		Else
			Cg.Dispose()
			AspP.Invalidate()
		End If
	End Sub
End Class
