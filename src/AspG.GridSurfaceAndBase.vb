' Draws a function surface as a wireframe in perspective onto the AspP picture, and sets the plot
' title, origin and data ranges that such plots use. Plot3DFP2 fills three grid arrays with the
' two base coordinates and the height, taking them from an evaluated expression or from
' SplineGrid.txt. It projects each point through two rotation angles and draws grid lines row by
' row, then column by column. Hidden parts are dropped with per-column upper and lower horizon
' arrays held in DEFINI. PlotBase and PlotBase2 are expected to run first, since they set the
' ranges, and PlotBase2 also sets OPD3DScale.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class AspG
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Runs an M pass, then an N pass, over one shared grid, keeping the running height maximum
	''' (bo) and minimum (bp) across both passes for the labels drawn at the end; either pass is
	''' skipped when its wire count is negative or its line thickness is zero.
	''' </summary>
	Private Sub Plot3DFP2(ByRef inisolflag As Short, ByRef D3ColorFlagT As Short, ByRef D3ColorThickMt As Short, ByRef D3ColorThickNt As Short, ByRef MwireVt As Short, ByRef NwireVt As Short, ByRef xAlphat As Double, ByRef yBetat As Double)
		Dim i, j As Double
		Dim m As Double
		Dim n As Double
		Dim s As Double
		Dim bo, bp As Double
		Dim bq, br, bs As Integer
		Dim o As String
		Dim t, t0, t1 As Short
		Dim p0, px, p1, p2, pn, pd As Short
		Dim tstart, tend, tinc As Integer
		Dim pstart, pend, pinc As Integer
		Dim t2, s2, rad As Double
		Dim nbuf As Short
		Dim fname As String
		Dim hd As String
		Dim ad, ae As Short
		Dim b0, b1 As Double
		Dim Ixd_het, Iyp_het As Short
		Dim Ixp, Iyp As Double
		Dim Ixpix, Iypix As Short
		Dim p_x, p_y As Single
		Dim t_x As Single
		Dim t_y As Single
		Dim v, w As Double
		Dim at As System.Drawing.Graphics
		Dim ah As System.Drawing.Font
		Dim ax As System.Drawing.SolidBrush
		Dim aw As System.Drawing.SizeF
		Dim eb, fb As Single
		Dim cd, ce As Double
		Dim XYD(,) As Double
		Dim Xpd(,) As Double
		Dim Zpd(,) As Double

		' Options 2 and 4 draw their lens plot first and also suppress the max/min labels at the
		' end of this routine.
		If (ComAnalysis.AspgControlOption = 2 Or ComAnalysis.AspgControlOption = 4) Then
			Call AddPlotForLensOption1(AspP)
		End If

		' These receive file fields that are read only to keep the input position and are then
		' ignored.
		Dim A1 As New Object 'デバッグ用
		Dim A2 As New Object
		Dim A3 As New Object
		' A new bitmap is made only when none exists, so otherwise the grid is drawn over whatever
		' the picture already holds.
		If AspP.Image Is Nothing Then
			AspP.Image = New System.Drawing.Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
		End If
		at = System.Drawing.Graphics.FromImage(AspP.Image)

		ah = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
		ax = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
		aw = New System.Drawing.SizeF

		' set variables
		On Error GoTo ErrorHandler1

		'ダイアログで設定された初期値のWordループ制御の設定
		'W1:MWord  2:NWord  4:Spline(MWord) 5:Spline(NWord) 
		If (inisolflag = 1) Then                    'MWord Scanの設定
		ElseIf (inisolflag = 2) Then                'NWord Scanの設定
		ElseIf (inisolflag = 4) Then                'Spline Scanの設定

		Else
		End If

		' clear the array chain vector
		If D3ColorFlagT = 1 Then
			' The legend is drawn only when the flag is exactly 1, while per-point coloring below
			' runs for any nonzero flag.
			Call ColorHanrei()
		End If

		' intialize arrays
		t1 = Math.Abs(MwireVt)
		p1 = Math.Abs(NwireVt)
		' Upper bounds are t1 and p1 on zero-based arrays; the loops use indices 1..t1 and 1..p1
		' and leave index 0 unused.
		ReDim XYD(t1, p1)
		ReDim Zpd(t1, p1)
		ReDim Xpd(t1, p1)

		ReDim XYD(t1, p1)
		ReDim Zpd(t1, p1)
		ReDim Xpd(t1, p1)

		If (DEFINI.AspPlotFlag = 4) Then
			fname = DEFINI.SavePath & "\SplineGrid.txt"
			' Layout: a header line, the two grid counts, the rest of that line, then per point
			' the d-axis value, b-axis value, height and two ignored fields.
			FileOpen(9, fname, OpenMode.Input)
			hd = LineInput(9)
			Input(9, ad)
			Input(9, ae)
			A2 = LineInput(9)
			For t = 0 To ad - 1
				For p0 = 0 To ae - 1
					Input(9, n)
					Input(9, i)
					Input(9, m)
					Input(9, A1)                        'Mword
					Input(9, A3)                        'Nword
					' Stored from index 1, so ad and ae must not exceed t1 and p1.
					Xpd(t + 1, p0 + 1) = i
					XYD(t + 1, p0 + 1) = n
					Zpd(t + 1, p0 + 1) = m
				Next
			Next
			FileClose(9)
		End If


		'Mscanグリッド計算*****************************************************
		If (MwireVt < 0) Or (D3ColorThickMt = 0) Then

		Else

			' Example: xbmin −1, xbmax 1, t1 5 gives t2 0.5, so rows sit at −1, −0.5, 0, 0.5, 1; a
			' single wire (t1 1) divides by zero.
			t2 = (DEFINI.as_xbmax - DEFINI.as_xbmin) / (t1 - 1)
			s2 = (DEFINI.as_xdmax - DEFINI.as_xdmin) / (p1 - 1)
			rad = 3.14159 / 180
			nbuf = 1024

			' intialize Ymin to picture low limit to start 

			For px = 1 To nbuf
				' Floating horizon reset: each of the 1024 pixel columns starts with nothing drawn
				' above or below.
				DEFINI.Ydpmax(px) = 0
				DEFINI.Ydpmin(px) = AspP.Height
			Next

			' grid iteration continues here
			' loop on t first
			tstart = t1

			tend = 1
			tinc = -1
			' Picks the row order; rows drawn first claim the horizon, and later rows show only
			' where they rise above or fall below it.
			If (DEFINI.z_pye > DEFINI.z_pys) Then
				tstart = 1
				tend = t1
				tinc = 1

			End If

			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

			' ######################launch t-loop######################

			For t0 = tstart To tend Step tinc
				'********************************************************************************
				If (DEFINI.AspPlotFlag = 1 Or DEFINI.AspPlotFlag = 2) Then      'MWord or Spline をチェック
					' Only column 1 of Xpd gets the row coordinate, and the projection below reads
					' Xpd(t0, 1); for other plot flags the arrays, s and j keep the values they
					' already hold.
					Xpd(t0, 1) = DEFINI.as_xbmin + t2 * (t0 - 1)
					s = Xpd(t0, 1)
				End If

				p2 = 0
				pn = 0

				' ++++++++++++++++++++launch L-loop++++++++++++++++++++
				For px = 1 To p1

					If (DEFINI.AspPlotFlag = 1 Or DEFINI.AspPlotFlag = 2) Then
						XYD(t0, px) = DEFINI.as_xdmin + s2 * (px - 1)
						j = XYD(t0, px)
					End If

					' evauate Poland string for Z

					' calculate Z from Poland string
					Rpol_Error = 0
					' Heights come from rpn_calc only for inisolflag 1 or 2; otherwise Zpd keeps
					' its existing values, such as those read from the file.
					If (inisolflag = 1) Then
						Zpd(t0, px) = rpn_calc(j, s, 1)
					ElseIf (inisolflag = 2) Then
						Zpd(t0, px) = rpn_calc(j, s, 2)
					Else
					End If


					' An evaluation error stops the whole plot at once, before the labels are
					' drawn.
					If (Rpol_Error <> 0) Then
						System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
						at.Dispose() : ah.Dispose() : ax.Dispose()
						Exit Sub
					End If

					' find the extremes in Zpd for scaling height
					If (t0 = tstart) And (px = 1) Then
						' The first point of the pass seeds both extremes.
						bo = Zpd(t0, px)
						bp = Zpd(t0, px)
					Else
						If (bp > Zpd(t0, px)) Then
							bp = Zpd(t0, px)
						End If
						If (bo < Zpd(t0, px)) Then
							bo = Zpd(t0, px)
						End If

					End If

					'カラーイ場*********************************************************************************************
					If (D3ColorFlagT <> 0) Then
						' ColorSelect places the height within as_ydmin..as_ydmax and returns the
						' red, green and blue used by the pen; with coloring off these stay 0,
						' giving black.
						Call ColorSelect(Zpd(t0, px), DEFINI.as_ydmin, DEFINI.as_ydmax, br, bq, bs)
					End If

					' scale x and y
					b0 = XYD(t0, px) * Math.Cos(yBetat * rad) + Xpd(t0, 1) * Math.Sin(yBetat * rad)
					b1 = Zpd(t0, px) * Math.Cos(xAlphat * rad) - (-XYD(t0, px) * Math.Sin(yBetat * rad) + Xpd(t0, 1) * Math.Cos(yBetat * rad)) * Math.Sin(xAlphat * rad)

					' Maps to pixels; the vertical term is subtracted because screen y grows
					' downward, and it is multiplied by OPD3DScale.
					b0 = DEFINI.as_xzero + (b0 - DEFINI.xpmin) * DEFINI.as_xpsca + DEFINI.as_xzero_move
					b1 = DEFINI.as_yzero - (b1 - DEFINI.ypmin) * DEFINI.as_ypsca * OPD3DScale + DEFINI.as_yzero_move
					' CShort rounds to the nearest whole number; Ixd_het then indexes the horizon
					' arrays, which were reset only for columns 1..1024.
					Ixd_het = CShort(b0)
					Iyp_het = CShort(b1)

					'Mscan 補間データの点番号=0.p2 := 1 p1 := 1
					pd = p2 - pn
					' Each segment runs from the previous point of this row to the current one;
					' the first point of a row yields a zero-length segment.
					If (px = 1) Then
						pn = 1
						v = Ixd_het
						w = Iyp_het
					Else
						pn = p2
						v = Ixp
						w = Iyp
					End If

					Ixp = Ixd_het
					Iyp = Iyp_het
					p2 = px

					Iypix = p1 * (b0) / (DEFINI.as_xzero + (DEFINI.xpmax - DEFINI.xpmin) * DEFINI.as_xpsca)
					Ixpix = t1 * (b1) / (DEFINI.as_yzero + (DEFINI.ypmax - DEFINI.ypmin) * DEFINI.as_ypsca)
					' Visible above the upper horizon at the segment's end column: record the new
					' top and draw. Only that end column is updated, not the columns the segment
					' crosses.
					If (Iyp_het < DEFINI.Ydpmin(Ixd_het)) Then
						DEFINI.Ydpmin(Ixd_het) = Iyp_het
						p_x = v
						p_y = w
						t_x = Ixp
						t_y = Iyp
						Dim objPen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, br, bq, bs))
						If (DEFINI.AspSplineMode = 1 And D3ColorFlagT = 0) Then
							objPen.Color = System.Drawing.Color.Blue
						End If
						objPen.Width = D3ColorThickMt
						at.DrawLine(objPen, p_x, p_y, t_x, t_y)
						objPen.Dispose()
					End If
					' Same rule below the lower horizon; a point in a fresh column passes both
					' tests and its segment is drawn twice.
					If (Iyp_het > DEFINI.Ydpmax(Ixd_het)) Then
						DEFINI.Ydpmax(Ixd_het) = Iyp_het
						p_x = v
						p_y = w
						t_x = Ixp
						t_y = Iyp
						Dim objPen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, br, bq, bs))
						If (DEFINI.AspSplineMode = 1 And D3ColorFlagT = 0) Then
							objPen.Color = System.Drawing.Color.Blue
						End If
						objPen.Width = D3ColorThickMt
						at.DrawLine(objPen, p_x, p_y, t_x, t_y)
						objPen.Dispose()
					End If

				Next px
				'++++++++++++++++++++++++++++++++++++t-loop END++++++++++++++++++++++++++++++++++++
			Next t0
		End If

		'Nscan行のグリッド点の計算********************************************************************************************
		If (NwireVt < 0) Or (D3ColorThickNt = 0) Then
		Else
			' fill array chains
			t2 = (DEFINI.as_xbmax - DEFINI.as_xbmin) / (p1 - 1)
			' In this pass the b-axis value follows px, with spacing over p1 − 1, and the d-axis
			' value follows t0, with spacing over t1 − 1.
			s2 = (DEFINI.as_xdmax - DEFINI.as_xdmin) / (t1 - 1)
			rad = 3.14159 / 180
			nbuf = 1024

			' intialize Ymin to picture low limit to start

			For px = 1 To nbuf
				DEFINI.Ydpmax(px) = 0
				' Here the bottom limit starts at the picture height converted to twips, not at
				' the pixel height used in the M pass.
				DEFINI.Ydpmin(px) = VB6.PixelsToTwipsY(AspP.Height)
			Next

			' grid iteration continues here
			' loop on y first
			pstart = p1                                                     'Nword数

			pend = 1

			pinc = -1
			' Column order is chosen the same way as the row order, using the x_ values.
			If (DEFINI.x_pye > DEFINI.x_pys) Then
				pstart = 1
				pend = p1
				pinc = 1

			End If

			' launch p-loop
			'************************************************************************
			For px = pstart To pend Step pinc
				'fill array chains


				p2 = 0
				pn = 0

				' ++++++++++++++++++++launch t-loop++++++++++++++++++++
				For t0 = 1 To t1
					' fill array chains
					If (DEFINI.AspPlotFlag = 1 Or DEFINI.AspPlotFlag = 2) Then  'MWord or Spline をチェック
						' Both coordinates are written at (t0, px), so this pass fills the whole
						' Xpd array, not only column 1.
						Xpd(t0, px) = DEFINI.as_xbmin + t2 * (px - 1)
						s = Xpd(t0, px)
						XYD(t0, px) = DEFINI.as_xdmin + s2 * (t0 - 1)
						j = XYD(t0, px)
					End If

					' evauate Poland string for Z


					Rpol_Error = 0
					If (inisolflag = 1) Then
						Zpd(t0, px) = rpn_calc(j, s, 1)
					ElseIf (inisolflag = 2) Then
						Zpd(t0, px) = rpn_calc(j, s, 2)
					Else
					End If

					' calculate Z from Poland string
					If (Rpol_Error <> 0) Then
						at.Dispose() : ah.Dispose() : ax.Dispose()
						Exit Sub
					End If

					' find the extremes in Zpd for scaling height
					If (px = pstart) And (t0 = 1) And ((MwireVt < 0) Or (D3ColorThickMt = 0)) Then
						bo = Zpd(t0, px)
						bp = Zpd(t0, px)
					Else
						If (bp > Zpd(t0, px)) Then
							bp = Zpd(t0, px)
						End If
						If (bo < Zpd(t0, px)) Then
							bo = Zpd(t0, px)
						End If
					End If

					'カラーイ場*********************************************************************************************
					If (D3ColorFlagT <> 0) Then
						Call ColorSelect(Zpd(t0, px), DEFINI.as_ydmin, DEFINI.as_ydmax, br, bq, bs)
					End If

					' scale x and y
					b0 = XYD(t0, px) * Math.Cos(yBetat * rad) + Xpd(t0, px) * Math.Sin(yBetat * rad)
					b1 = Zpd(t0, px) * Math.Cos(xAlphat * rad) - (-XYD(t0, px) * Math.Sin(yBetat * rad) + Xpd(t0, px) * Math.Cos(yBetat * rad)) * Math.Sin(xAlphat * rad)

					b0 = DEFINI.as_xzero + (b0 - DEFINI.xpmin) * DEFINI.as_xpsca + DEFINI.as_xzero_move
					b1 = DEFINI.as_yzero - (b1 - DEFINI.ypmin) * DEFINI.as_ypsca * OPD3DScale + DEFINI.as_yzero_move
					Ixd_het = CShort(b0)
					Iyp_het = CShort(b1)

					pd = p2 - pn
					' Segments here join successive t0 points within one column px.
					If (t0 = 1) Then
						pn = 1
						v = Ixd_het
						w = Iyp_het
					Else
						pn = p2
						v = Ixp
						w = Iyp
					End If

					' remember t- and L- indices
					' remember x- and y- coordinates

					p2 = px
					Ixp = Ixd_het
					Iyp = Iyp_het

					Iypix = p1 * (b0) / (DEFINI.as_xzero + (DEFINI.xpmax - DEFINI.xpmin) * DEFINI.as_xpsca)
					Ixpix = t1 * (b1) / (DEFINI.as_yzero + (DEFINI.ypmax - DEFINI.ypmin) * DEFINI.as_ypsca)

					If (Iyp_het < DEFINI.Ydpmin(Ixd_het)) Then
						DEFINI.Ydpmin(Ixd_het) = Iyp_het
						p_x = v
						p_y = w
						t_x = Ixp
						t_y = Iyp
						Dim objPen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, br, bq, bs))
						If (DEFINI.AspSplineMode = 1 And D3ColorFlagT = 0) Then
							objPen.Color = System.Drawing.Color.Blue
						End If
						objPen.Width = D3ColorThickNt
						at.DrawLine(objPen, p_x, p_y, t_x, t_y)
						objPen.Dispose()
					End If

					If (Iyp_het > DEFINI.Ydpmax(Ixd_het)) Then
						DEFINI.Ydpmax(Ixd_het) = Iyp_het
						p_x = v
						p_y = w
						t_x = Ixp
						t_y = Iyp
						Dim objPen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, br, bq, bs))
						If (DEFINI.AspSplineMode = 1 And D3ColorFlagT = 0) Then
							objPen.Color = System.Drawing.Color.Blue
						End If
						objPen.Width = D3ColorThickNt
						at.DrawLine(objPen, p_x, p_y, t_x, t_y)
						objPen.Dispose()
					End If

				Next t0

			Next px
		End If
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		'*********************************************************************************************************************************
		If (ComAnalysis.AspgControlOption <> 2) And (ComAnalysis.AspgControlOption <> 4) Then
			' Formats the value in scientific notation, then right-aligns it in nine characters.
			o = Microsoft.VisualBasic.Compatibility.VB6.Format(bo, "0.000E+00")
			o = Microsoft.VisualBasic.Compatibility.VB6.Format(o, "@@@@@@@@@")
			o = "補間最大値=" & o
			aw = at.MeasureString(o, ah)
			cd = aw.Width
			ce = aw.Height

			' Right-aligned one text height in from the picture edge, on the third text line; the
			' minimum goes on the fourth. Example: text height 14 gives y = 1.4 + 42 = 43.4.
			eb = AspP.Width - cd - ce
			fb = ce * 0.1 + ce * 3
			at.DrawString(o, ah, System.Drawing.Brushes.Blue, eb, fb)

			o = Microsoft.VisualBasic.Compatibility.VB6.Format(bp, "0.000E+00")
			o = Microsoft.VisualBasic.Compatibility.VB6.Format(o, "@@@@@@@@@")
			o = "補間最小値=" & o
			aw = at.MeasureString(o, ah)
			cd = aw.Width
			ce = aw.Height

			eb = AspP.Width - cd - ce
			fb = ce * 0.1 + ce * 4
			at.DrawString(o, ah, System.Drawing.Brushes.Blue, eb, fb)
		End If

		at.Dispose() : ah.Dispose() : ax.Dispose()
		Exit Sub

		' error handler
ErrorHandler1:
		' Reached on any runtime error after the handler is set, for example a Short overflow in
		' CShort or a file read failure; it restores the cursor and closes file 9 in case it was
		' left open.
		If Err.Number Then
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			FileClose(9)
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		End If
		at.Dispose() : ah.Dispose() : ax.Dispose()
	End Sub

	''' <summary>
	''' Sets the window title from the language and the plot option, then fixes the origin, the data
	''' ranges and the scales.
	''' </summary>
	Private Sub PlotBase()

		Me.Text = DEFINI.Asp_Title

		MnuDirect = 1

		If (ComAnalysis.Language = "ENG") Then
			If (AspgControlOption = 2) Then
				Me.Text = "Wavefront Map"
			ElseIf (AspgControlOption = 4) Then
				Me.Text = "PSF:Point Spread Function"
				If (DiffNote = 1 And FftDirectFlag = 0) Then
					Me.Text = "PSF:Point Spread Function (FFT)"
				ElseIf (DiffNote = 1 And FftDirectFlag = 1) Then
					Me.Text = "PSF:Point Spread Function (Direct Integral)"
				End If
			End If
		Else
			If (AspgControlOption = 2) Then
				Me.Text = "波面収差"
			ElseIf (AspgControlOption = 4) Then
				Me.Text = "点像強度分布"
				If (DiffNote = 1 And FftDirectFlag = 0) Then
					Me.Text = "点像強度分布 (FFT)"
				ElseIf (DiffNote = 1 And FftDirectFlag = 1) Then
					Me.Text = "点像強度分布 (直接積分)"
				End If
			End If
		End If

		' The origin sits 20% in from the left and 90% down the picture.
		as_xzero = AspP.Width * 0.2
		as_yzero = AspP.Height * 0.9

		If (ZahyoFlag = 0) Then                                             '座標クリア

			' The x range takes the first and last Xdata entries without scanning them, while the
			' y range is scanned over NDPstat..NDPend.
			as_xdmin = Xdata(1)
			as_xdmax = Xdata(NOBS)
			as_ydmin = Ydata(NDPstat)
			as_ydmax = Ydata(NDPstat)

			Dim i As Short
			For i = NDPstat + 1 To NDPend
				If (as_ydmin > Ydata(i)) Then as_ydmin = Ydata(i)
				If (as_ydmax < Ydata(i)) Then as_ydmax = Ydata(i)
			Next

			as_xdminS = as_xdmin : as_xdmaxS = as_xdmax                             '座標スタック
			as_ydminS = as_ydmin : as_ydmaxS = as_ydmax
		Else
			as_xdmin = AspXminUv
			as_xdmax = AspXmaxUv
			as_ydmin = AspYminUv
			as_ydmax = AspYmaxUv
		End If

		' Fits the x range into 60% of the width and the y range into 70% of the height; a zero
		' range leaves its scale at 0.
		as_xsca = 0 : If (as_xdmax - as_xdmin <> 0) Then as_xsca = AspP.Width * 0.6 / (as_xdmax - as_xdmin)
		as_ysca = 0 : If (as_ydmax - as_ydmin <> 0) Then as_ysca = AspP.Height * 0.7 / (as_ydmax - as_ydmin)
		' With AspPlotScale 0 both axes use the smaller scale.
		If (AspPlotScale = 0) Then
			If (as_ysca >= as_xsca) Then
				as_ysca = as_xsca
				' Example: height 500, x scale 48, y range 2 gives yzero = 100 + 96 = 196.
				as_yzero = AspP.Height * 0.2 + (as_ydmax - as_ydmin) * as_ysca
			Else
				as_xsca = as_ysca
			End If
		End If

	End Sub

	''' <summary>
	''' Like PlotBase, but it scans the x, b and y ranges together, normalizes PSF data, and chooses
	''' OPD3DScale; it computes no scales.
	''' </summary>
	Private Sub PlotBase2()

		Me.Text = DEFINI.Asp_Title                                  'タイトル設定
		MnuDirect = 1

		If (Language = "ENG") Then
			If (AspgControlOption = 2) Then
				Me.Text = "Wavefront Map"
			ElseIf (AspgControlOption = 4) Then
				Me.Text = "PSF: Point Spread Function"
				If (DiffNote = 1 And FftDirectFlag = 0) Then
					Me.Text = "PSF: Point Spread Function (FFT)"
				ElseIf (DiffNote = 1 And FftDirectFlag = 1) Then
					Me.Text = "PSF: Point Spread Function (Direct Integral)"
				End If
			End If
		Else
			If (AspgControlOption = 2) Then
				Me.Text = "波面収差"
			ElseIf (AspgControlOption = 4) Then
				Me.Text = "点像強度分布"
				If (DiffNote = 1 And FftDirectFlag = 0) Then
					Me.Text = "点像強度分布 (FFT)"
				ElseIf (DiffNote = 1 And FftDirectFlag = 1) Then
					Me.Text = "点像強度分布 (直接積分)"
				End If
			End If
		End If


		' In this layout the origin sits 15% in from the left.
		as_xzero = AspP.Width * 0.15                                        'プロットゼロ座標ｘ
		as_yzero = AspP.Height * 0.9                                        'プロットゼロ座標ｙ

		If (ZahyoFlag = 0) Then                                             '座標クリア

			' All three ranges are seeded from the first point and widened over NDPstat..NDPend.
			as_xdmin = Xdata(NDPstat)
			as_xdmax = Xdata(NDPstat)
			as_ydmin = Ydata(NDPstat)
			as_ydmax = Ydata(NDPstat)
			as_xbmin = Xdatb(NDPstat)
			as_xbmax = Xdatb(NDPstat)

			Dim i As Integer
			Dim as_xbminS, as_xbmaxS As Double

			For i = NDPstat + 1 To NDPend
				If (as_xdmin > Xdata(i)) Then as_xdmin = Xdata(i)
				If (as_xdmax < Xdata(i)) Then as_xdmax = Xdata(i)
				If (as_xbmin > Xdatb(i)) Then as_xbmin = Xdatb(i)
				If (as_xbmax < Xdatb(i)) Then as_xbmax = Xdatb(i)
				If (as_ydmin > Ydata(i)) Then as_ydmin = Ydata(i)
				If (as_ydmax < Ydata(i)) Then as_ydmax = Ydata(i)
			Next
			' For PSF plots (option 4), data peaking above 1 is rescaled so that its peak becomes
			' 1.
			If (AspgControlOption = 4) Then
				If (as_ydmax > 1) Then
					For i = NDPstat To NDPend
						Ydata(i) = Ydata(i) / as_ydmax
					Next
					' ydmin must be divided before ydmax is overwritten, or it would be divided by
					' 1.
					as_ydmin = as_ydmin / as_ydmax
					as_ydmax = as_ydmax / as_ydmax
				End If
			End If

			' Wavefront heights are shrunk for the 3D plot: a largest magnitude above 100 gives
			' 0.01, and one above 10 gives 0.1. Example: 250 becomes 2.5.
			If AspgControlOption = 2 Then
				OPD3DScale = 1
				Dim Smax As Double = Math.Abs(as_ydmax)
				Dim Smin As Double = Math.Abs(as_ydmin)

				If (Smin > 100 Or Smax > 100) Then
					OPD3DScale = 0.01
				ElseIf (Smin > 10 Or Smax > 10) Then
					OPD3DScale = 0.1
				End If
			End If


			as_xdminS = as_xdmin : as_xdmaxS = as_xdmax                             '座標スタック
			as_xbminS = as_xbmin : as_xbmaxS = as_xbmax
			as_ydminS = as_ydmin : as_ydmaxS = as_ydmax
		Else
			' User ranges replace the scanned ones; as_xbmin and as_xbmax keep their previous
			' values here.
			as_xdmin = AspXminUv
			as_xdmax = AspXmaxUv
			as_ydmin = AspYminUv
			as_ydmax = AspYmaxUv
		End If

	End Sub
End Class
