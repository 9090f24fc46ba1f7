' Renders a hidden-surface 3D view of a value sampled over a rectangular grid onto the AspP
' picture's bitmap, and handles the form's clipboard copy and close events. Plot3DFP2 fills the
' DB/DP/DQ grid either from a spline grid file or from evenly spaced coordinates, calling rpn_calc
' for the heights, then projects each point through two view angles into pixels. It draws in two
' passes, first along rows and then along columns. Each pass resets per-pixel-column upper and
' lower horizon bounds, so only points lying outside what was already drawn are painted. Colours
' come from GreySelect or ColorSelect, and the overall minimum and maximum heights are printed at
' the top right unless the form runs in control option 2 or 4. Copy_Click puts an image of the
' form, without its menu, on the clipboard, and AspG2_FormClosed stores the window position and
' size in shared variables before handing control back to AspG.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class AspG2
	Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
#End Region 
	
	''' <summary>
	''' inisolflag picks the rpn_calc mode (1 or 2; any other value leaves DQ as loaded),
	''' D3ColorFlagT selects grey (1) or colour (2 and up) for the legend and shading, a thickness
	''' of 0 skips that pass, MwireVt sizes both grid dimensions, and xAlphat/yBetat are view angles
	''' in degrees.
	''' </summary>
	Private Sub Plot3DFP2(ByRef inisolflag As Short, ByRef D3ColorFlagT As Short, ByRef D3ColorThickMt As Short, ByRef D3ColorThickNt As Short, ByRef MwireVt As Short, ByRef NwireVt As Short, ByRef xAlphat As Double, ByRef yBetat As Double)
		Dim xL, y1L, y2L As Double
		Dim Y As Double
		Dim X As Double
		Dim DqMax, DqMin As Double
		Dim iB, iR, iG As Integer
		Dim DqNum, DpNum As Short
		Dim ipsx1BP, ipsy1BP As Double
		
        ' In control options 2 and 4, AddPlotForLensOption0 runs before any surface drawing, and
        ' the min/max labels at the end are not drawn.
        If AspgControlOption = 2 Or AspgControlOption = 4 Then
            AddPlotForLensOption0()
        End If

		Dim Ict As Short
		Dim os As String
		Dim Paspx, Paspy As Short
		Dim Px, Py As Double
		Dim ixmin, jymin As Short
		Dim jmin, jmax, jstep As Integer
		Dim imin, imax, istep As Integer
		Dim Dqm As Double
		Dim MqMax, MpMax, Ix, Jy As Short
		Dim TempStr As String
		Dim cline As String
        Dim iSpace As Object = New Object
        Dim iSekki As Object = New Object
        Dim iSlope As Object = New Object
		
		' Creates a bitmap matching the client area only when none exists, so drawing through gg
		' persists on AspP.Image; an existing image is drawn over, not cleared.
		If AspP.Image Is Nothing Then
			AspP.Image = New System.Drawing.Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
		End If
		Dim iSave As Short
		Dim DsbmX, DsdmX, deg2rad As Double
		Dim MaxSizeY, ipsn2, ipsn1, ipsw As Short
		Dim ipsx2BP, ipsy2BP As Double
		Dim gg As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(AspP.Image)
		
		'フォントを決定
		Dim f_comment As New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
        Dim csize As SizeF
        csize = New SizeF
		
		' Any runtime error from here on, including file errors and subscripts outside the grid or
		' horizon arrays, jumps to L1, which restores the cursor and shows a message.
		On Error GoTo L1
		
		Select Case inisolflag
			Case 1
			Case 2
			Case 4
		End Select

		If D3ColorFlagT = 1 Then
			Call GreyHanrei()
		ElseIf D3ColorFlagT = 2 Then 
			Call ColorHanrei()
		Else
			
		End If
		' Both grid dimensions come from MwireVt, while NwireVt only decides whether the column
		' pass runs; indices 1 to MqMax are the ones read and written.
		MqMax = MwireVt
		MpMax = MwireVt
		
		Dim ipsx1, ipsy1, ipsx2, ipsy2 As Single
		Dim DP(,), DQ(,), DB(,) As Double
		Dim Pnx2BP(,), Pny2BP(,) As Object
		ReDim DP(MqMax, MpMax)
		ReDim DQ(MqMax, MpMax)
		ReDim DB(MqMax, MpMax)
		ReDim Pnx2BP(MqMax, MpMax)
		ReDim Pny2BP(MqMax, MpMax)
		For Ix = 1 To MqMax
			For Jy = 1 To MpMax
				Pnx2BP(Ix, Jy) = 0
				Pny2BP(Ix, Jy) = 0
			Next 
		Next 
		
		' Flag 4 loads a precomputed grid: a header line, the two counts, one more line, then
		' DqNum*DpNum records of five fields. The second field becomes DB, the first DP and the
		' third DQ; the last two are read and discarded. Counts larger than MwireVt go past the
		' array bounds and end in the L1 handler.
		If DEFINI.AspPlotFlag = 4 Then 
			TempStr = DEFINI.SavePath & "\SplineGrid.txt"
			FileOpen(9, TempStr, OpenMode.Input)
			cline = LineInput(9)
			Input(9, DqNum)
			Input(9, DpNum)
			iSekki = LineInput(9)
			For iSave = 0 To DqNum - 1
				For Ict = 0 To DpNum - 1
					Input(9, y1L)
					Input(9, xL)
					Input(9, y2L)
					Input(9, iSpace)
					Input(9, iSlope)
					DB(iSave + 1, Ict + 1) = xL
					DP(iSave + 1, Ict + 1) = y1L
					DQ(iSave + 1, Ict + 1) = y2L
				Next 
			Next 
			FileClose(9)
		End If

        'Horizontal Line（水平線）のplot

        ipsx1 = DEFINI.as_xzero
        ipsy1 = DEFINI.as_yzero
        ipsx2 = DEFINI.as_xzero + AspP.Width * 0.5
        ipsy2 = DEFINI.as_yzero

        'Vertical Line（垂直線）のplot

        ipsx1 = DEFINI.as_xzero + AspP.Width * 0.5
        ipsy1 = DEFINI.as_yzero
        ipsx2 = DEFINI.as_xzero + AspP.Width * 0.5
        ipsy2 = DEFINI.as_yzero - AspP.Height * 0.5

        'Horizontal Line（水平線）のplot

        ipsx1 = DEFINI.as_xzero + AspP.Width * 0.5
        ipsy1 = DEFINI.as_yzero - AspP.Height * 0.5
        ipsx2 = DEFINI.as_xzero
        ipsy2 = DEFINI.as_yzero - AspP.Height * 0.5

        'Vertical Line（垂直線）のplot

        ipsx1 = DEFINI.as_xzero
        ipsy1 = DEFINI.as_yzero - AspP.Height * 0.5
        ipsx2 = DEFINI.as_xzero
        ipsy2 = DEFINI.as_yzero

		' The row pass runs only when MwireVt is non-negative and the row pen width is non-zero.
		If MwireVt < 0 Or D3ColorThickMt = 0 Then
		Else
			'グリッドの刻み
			DsbmX = (DEFINI.as_xbmax - DEFINI.as_xbmin) / (MqMax - 1)
			DsdmX = (DEFINI.as_xdmax - DEFINI.as_xdmin) / (MpMax - 1)
			
			'回転行列用の配列の初期化
			deg2rad = 3.14159 / 180
			' Resets the floating horizon for pixel columns 1 to 1024: lower bound 0 and upper
			' bound the picture height, so the first point landing in any column counts as
			' visible.
			MaxSizeY = 1024
			For Jy = 1 To MaxSizeY
				DEFINI.Ydpmax(Jy) = 0
				DEFINI.Ydpmin(Jy) = AspP.Height
			Next 
			
			' By default rows run from MqMax down to 1; when z_pye exceeds z_pys the order
			' reverses. Either way the row at Ix - jstep is the one processed just before, which
			' the colour and fill steps below rely on.
			jmax = MqMax
			jmin = 1
			jstep = - 1
			If DEFINI.z_pye > DEFINI.z_pys Then
				jmax = 1
				jmin = MqMax
				jstep = 1
			End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
			For Ix = jmax To jmin Step jstep
				ipsn1 = 0
				ipsn2 = 0
				'Dqにおける走査幅（回転角）
				For Jy = 1 To MpMax
                    ' Only flags 1 and 2 rebuild the coordinates on a regular grid; otherwise DB
                    ' and DP keep the values loaded from the file.
                    If DEFINI.AspPlotFlag = 1 Or DEFINI.AspPlotFlag = 2 Then
                        DB(Ix, Jy) = DEFINI.as_xbmin + DsbmX * (Ix - 1)
                        X = DB(Ix, Jy)
                        DP(Ix, Jy) = DEFINI.as_xdmin + DsdmX * (Jy - 1)
                        Y = DP(Ix, Jy)
                    End If
                    ' rpn_calc reports failure through Rpol_Error, so it is cleared before each
                    ' call; on failure the plot stops without a message, keeping whatever was
                    ' drawn so far.
                    Rpol_Error = 0
					If inisolflag = 1 Then 
						DQ(Ix, Jy) = rpn_calc(Y, X, 1)
					ElseIf inisolflag = 2 Then 
						DQ(Ix, Jy) = rpn_calc(Y, X, 2)
					Else
					End If
					If Rpol_Error <> 0 Then
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        gg.Dispose()
                        f_comment.Dispose()
                        Exit Sub
                    End If
					' The first evaluated point seeds the running extremes, which the column pass
					' then continues.
					If Ix = jmax And Jy = 1 Then
						DqMax = DQ(Ix, Jy)
						DqMin = DQ(Ix, Jy)
					Else
						If DqMin > DQ(Ix, Jy) Then DqMin = DQ(Ix, Jy)
						If DqMax < DQ(Ix, Jy) Then DqMax = DQ(Ix, Jy)
					End If
					
					' The colour comes from the mean height of the current point and its diagonal
					' neighbour in the previous row, mapped against as_ydmin..as_ydmax. On the
					' first row or first column the colour is not recomputed and stays as last
					' set, which is 0,0,0 at the start of the row pass.
					If Ix <> jmax And Jy <> 1 Then 
						If D3ColorFlagT = 1 Then 
							Dqm = (DQ(Ix, Jy) + DQ(Ix - jstep, Jy - 1)) / 2
							Call GreySelect(Dqm, DEFINI.as_ydmin, DEFINI.as_ydmax, iB, iR, iG)
						ElseIf D3ColorFlagT >= 2 Then 
							Dqm = (DQ(Ix, Jy) + DQ(Ix - jstep, Jy - 1)) / 2
							Call ColorSelect(Dqm, DEFINI.as_ydmin, DEFINI.as_ydmax, iB, iR, iG)
						End If
					End If
					
					' Rotates by yBetat about the vertical axis and tilts by xAlphat; with both
					' angles 0 this reduces to Px = DP and Py = DQ. The row's first DB value is
					' used for every point in the row.
					Px = DP(Ix, Jy) * System.Math.Cos(yBetat * deg2rad) + DB(Ix, 1) * System.Math.Sin(yBetat * deg2rad)
					Py = DQ(Ix, Jy) * System.Math.Cos(xAlphat * deg2rad) - (-DP(Ix, Jy) * System.Math.Sin(yBetat * deg2rad) + DB(Ix, 1) * System.Math.Cos(yBetat * deg2rad)) * System.Math.Sin(xAlphat * deg2rad)
					' Maps to pixels with y flipped, e.g. xpmin 0, as_xpsca 2, as_xzero 50 and Px
					' 10 give pixel x 70.
					Px = DEFINI.as_xzero + (Px - DEFINI.xpmin) * DEFINI.as_xpsca
					Py = DEFINI.as_yzero - (Py - DEFINI.ypmin) * DEFINI.as_ypsca
                    ixmin = System.Math.Round(Px)
					jymin = System.Math.Round(Py)
                    ipsw = ipsn1 - ipsn2
					' ipsx2BP/ipsy2BP hold the previous point on this wire and ipsx1BP/ipsy1BP the
					' current one; at the first point both are the same, giving a zero-length
					' segment.
					If Jy = 1 Then 
						ipsn2 = 1
						ipsx2BP = ixmin
						ipsy2BP = jymin
					Else
						ipsn2 = ipsn1
						ipsx2BP = ipsx1BP
						ipsy2BP = ipsy1BP
					End If
					ipsx1BP = ixmin
					ipsy1BP = jymin
					ipsn1 = Jy
					
					Paspx = MpMax * Px / (DEFINI.as_xzero + (DEFINI.xpmax - DEFINI.xpmin) * DEFINI.as_xpsca)
					Paspy = MqMax * Py / (DEFINI.as_yzero + (DEFINI.ypmax - DEFINI.ypmin) * DEFINI.as_ypsca)
					
					' Floating horizon test: a smaller screen y is higher, so a point above the
					' topmost y seen in this pixel column, or below the lowest, is visible and
					' extends that bound. Hidden points draw nothing but are still stored in
					' Pnx2BP/Pny2BP.
					If jymin < Ydpmin(ixmin) Then 
						Ydpmin(ixmin) = jymin
						' The first row has no previous row, so it is drawn as a line segment;
						' later rows fill the box spanned by the current point and its diagonal
						' neighbour.
						If Ix = jmax Then 
							'横線（始点から終点まで)
							ipsx1 = ipsx2BP
							ipsy1 = ipsy2BP
							ipsx2 = ipsx1BP
							ipsy2 = ipsy1BP
							Dim pens_1 As New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, iB, iR, iG))
                            pens_1.Width = D3ColorThickMt
                            gg.DrawLine(pens_1, ipsx1, ipsy1, ipsx2, ipsy2)
                            pens_1.Dispose()
                        ElseIf Ix <> jmax And Jy <> 1 Then 
							' The box corner takes the smaller x and y of the two points, and the
							' size is their absolute differences, e.g. neighbour (100,200) and
							' current (104,195) give a 4 by 5 box at (100,195).
							ipsx1 = Pnx2BP(Ix - jstep, Jy - 1)
							ipsy1 = Pny2BP(Ix - jstep, Jy - 1)
							If ipsx1BP < ipsx1 Then ipsx1 = ipsx1BP
							If ipsy1BP < ipsy1 Then ipsy1 = ipsy1BP
							ipsx2 = Math.Abs(ipsx1BP - Pnx2BP(Ix - jstep, Jy - 1))
							ipsy2 = Math.Abs(ipsy1BP - Pny2BP(Ix - jstep, Jy - 1))
							Dim sbrush_1 As New SolidBrush(System.Drawing.Color.FromArgb(255, iB, iR, iG)) 'ブラシの色
                            gg.FillRectangle(sbrush_1, ipsx1, ipsy1, ipsx2, ipsy2)
                            sbrush_1.Dispose()
                        End If
					End If
					
					If jymin > Ydpmax(ixmin) Then 
						Ydpmax(ixmin) = jymin
						If Ix = jmax Then 
							'横線（始点から終点まで)
							ipsx1 = ipsx2BP
							ipsy1 = ipsy2BP
							ipsx2 = ipsx1BP
							ipsy2 = ipsy1BP
							Dim pens_2 As New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, iB, iR, iG))
                            pens_2.Width = D3ColorThickMt
                            gg.DrawLine(pens_2, ipsx1, ipsy1, ipsx2, ipsy2)
                            pens_2.Dispose()
                        ElseIf Ix <> jmax And Jy <> 1 Then 
							ipsx1 = Pnx2BP(Ix - jstep, Jy - 1)
							ipsy1 = Pny2BP(Ix - jstep, Jy - 1)
							If ipsx1BP < ipsx1 Then ipsx1 = ipsx1BP
							If ipsy1BP < ipsy1 Then ipsy1 = ipsy1BP
							ipsx2 = Math.Abs(ipsx1BP - Pnx2BP(Ix - jstep, Jy - 1))
							ipsy2 = Math.Abs(ipsy1BP - Pny2BP(Ix - jstep, Jy - 1))
							Dim sbrush_2 As New SolidBrush(System.Drawing.Color.FromArgb(255, iB, iR, iG)) 'ブラシの色
                            gg.FillRectangle(sbrush_2, ipsx1, ipsy1, ipsx2, ipsy2)
                            sbrush_2.Dispose()
                        End If
					End If
					
					' Stored pixel positions feed the fill boxes of the next row.
					Pnx2BP(Ix, Jy) = ixmin
					Pny2BP(Ix, Jy) = jymin
				Next 
			Next 
		End If
		
		' The column pass mirrors the row pass with the roles swapped: Jy runs in the outer loop
		' and Ix inside, the horizon is reset again, and NwireVt and the column pen width gate it.
		If NwireVt < 0 Or D3ColorThickNt = 0 Then
		Else
			'グリッドの刻み
			DsbmX = (DEFINI.as_xbmax - DEFINI.as_xbmin) / (MpMax - 1)
			DsdmX = (DEFINI.as_xdmax - DEFINI.as_xdmin) / (MqMax - 1)
			
			'回転行列用の配列の初期化
			deg2rad = 3.14159 / 180
			MaxSizeY = 1024
			For Jy = 1 To MaxSizeY
				DEFINI.Ydpmax(Jy) = 0
				DEFINI.Ydpmin(Jy) = AspP.Height
			Next 
			imax = MpMax
			imin = 1
			istep = - 1
			' Column order depends on x_pye and x_pys the way row order depends on the z values;
			' Jy - istep is always the column processed just before.
			If DEFINI.x_pye > DEFINI.x_pys Then
				imax = 1
				imin = MpMax
				istep = 1
			End If
			For Jy = imax To imin Step istep
				ipsn1 = 0
				ipsn2 = 0
				'Dpにおける走査幅（回転角）
				For Ix = 1 To MqMax
                    If DEFINI.AspPlotFlag = 1 Or DEFINI.AspPlotFlag = 2 Then
                        DP(Ix, Jy) = DEFINI.as_xdmin + DsdmX * (Ix - 1)
                        Y = DP(Ix, Jy)
                        DB(Ix, Jy) = DEFINI.as_xbmin + DsbmX * (Jy - 1)
                        X = DB(Ix, Jy)
                    End If
                    Rpol_Error = 0
					If inisolflag = 1 Then 
						DQ(Ix, Jy) = rpn_calc(Y, X, 1)
					ElseIf inisolflag = 2 Then 
						DQ(Ix, Jy) = rpn_calc(Y, X, 2)
					Else
					End If
					If Rpol_Error <> 0 Then
						gg.Dispose()
						f_comment.Dispose()
						Exit Sub
					End If
					' Extremes are seeded here only when the row pass was skipped; otherwise the
					' minimum and maximum cover both passes.
					If Jy = imax And Ix = 1 And (MwireVt < 0 Or D3ColorThickMt = 0) Then
						DqMax = DQ(Ix, Jy)
						DqMin = DQ(Ix, Jy)
					Else
						If DqMin > DQ(Ix, Jy) Then DqMin = DQ(Ix, Jy)
						If DqMax < DQ(Ix, Jy) Then DqMax = DQ(Ix, Jy)
					End If
					
					If Jy <> imax And Ix <> 1 Then 
						If D3ColorFlagT = 1 Then 
							Dqm = (DQ(Ix, Jy) + DQ(Ix - 1, Jy - istep)) / 2
							Call GreySelect(Dqm, DEFINI.as_ydmin, DEFINI.as_ydmax, iB, iR, iG)
						ElseIf D3ColorFlagT >= 2 Then 
							Dqm = (DQ(Ix, Jy) + DQ(Ix - 1, Jy - istep)) / 2
							Call ColorSelect(Dqm, DEFINI.as_ydmin, DEFINI.as_ydmax, iB, iR, iG)
						End If
					End If
					
					' Unlike the row pass, each point uses its own DB value.
					Px = DP(Ix, Jy) * System.Math.Cos(yBetat * deg2rad) + DB(Ix, Jy) * System.Math.Sin(yBetat * deg2rad)
					Py = DQ(Ix, Jy) * System.Math.Cos(xAlphat * deg2rad) - (-DP(Ix, Jy) * System.Math.Sin(yBetat * deg2rad) + DB(Ix, Jy) * System.Math.Cos(yBetat * deg2rad)) * System.Math.Sin(xAlphat * deg2rad)
					Px = DEFINI.as_xzero + (Px - DEFINI.xpmin) * DEFINI.as_xpsca
					Py = DEFINI.as_yzero - (Py - DEFINI.ypmin) * DEFINI.as_ypsca
                    ixmin = System.Math.Round(Px)
					jymin = System.Math.Round(Py)
                    ipsw = ipsn1 - ipsn2
					If Ix = 1 Then 
						ipsn2 = 1
						ipsx2BP = ixmin
						ipsy2BP = jymin
					Else
						ipsn2 = ipsn1
						ipsx2BP = ipsx1BP
						ipsy2BP = ipsy1BP
					End If
					
					ipsn1 = Jy
					ipsx1BP = ixmin
					ipsy1BP = jymin
					Paspx = MpMax * Px / (DEFINI.as_xzero + (DEFINI.xpmax - DEFINI.xpmin) * DEFINI.as_xpsca)
					Paspy = MqMax * Py / (DEFINI.as_yzero + (DEFINI.ypmax - DEFINI.ypmin) * DEFINI.as_ypsca)
					
					If jymin < Ydpmin(ixmin) Then 
						Ydpmin(ixmin) = jymin
						If Jy = imax Then 
							'横線（始点から終点まで)
							ipsx1 = ipsx2BP
							ipsy1 = ipsy2BP
							ipsx2 = ipsx1BP
							ipsy2 = ipsy1BP
							Dim pens_3 As New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, iB, iR, iG))
                            pens_3.Width = D3ColorThickNt
                            gg.DrawLine(pens_3, ipsx1, ipsy1, ipsx2, ipsy2)
                            pens_3.Dispose()
                        ElseIf Ix <> 1 And Jy <> imax Then 
							ipsx1 = Pnx2BP(Ix - 1, Jy - istep)
							ipsy1 = Pny2BP(Ix - 1, Jy - istep)
							If ipsx1BP < ipsx1 Then ipsx1 = ipsx1BP
							If ipsy1BP < ipsy1 Then ipsy1 = ipsy1BP
							ipsx2 = Math.Abs(ipsx1BP - Pnx2BP(Ix - 1, Jy - istep))
							ipsy2 = Math.Abs(ipsy1BP - Pny2BP(Ix - 1, Jy - istep))
							Dim sbrush_3 As New SolidBrush(System.Drawing.Color.FromArgb(255, iB, iR, iG)) 'ブラシの色
                            gg.FillRectangle(sbrush_3, ipsx1, ipsy1, ipsx2, ipsy2)
                            sbrush_3.Dispose()
                        End If
					End If
					
					If jymin > Ydpmax(ixmin) Then 
						Ydpmax(ixmin) = jymin
						' On the first column a point below the lower horizon only moves the bound
						' and draws nothing.
						If Jy = imax Then 
						ElseIf Ix <> 1 And Jy <> imax Then 
							ipsx1 = Pnx2BP(Ix - 1, Jy - istep)
							ipsy1 = Pny2BP(Ix - 1, Jy - istep)
							If ipsx1BP < ipsx1 Then ipsx1 = ipsx1BP
							If ipsy1BP < ipsy1 Then ipsy1 = ipsy1BP
							ipsx2 = Math.Abs(ipsx1BP - Pnx2BP(Ix - 1, Jy - istep))
							ipsy2 = Math.Abs(ipsy1BP - Pny2BP(Ix - 1, Jy - istep))
							Dim sbrush_4 As New SolidBrush(System.Drawing.Color.FromArgb(255, iB, iR, iG)) 'ブラシの色
                            gg.FillRectangle(sbrush_4, ipsx1, ipsy1, ipsx2, ipsy2)
                            sbrush_4.Dispose()
                        End If
					End If
					Pnx2BP(Ix, Jy) = ixmin
					Pny2BP(Ix, Jy) = jymin
				Next 
			Next 
		End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
		' The labels show the extremes in scientific notation, padded to nine characters. They sit
		' one line height in from the right edge, at 3.1 and 4.1 line heights from the top.
		If AspgControlOption <> 2 And AspgControlOption <> 4 Then 
			os = VB6.Format(DqMax, "0.000E+00")
			os = VB6.Format(os, "@@@@@@@@@")
			os = "補間最大値=" & os
			csize = gg.MeasureString(os, f_comment)
			Dim cwidth As Double = csize.Width
			Dim cheight As Double = csize.Height
			
			Dim xicon1 As Single = AspP.Width - cwidth - cheight
			Dim yicon1 As Single = cheight * 0.1 + cheight * 3
			
			gg.DrawString(os, f_comment, System.Drawing.Brushes.Blue, xicon1, yicon1)
			
			os = VB6.Format(DqMin, "0.000E+00")
			os = VB6.Format(os, "@@@@@@@@@")
			os = "補間最小値=" & os
			csize = gg.MeasureString(os, f_comment)

			cwidth = csize.Width
			cheight = csize.Height
			
			xicon1 = AspP.Width - cwidth - cheight
			yicon1 = cheight * 0.1 + cheight * 4
			gg.DrawString(os, f_comment, System.Drawing.Brushes.Blue, xicon1, yicon1)
		End If
		gg.Dispose()
		f_comment.Dispose()
		Exit Sub

' Error 76 is a path not found and is reported with the spline file name; anything else gets a
' generic message. File number 9 is closed first so a failed read does not leave it open.
L1: 
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		FileClose(9)
		If Err.Number = 76 Then 
			MsgBox("パスが見つかりません。- Plot3DFP2" & vbCrLf & TempStr, MsgBoxStyle.OKOnly, DEFINI.AppName)
		Else
			MsgBox("予期しないエラーが発生しました--Plot3DFP2", MsgBoxStyle.OKOnly, DEFINI.AppName)
		End If
		gg.Dispose()
		f_comment.Dispose()
	End Sub
	
	''' <summary>
	''' Trial users get a message instead of a copy.
	''' </summary>
	Public Sub Copy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Copy.Click
		
		If DEFINI.TrialFlag = 1 Then
			If Language = "ENG" Then
				MsgBox("Not available for Unregistered uer.", MsgBoxStyle.OKOnly, DEFINI.AppName)
			Else
				MsgBox("未登録版ではコピーできません。", MsgBoxStyle.OKOnly, DEFINI.AppName)
			End If
			Exit Sub
		End If
		
		Clipboard.Clear()
		' The menu is hidden during capture so the clipboard image shows only the form content,
		' then shown again.
		MainMenu1.Visible = False
		
		Dim ImgBmp As System.Drawing.Bitmap
		' キャプチャするコントロールとサイズを指定してキャプチャー
		ImgBmp = CaptureControl(Me)
		' クリップボードに画像を設定
		Clipboard.SetImage(ImgBmp)
		
		MainMenu1.Visible = True
		' インスタンスを破棄
		ImgBmp.Dispose()
		If Language = "ENG" Then
			MsgBox("Copied to clipboard.", MsgBoxStyle.OKOnly, DEFINI.AppName)
		Else
			MsgBox("クリップボードに図をコピーしました", MsgBoxStyle.OKOnly, DEFINI.AppName)
		End If
		
	End Sub
	
	Private Sub AspG2_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		
		Dim ALref, AMref As Boolean
	
	End Sub
	
	''' <summary>
	''' Options 2 and 4 remember the window's offset from MIVIRO in separate variable pairs. In the
	''' normal window state, a top of 30 or less, or one beyond 85% of the primary screen height,
	''' stores a y offset of 30 instead. The left edge follows the same rule with 50 and the screen
	''' width; e.g. on a 1080-pixel-high screen the height limit is 918.
	''' </summary>
	Private Sub AspG2_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		If AspgControlOption = 2 Then
			OutA2Ya = Me.Top - MIVIRO.Top
			OutA2Xa = Me.Left - MIVIRO.Left
			If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
				If Me.Top <= 30 Then OutA2Ya = 30
				If Me.Top >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.85 Then OutA2Ya = 30
				If Me.Left <= 50 Then OutA2Xa = 50
				If Me.Left >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.85 Then OutA2Xa = 50
			End If
		ElseIf AspgControlOption = 4 Then 
			OutA2Yb = Me.Top - MIVIRO.Top
			OutA2Xb = Me.Left - MIVIRO.Left
			If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
				If Me.Top <= 30 Then OutA2Yb = 30
				If Me.Top >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.85 Then OutA2Yb = 30
				If Me.Left <= 50 Then OutA2Xb = 50
				If Me.Left >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.85 Then OutA2Xb = 50
			End If
		End If
		
		' Sizes are stored per mode; option 4 with a D3orD2ColorType other than 3 writes the same
		' size to two slots.
		If AspgControlOption = 2 Then
			AspG2W0 = Me.Width
			AspG2H0 = Me.Height 'ASPG2サイズ
		ElseIf AspgControlOption = 4 Then 
			If D3orD2ColorType = 3 Then
				AspG2W3 = Me.Width
				AspG2H3 = Me.Height 'ASPG2サイズ
			Else
				AspG2W1 = Me.Width
				AspG2H1 = Me.Height '三次元極値空間グラフサイズ
				AspG2W2 = Me.Width
				AspG2H2 = Me.Height 'Simplex経計算過程グラフサイズ
			End If
		End If
        ' Hands control back to AspG, which becomes topmost and is shown, while MIVIRO and, if a
        ' lens was drawn, LensDrawG are disabled.
        Me.TopMost = False
		AspG.TopMost = True
		MIVIRO.Enabled = False
		If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
		AspG.Show()

	End Sub
End Class
