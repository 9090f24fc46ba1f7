' Draws a lens cross-section onto the bitmap held by DrawP. DrawLensData walks surfaces LenStaSurf
' to LenEndSurf and turns each surface's running axial distance from CalcTTL into a pixel x. The
' optical axis is placed at the pixel row for data height zero. It passes that point to
' DrawEachSurf, which draws one of three outlines: the Msurf marker, a straight profile or a
' 100-segment curve from SAGZ values. Both routines read shared scale fields (as_xzero, as_xsca,
' as_yzero, as_ysca and the data minima), and a surface is drawn with a 3-pixel pen when LDhilight
' is 1 and it is row LDrow.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Draws surface jsurf with its vertex at pixel (xs0, ys0); the Object arguments are converted
	''' to Single coordinates and a Short index, and all heights are drawn symmetrically above and
	''' below row ys0.
	''' </summary>
	Private Sub DrawEachSurf(ByRef jsurf As Object, ByRef xs0 As Object, ByRef ys0 As Object)
		'----------------------------------------------------------------------
		'        Draw Each Surface
		'----------------------------------------------------------------------
		
		Dim rh As Double, h, i As Single
		Dim j, MAT As Short
		Dim r, s, t, u As Double, lag, lag0, lag2, la, la0, la2 As Single
		Dim R0, R1, BFL, BFLC, BFL2 As Double
		Dim jlag As Short
		Dim G As System.Drawing.Graphics
		
		Dim MyFont As System.Drawing.Font
		Dim MyBrush As System.Drawing.SolidBrush
		Dim ScaleSize As System.Drawing.SizeF
		
		' The bitmap is created only once, so every surface drawn afterwards accumulates on the
		' same image.
		If DrawP.Image Is Nothing Then
			' Graphicsオブジェクトの作成
			DrawP.Image = New System.Drawing.Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
		End If
		
		G = System.Drawing.Graphics.FromImage(DrawP.Image) ' Graphicsオブジェクトの作成
		
		MyFont = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
		MyBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
		ScaleSize = New System.Drawing.SizeF
		
		h = CDbl(xs0)
		i = CDbl(ys0)
		j = CShort(jsurf)
		
		' The curve branch is taken when rh or IASPV(j) is nonzero; only when both are zero is the
		' straight-profile branch used.
		rh = Rd(j)
		
		' Any later runtime error jumps to ErrRtn, which releases the drawing objects and restores
		' the cursor without showing a message.
		On Error GoTo ErrRtn
		
		'Graphicsオブジェクトに色、太さを指定してPenオブジェクトを作成
		Dim MyPen1 As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
		Dim MyPen2 As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 3)
		
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		'Aperture Stop?
		If j = Msurf Then
			t = CLAPforPLot(j)
			la = i - t * as_ysca
			G.DrawLine(System.Drawing.Pens.Black, h, i, h, la)
			la2 = i + t * as_ysca
			G.DrawLine(System.Drawing.Pens.Black, h, i, h, la2)
			
			Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.Black)
			MyPen.Width = 1
			MyPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
			G.DrawLine(MyPen, h, i, h, la2)
			G.DrawLine(MyPen, CSng(h + Th(Msurf) * as_xsca), i, CSng(h + Th(Msurf) * as_xsca), la)
			la2 = i + t * as_ysca
			G.DrawLine(MyPen, CSng(h + Th(Msurf) * as_xsca), i, CSng(h + Th(Msurf) * as_xsca), la2)
			MyPen.Dispose()
		ElseIf rh = 0 And IASPV(j) = 0 Then 'Spherical surface
			lag = h
			' If the absolute value of Rn(j,1) differs from 1 by more than 1e-7, the edge is
			' matched against surface j+1; otherwise the code tries j-1.
			If Math.Abs(Math.Abs(Rn(j, 1)) - 1) > 0.0000001 Then
				t = CLAPforPLot(j)
				R0 = CLAPforPLot(j + 1)
				s = t
				' s becomes the larger of the two values, for example t=10 and R0=12 gives s=12,
				' so both surfaces' edges reach the same height.
				If t < R0 Then
					s = R0
				End If
				
				'Drawing of front side
				la = i - COBS(j) * as_ysca
				' Screen y grows downward, so the upper half subtracts offsets from i; lag equals
				' h here, making this profile a vertical line from COBS(j) to s.
				la2 = i - s * as_ysca
				If LDhilight = 1 And j = LDrow Then
					G.DrawLine(MyPen2, h, la, lag, la2)
				Else
					G.DrawLine(MyPen1, h, la, lag, la2)
				End If
				la0 = la2
				' The connecting line ends at surface j+1's x, h plus (Th(j)+BFL) scaled, where
				' BFL is SAGZ of surface j+1 at height s.
				If t <= R0 Then
					Call SAGZ((j + 1), s, 0#, BFL, jlag)
					lag2 = h + (Th(j) + BFL) * as_xsca
					G.DrawLine(System.Drawing.Pens.Black, h, la0, lag2, la2)
				End If
				
				la = i + COBS(j) * as_ysca
				la2 = i + s * as_ysca
				If LDhilight = 1 And j = LDrow Then
					G.DrawLine(MyPen2, h, la, lag, la2)
				Else
					G.DrawLine(MyPen1, h, la, lag, la2)
				End If
				lag0 = la2
				If t <= R0 Then
					G.DrawLine(System.Drawing.Pens.Black, h, lag0, lag2, la2)
				End If
			Else
				' Mirror case against the previous surface: ties between t and R0 go to t, and the
				' connecting line runs backwards using -Th(j-1).
				If Math.Abs(Math.Abs(Rn(j - 1, 1)) - 1) > 0.0000001 Then
					t = CLAPforPLot(j - 1)
					R0 = CLAPforPLot(j)
					s = R0
					If t >= R0 Then
						s = t
					End If
					
					'Drawing of front side
					la = i - COBS(j) * as_ysca
					la2 = i - s * as_ysca
					If LDhilight = 1 And j = LDrow Then
						G.DrawLine(MyPen2, h, la, lag, la2)
					Else
						G.DrawLine(MyPen1, h, la, lag, la2)
					End If
					la0 = la2
					If t >= R0 Then
						Call SAGZ((j - 1), s, 0#, BFL, jlag)
						lag2 = h + (-Th(j - 1) + BFL) * as_xsca
						G.DrawLine(System.Drawing.Pens.Black, h, la0, lag2, la2)
					End If
					
					la = i + COBS(j) * as_ysca
					la2 = i + s * as_ysca
					If LDhilight = 1 And j = LDrow Then
						G.DrawLine(MyPen2, h, la, lag, la2)
					Else
						G.DrawLine(MyPen1, h, la, lag, la2)
					End If
					lag0 = la2
					If t >= R0 Then
						G.DrawLine(System.Drawing.Pens.Black, h, lag0, lag2, la2)
					End If
				Else
					' With neither neighbour passing the test, only a vertical line of half-height
					' CLAPforPLot(j) is drawn.
					t = CLAPforPLot(j)
					la = i - t * as_ysca
					If LDhilight = 1 And j = LDrow Then
						G.DrawLine(MyPen2, h, i, lag, la)
					Else
						G.DrawLine(MyPen1, h, i, lag, la)
					End If
					la2 = i + t * as_ysca
					If LDhilight = 1 And j = LDrow Then
						G.DrawLine(MyPen2, h, i, lag, la2)
					Else
						G.DrawLine(MyPen1, h, i, lag, la2)
					End If
				End If
			End If
		Else 'Non-spherical surface
			If Math.Abs(Math.Abs(Rn(j, 1)) - 1) > 0.0000001 Then
				'Front side
				s = CLAPforPLot(j)
				R0 = CLAPforPLot(j + 1)
				t = s
				' BFLC, SAGZ at height s, gives this surface's rim x offset from h.
				Call SAGZ(j, t, 0#, BFLC, jlag)
				
				If s <= R0 Then
					' When Th(j) and BFLC share a sign, the rim moves to height R0 and is
					' recomputed. Otherwise a vertical step is drawn from s to R0 at the rim; with
					' s=8 and R0=10 it is 2*as_ysca pixels on each side.
					If (Th(j) > 0 And BFLC > 0) Or (Th(j) < 0 And BFLC < 0) Then
						t = R0
						Call SAGZ(j, t, 0#, BFLC, jlag)
						lag2 = h + BFLC * as_xsca
						la2 = i - t * as_ysca
						la = i + t * as_ysca
					Else
						la0 = i - s * as_ysca
						la2 = la0 - (R0 - s) * as_ysca
						lag2 = h + BFLC * as_xsca
						If LDhilight = 1 And j = LDrow Then
							G.DrawLine(MyPen2, lag2, la0, lag2, la2)
						Else
							G.DrawLine(MyPen1, lag2, la0, lag2, la2)
						End If
						lag0 = i + s * as_ysca
						la = lag0 + (R0 - s) * as_ysca
						lag2 = h + BFLC * as_xsca
						If LDhilight = 1 And j = LDrow Then
							G.DrawLine(MyPen2, lag2, lag0, lag2, la)
						Else
							G.DrawLine(MyPen1, lag2, lag0, lag2, la)
						End If
					End If
				Else
					' When s exceeds R0, vertical segments between heights R0 and s are drawn at
					' surface j+1's x instead.
					la0 = i - R0 * as_ysca
					la2 = i - s * as_ysca
					lag0 = i + R0 * as_ysca
					la = i + s * as_ysca
					lag2 = h + BFLC * as_xsca
					
					Call SAGZ(j + 1, R0, 0#, BFL2, jlag)
					lag = h + (Th(j) + BFL2) * as_xsca
					G.DrawLine(System.Drawing.Pens.Black, lag, la0, lag, la2)
					G.DrawLine(System.Drawing.Pens.Black, lag, lag0, lag, la)
				End If
				
				' Horizontal lines join this surface's rim at lag2 to surface j+1 at the rim
				' heights la2 and la.
				Call SAGZ(j + 1, R0, 0#, BFL2, jlag)
				lag = h + (Th(j) + BFL2) * as_xsca
				G.DrawLine(System.Drawing.Pens.Black, lag2, la2, lag, la2)
				G.DrawLine(System.Drawing.Pens.Black, lag2, la, lag, la)
			Else
				' Edges are drawn against j-1 only when s >= R0; in every case t = R0 sets the
				' height the curve below reaches.
				If Math.Abs(Math.Abs(Rn(j - 1, 1)) - 1) > 0.0000001 Then
					s = CLAPforPLot(j - 1)
					R0 = CLAPforPLot(j)
					t = R0
					Call SAGZ(j, R0, 0#, BFL2, jlag)
					
					If s >= R0 Then
						If (Th(j - 1) > 0 And BFL2 < 0) Or (Th(j - 1) < 0 And BFL2 > 0) Then
							Call SAGZ(j, R0, 0#, BFL2, jlag)
							lag = h + BFL2 * as_xsca
							la0 = i + R0 * as_ysca
							la2 = i + s * as_ysca
							If LDhilight = 1 And j = LDrow Then
								G.DrawLine(MyPen2, lag, la0, lag, la2)
							Else
								G.DrawLine(MyPen1, lag, la0, lag, la2)
							End If
							lag0 = i - R0 * as_ysca
							la = i - s * as_ysca
							If LDhilight = 1 And j = LDrow Then
								G.DrawLine(MyPen2, lag, lag0, lag, la)
							Else
								G.DrawLine(MyPen1, lag, lag0, lag, la)
							End If
						Else
							la0 = i - R0 * as_ysca
							la2 = la0 - (s - R0) * as_ysca
							lag = h + BFL2 * as_xsca
							If LDhilight = 1 And j = LDrow Then
								G.DrawLine(MyPen2, lag, la0, lag, la2)
							Else
								G.DrawLine(MyPen1, lag, la0, lag, la2)
							End If
							lag0 = i + R0 * as_ysca
							la = lag0 + (s - R0) * as_ysca
							lag = h + BFL2 * as_xsca
							If LDhilight = 1 And j = LDrow Then
								G.DrawLine(MyPen2, lag, lag0, lag, la)
							Else
								G.DrawLine(MyPen1, lag, lag0, lag, la)
							End If
						End If
						Call SAGZ(j - 1, s, 0#, BFLC, jlag)
						lag2 = h + (-Th(j - 1) + BFLC) * as_xsca
						G.DrawLine(System.Drawing.Pens.Black, lag2, la2, lag, la2)
						G.DrawLine(System.Drawing.Pens.Black, lag2, la, lag, la)
					End If
				Else
					t = CLAPforPLot(j)
				End If
			End If
			
			' The curve covers heights 0 to t in 100 steps of u, so t=5 gives u=0.05. Subtracting
			' the previous SAGZ value s while h advances keeps each point at the original h plus
			' BFL(r)*as_xsca. Segments below COBS(j) are not drawn, but the positions still
			' advance.
			u = t / 100
			la0 = i
			la = i
			R1 = Rd(j)
			r = 0
			s = 0
			For MAT = 1 To 100 Step 1
				r = r + u
				Call SAGZ(j, r, 0#, BFL, jlag)
				lag = h + (BFL - s) * as_xsca
				la2 = i - r * as_ysca
				lag2 = i + r * as_ysca
				
				If r >= COBS(j) Then
					If LDhilight = 1 And j = LDrow Then
						G.DrawLine(MyPen2, h, la0, lag, la2)
					Else
						G.DrawLine(MyPen1, h, la0, lag, la2)
					End If
					If LDhilight = 1 And j = LDrow Then
						G.DrawLine(MyPen2, h, la, lag, lag2)
					Else
						G.DrawLine(MyPen1, h, la, lag, lag2)
					End If
				End If
				s = BFL
				h = lag
				la0 = la2
				la = lag2
			Next MAT
		End If
		
		' Invalidate makes the picture box repaint from the updated bitmap.
		G.Dispose()
		MyFont.Dispose()
		MyBrush.Dispose()
		MyPen1.Dispose()
		MyPen2.Dispose()
		DrawP.Invalidate()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		Exit Sub
ErrRtn: 
		G.Dispose()
		MyFont.Dispose()
		MyBrush.Dispose()
		' The pens are checked because the error may have arisen while they were being created.
		If MyPen1 IsNot Nothing Then MyPen1.Dispose()
		If MyPen2 IsNot Nothing Then MyPen2.Dispose()
		DrawP.Invalidate()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub
	''' <summary>
	''' Draws every surface in the selected range, then optionally surface Msurf; any error is
	''' reported in a message box.
	''' </summary>
	Private Sub DrawLensData()
		Dim i As Short
		Dim xl1, xheight, ymid, k, t, ys, SumDST As Double
		
		On Error GoTo ErrRtn
		
		xheight = as_yzero
		xl1 = as_yzero - (as_ydmax - as_ydmin) * as_ysca
		t = as_xzero
		' k is the pixel x of as_xdmax, the right edge used to clip the extra surface below.
		k = as_xzero + (as_xdmax - as_xdmin) * as_xsca
		ymid = (xheight + xl1) * 0.5
		
		For i = LenStaSurf To LenEndSurf
			' CalcTTL fills SumDST for surfaces LenStaSurf through i; as_xzero=50, SumDST=20,
			' as_xdmin=0, as_xsca=4 gives t=130, and ys is the row for data height 0.
			Call CalcTTL(SumDST, LenStaSurf, i) 'Calculation of SumDST
			t = as_xzero + (SumDST - as_xdmin) * as_xsca
			ys = as_yzero - (0 - as_ydmin) * as_ysca
			Call DrawEachSurf(i, t, ys)
		Next i
		
		'@BFD position
		If LenEndSurf = Msurf - 1 Then
			If LenAfter >= Math.Abs(Th(Msurf - 1)) Then
				Call CalcTTL(SumDST, LenStaSurf, Msurf) 'Calculation of SumDST
				t = as_xzero + (SumDST - as_xdmin) * as_xsca
				ys = as_yzero - (0 - as_ydmin) * as_ysca
				If t <= k And t >= as_xzero Then
					Call DrawEachSurf(Msurf, t, ys)
				End If
			End If
		End If
		Exit Sub
		
ErrRtn: 
		' Error 6 is the Visual Basic overflow error, which gets its own message; text is English
		' when Language is "ENG", otherwise Japanese.
		If Language = "ENG" Then
			If Err.Number = 6 Then
				MsgBox("Over flow  (Scheme LensDrawG --DrawLensData)", MsgBoxStyle.OKOnly, AppName)
			Else
				MsgBox("（LensDrawG --Scheme DrawLensData Error#" & Err.Number & "  " & Err.Description, MsgBoxStyle.OKOnly, AppName)
				Err.Clear()
			End If
		Else
			If Err.Number = 6 Then
				MsgBox("レンズ描画中にオーバーフローしました。（Scheme LensDrawG --DrawLensData)", MsgBoxStyle.OKOnly, AppName)
			Else
				MsgBox("（Scheme LensDrawG --DrawLensData）エラー #" & Err.Number & "  " & Err.Description, MsgBoxStyle.OKOnly, AppName)
			End If
		End If
	End Sub
End Class
