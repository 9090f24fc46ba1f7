' Draws the background of the surface plot into DrawP's bitmap and sets the scale that later
' drawing uses. It works out a plotted half-height for each surface, the axial position of each
' surface, and a horizontal range padded by a length before and after the surfaces. It then picks
' one common scale for both axes. The results are left in the shared as_* fields and in
' ComAnalysis (CLAPforPLot, Thz, LenBefore, LenAfter, LenSca). The picture is cleared to white and
' gets only a dashed axis line and a labelled scale bar.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form

	Private Sub DrawBase()
        Dim MDsurf As Double

        Dim ASL_ZP As Double
        ' Graphics.FromImage needs an image, so a bitmap the size of the picture is created once;
        ' an existing bitmap is reused at whatever size it has.
        If DrawP.Image Is Nothing Then
            DrawP.Image = New Bitmap(DrawP.Width, DrawP.Height)
        End If

        Dim iLens As Short
        Dim KMDsurf As Short
        Dim KASL_ZP As Short
        Dim draX, draY, Rp As Double
        Dim RpS As String
        Dim ScaleX, ScaleBarLen, LineX As Double
        Dim TxtX, TxtY As Single
        Dim X1, Y1, X2, Y2 As Single
        Dim BarY, BarY2 As Double
        Dim ZMax, ZMin, DdMax, ZSa As Double
        Dim LensLZ, LensRZ As Double
        Dim LsTmp, LeTmp As Short
        Dim DevimaxLen, DevimaxZ As Double

		Dim g As System.Drawing.Graphics
		g = System.Drawing.Graphics.FromImage(DrawP.Image)
		Dim myFont As System.Drawing.Font
		myFont = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
		
		Dim objBrush As New SolidBrush(System.Drawing.Color.Black)
		
		Dim dSiz As System.Drawing.SizeF
		
		dSiz = New System.Drawing.SizeF()

		On Error GoTo ErrorHandle

		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		' The origin is set 10% in from the left and 90% down, plus the move offsets; the vertical
		' origin is replaced further down once the scale is known.
		as_xzero = DrawP.Width * 0.1 + as_xzero_move
		as_yzero = DrawP.Height * 0.9 + as_yzero_move
		
		KMDsurf = ComAnalysis.LenStaSurf
		' A start surface of 0 becomes 1, so the loops and the Th(LenStaSurf - 1) lookups further
		' down stay at index 0 or above.
		If KMDsurf = 0 Then ComAnalysis.LenStaSurf = 1
		MDsurf = DEFINI.Clap(ComAnalysis.LenStaSurf)
		'Calclation of the value of the length
		'   (Data preparation for drawing the length of each side for drawing)
		'(描写するための各面の長さを描写するためのデータを作成する。)
		
		For iLens = ComAnalysis.LenStaSurf To ComAnalysis.LenEndSurf
			Rp = DEFINI.Clap(iLens)
			' SAGZ is checked at the clear aperture, and when it returns KASL_ZP = 1 the plotted
			' height falls back to |Rd| of the surface. MDsurf keeps the largest height, which
			' later sets the vertical range.
			ComAnalysis.SAGZ(iLens, Rp, 0.0#, ASL_ZP, KASL_ZP)
			If KASL_ZP = 1 Then
				Rp = Math.Abs(DEFINI.Rd(iLens))
			End If
			ComAnalysis.CLAPforPLot(iLens) = Rp
			
			If MDsurf < Rp Then
				MDsurf = Rp
			End If
        Next 

		' When the range ends at Msurf - 1, surface Msurf also gets a height, taken straight from
		' Clap without the SAGZ check.
		If ComAnalysis.LenEndSurf = DEFINI.Msurf - 1 Then
			ComAnalysis.CLAPforPLot(DEFINI.Msurf) = DEFINI.Clap(DEFINI.Msurf)
			If MDsurf < ComAnalysis.CLAPforPLot(DEFINI.Msurf) Then
				MDsurf = ComAnalysis.CLAPforPLot(DEFINI.Msurf)
			End If
		End If
		For iLens = ComAnalysis.LenStaSurf To ComAnalysis.LenEndSurf - 1
			' This step skips pairs where |Rn(i,1)| equals 1 within 1E-7. Where the curvature goes
			' from cv >= 0 to a following cv <= 0 and the first height is not smaller, the next
			' surface is raised to match. For example, heights 12 and 10 become 12 and 12.
			If Math.Abs(Math.Abs(DEFINI.Rn(iLens, 1)) - 1#) > 0.0000001 Then
                ZMax = ComAnalysis.CLAPforPLot(iLens)
                ZMin = ComAnalysis.CLAPforPLot(iLens + 1)

                If 0.0# <= DEFINI.cv(iLens) And DEFINI.cv(iLens + 1) <= 0.0# Then 'if the sign of curvature of each face is different
					If ZMax >= ZMin Then          'In the case that the direction of the curvature is concave surface
						ComAnalysis.CLAPforPLot(iLens + 1) = ZMax
					End If
				End If
			End If
		Next 
		
		'Calculation of the min & max value of Z coordinate, devis min & max value, and obtain the scale
		'   (Z座標の最大値（最小値）,ずれ量の最大値（最小値)を求め、縮尺を求める)
		LensLZ = 0.0#
		LensRZ = 0.0#
		
		ZMin = 0.0#
		
		LsTmp = ComAnalysis.LenStaSurf
		LeTmp = ComAnalysis.LenStaSurf
		' Thz holds each surface's axial position as a running sum of Th, starting from 0. For
		' example, Th = 5, -8, 4 gives 0, 5, -3, 1. LensRZ ends at 5 with LeTmp on the second
		' surface, and LensLZ ends at -3 with LsTmp on the third. Neither passes 0 in the wrong
		' direction, and both indexes default to the start surface.
		ComAnalysis.Thz(ComAnalysis.LenStaSurf) = 0.0#
		For KMDsurf = ComAnalysis.LenStaSurf To ComAnalysis.LenEndSurf - 1
			ZMin = ZMin + DEFINI.Th(KMDsurf)
			ComAnalysis.Thz(KMDsurf + 1) = ZMin
			If LensRZ < ZMin Then
				LensRZ = ZMin
				LeTmp = KMDsurf + 1
			End If
			If ZMin < LensLZ Then
				LensLZ = ZMin
				LsTmp = KMDsurf + 1
			End If
		Next 
		
		'Standard length of the left end side and right end side that is set by ComAnalysis.LenStaSurf and ComAnalysis.LenEndSurf
		'   (ComAnalysis.LenStaSurf,ComAnalysis.LenEndSurfにより設定される左端、右端からの標準長)
		ComAnalysis.LenBefore = ComAnalysis.LenBeforeU
		' A user length of 0 means it is derived: half the start height by default. If the start
		' surface is 1, |Th(0)| is used when it is below 2000, and MDsurf is used otherwise.
		If ComAnalysis.LenBeforeU = 0 Then
			DdMax = ComAnalysis.CLAPforPLot(ComAnalysis.LenStaSurf)
			ComAnalysis.LenBefore = DdMax * 0.5
			ZMax = 2000
			If ComAnalysis.LenStaSurf = 1 And Math.Abs(DEFINI.Th(0)) < ZMax Then ComAnalysis.LenBefore = Math.Abs(DEFINI.Th(0))
			If ComAnalysis.LenStaSurf = 1 And Math.Abs(DEFINI.Th(0)) >= ZMax Then ComAnalysis.LenBefore = MDsurf
		End If
		
		ComAnalysis.LenAfter = ComAnalysis.LenAfterU
		' The after-length defaults to half the end height. When the range reaches Msurf - 1 and
		' that thickness is below 1E8, |Th(Msurf - 1)| is used instead.
		If ComAnalysis.LenAfterU = 0 Then
			DdMax = ComAnalysis.CLAPforPLot(ComAnalysis.LenEndSurf)
			ComAnalysis.LenAfter = DdMax * 0.5
			ZMax = 100000000.0#
			If ComAnalysis.LenEndSurf = DEFINI.Msurf - 1 And Math.Abs(DEFINI.Th(DEFINI.Msurf - 1)) < ZMax Then ComAnalysis.LenAfter = Math.Abs(DEFINI.Th(DEFINI.Msurf - 1))
		End If
		
		'Decide the maximum/minimum value in Z,ずれ量（次数1)(as_xdmax)
		' and the maximum value of the value of the deviation(order 4) are decided(as_ydmax)
		'   (Z座標での最小値（次数2),ずれ量(次数4)の最大値を決める)
        as_xdmin = LensLZ
        as_xdmax = LensRZ
        ' The sign of the thickness before the start decides the side: >= 0 pads leftward and < 0
        ' pads rightward. If the start is itself the extreme, the whole length is added; otherwise
        ' only the part that reaches past the extreme is added. For example, with min -3 and
        ' LenBefore 2, ZSa = 0 - 2 + 3 = 1 and the min stays; with LenBefore 5, ZSa = -2 and the
        ' min becomes -5.
        If DEFINI.Th(ComAnalysis.LenStaSurf - 1) >= 0 And LsTmp = ComAnalysis.LenStaSurf Then as_xdmin = as_xdmin - Math.Abs(ComAnalysis.LenBefore)
        If DEFINI.Th(ComAnalysis.LenStaSurf - 1) >= 0 And LsTmp <> ComAnalysis.LenStaSurf Then
            ZSa = ComAnalysis.Thz(ComAnalysis.LenStaSurf) - Math.Abs(ComAnalysis.LenBefore) - ComAnalysis.Thz(LsTmp)
            If ZSa > 0 Then
                as_xdmin = as_xdmin
            Else
                as_xdmin = as_xdmin + ZSa
            End If
        End If
        If DEFINI.Th(ComAnalysis.LenStaSurf - 1) < 0 And LeTmp = ComAnalysis.LenStaSurf Then as_xdmax = as_xdmax + Math.Abs(ComAnalysis.LenBefore)
        If DEFINI.Th(ComAnalysis.LenStaSurf - 1) < 0 And LeTmp <> ComAnalysis.LenStaSurf Then
            ZSa = Math.Abs(ComAnalysis.LenBefore) + ComAnalysis.Thz(ComAnalysis.LenStaSurf) - ComAnalysis.Thz(LeTmp)
            If ZSa > 0 Then
                as_xdmax = as_xdmax + ZSa
            Else
                as_xdmax = as_xdmax
            End If
        End If
        ' The after-length is applied the same way from the end surface, with the side chosen by
        ' the sign of Th(LenEndSurf).
        If DEFINI.Th(ComAnalysis.LenEndSurf) >= 0 And LeTmp = ComAnalysis.LenEndSurf Then as_xdmax = as_xdmax + Math.Abs(ComAnalysis.LenAfter)
        If DEFINI.Th(ComAnalysis.LenEndSurf) >= 0 And LeTmp <> ComAnalysis.LenEndSurf Then
            ZSa = ComAnalysis.Thz(ComAnalysis.LenEndSurf) + Math.Abs(ComAnalysis.LenAfter) - ComAnalysis.Thz(LeTmp)
            If ZSa > 0 Then
                as_xdmax = as_xdmax + ZSa
            Else
                as_xdmax = as_xdmax
            End If
        End If
        If DEFINI.Th(ComAnalysis.LenEndSurf) < 0 And LsTmp = ComAnalysis.LenEndSurf Then as_xdmin = as_xdmin - Math.Abs(ComAnalysis.LenAfter)
        If DEFINI.Th(ComAnalysis.LenEndSurf) < 0 And LsTmp <> ComAnalysis.LenEndSurf Then
            ZSa = ComAnalysis.Thz(ComAnalysis.LenEndSurf) - Math.Abs(ComAnalysis.LenAfter) - ComAnalysis.Thz(LsTmp)
            If ZSa > 0 Then
                as_xdmin = as_xdmin
            Else
                as_xdmin = as_xdmin + ZSa
            End If
        End If

        ' The vertical range is symmetric about the axis, at plus or minus the largest plotted
        ' height.
        as_ydmax = MDsurf
        as_ydmax = as_ydmax
        as_ydmin = -as_ydmax
		' In auto scale, x fits 80% of the width and y fits the full height, and both axes then
		' take the larger of the two scales. For example, width 500 with x span 50 gives 8, and
		' height 400 with y span 40 gives 10; both become 10.
		If ComAnalysis.LenSca = 0 Then
            as_xsca = 1.0#
            If (as_xdmax - as_xdmin) <> 0 Then
                as_xsca = DrawP.Width * 0.8 / (as_xdmax - as_xdmin) * ComAnalysis.DrawScaleFactor
            End If
            as_ysca = 1.0#
            If (as_ydmax - as_ydmin) <> 0# Then
                as_ysca = DrawP.Height / (as_ydmax - as_ydmin) * ComAnalysis.DrawScaleFactor
            End If

            If as_ysca > as_xsca Then
                as_xsca = as_ysca
            Else
                as_ysca = as_xsca
            End If

        Else
            ' In fixed scale, LenSca * 10 units span 80% of the width, and y uses the same scale.
            as_xsca = DrawP.Width * 0.8 / (ComAnalysis.LenSca * 10) * ComAnalysis.DrawScaleFactor
            as_ysca = as_xsca
        End If
        ' The vertical range is centred in the picture, with as_yzero as the pixel row of
        ' as_ydmin. For example, height 400, span 40 and scale 10 give 200 + 200 = 400.
        as_yzero = DrawP.Height * 0.5 + (as_ydmax - as_ydmin) * as_ysca * 0.5 + as_yzero_move

		
		'Drawing base make a frame
		'   (描画背景作成（枠）)
        g.Clear(System.Drawing.Color.White)

        ' DevimaxLen and DevimaxZ are the bottom and top pixel rows of the range; ZMax and ZMin
        ' are its left and right pixel columns.
        DevimaxLen = as_yzero
        DevimaxZ = as_yzero - (as_ydmax - as_ydmin) * as_ysca        'Deviation
        ZMax = as_xzero
		ZMin = as_xzero + (as_xdmax - as_xdmin) * as_xsca
		
        'Paper range
        X1 = as_xzero
        Y1 = as_yzero
        X2 = ZMin
        Y2 = as_yzero
        X1 = ZMin
        Y1 = as_yzero
        X2 = ZMin
        Y2 = DevimaxZ
        X1 = ZMin
        Y1 = DevimaxZ
        X2 = as_xzero
        Y2 = DevimaxZ
        X1 = as_xzero
        Y1 = DevimaxZ
        X2 = as_xzero
        Y2 = as_yzero
		
		Dim myPen As Pen
		myPen = New Pen(System.Drawing.Color.Black)
		myPen.Width = 1
		myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
		
		'Draw a zero line in the length of each side (dot-dash line)
		'   (各面の長さ０の線（点線）を描く)
		ASL_ZP = (DevimaxLen + DevimaxZ) * 0.5
        X1 = ZMax
        Y1 = ASL_ZP
        X2 = ZMin
        Y2 = ASL_ZP
        g.DrawLine(myPen, X1, Y1, X2, Y2)
        'Setting up of the length of the Bar. It is 10 percent of the width.
        '   (ScaleBarの長さを設定する。幅の10%とする。)
        If ComAnalysis.LenSca = 0 Then
            ' An auto bar is 10% of the x span divided by DrawScaleFactor, stored in both LenSca
            ' and LenScaOrigin. A nonzero LenSca is divided by the factor in place, so the stored
            ' value changes on every call.
            ScaleBarLen = (as_xdmax - as_xdmin) * 0.1 / ComAnalysis.DrawScaleFactor
            ComAnalysis.LenSca = ScaleBarLen
            ComAnalysis.LenScaOrigin = ComAnalysis.LenSca
        Else
            ComAnalysis.LenSca = ComAnalysis.LenSca / ComAnalysis.DrawScaleFactor
            ScaleBarLen = ComAnalysis.LenSca
        End If
        ' Values of 1000 or more, or below 0.001, use exponent form (2500 gives "2.500E+03");
        ' other values use three decimals (12.5 gives "12.500").
        If ScaleBarLen = 0 Then
            RpS = VB6.Format(ScaleBarLen, "0.000")
        Else
            If (Math.Abs(ScaleBarLen) >= 1000 Or Math.Abs(ScaleBarLen) < 0.001) Then
                RpS = VB6.Format(ScaleBarLen, "0.000E+00")
            Else
                RpS = VB6.Format(ScaleBarLen, "0.000")
            End If
        End If

        ' LSet pads or cuts the label to exactly 10 characters before it is measured.
        RpS = LSet(RpS, 10)

        'Add the message of a scale
        '   (スケール表示のメッセージを追加すル)
        dSiz = g.MeasureString(RpS, myFont)
        draX = dSiz.Width
        draY = dSiz.Height

        'Draw a bar
        '   (バーを描く)
        ScaleX = DrawP.Width - draX - draY * 6.0#
        BarY = DrawP.Height - (draY * 3.1)
        TxtX = ScaleX
        TxtY = BarY
        g.DrawString(RpS, myFont, System.Drawing.Brushes.Black, TxtX, TxtY)

        ' The bar uses the same as_xsca as the drawing, so 5 units at scale 10 span 50 pixels.
        LineX = ScaleX + ScaleBarLen * as_xsca
		BarY = DrawP.Height - (draY * 3.5#)
		BarY2 = BarY
		
		
		'Define Pen
		'    (ペンの定義)
		Dim myPen2 As Pen
		myPen2 = New Pen(System.Drawing.Color.Black)
		myPen2.Width = 1
		myPen2.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
		
        X1 = ScaleX
        Y1 = BarY
        X2 = LineX
        Y2 = BarY2
        g.DrawLine(myPen2, X1, Y1, X2, Y2)
        ' The end ticks run from 3.2 to 3.9 line heights above the bottom, crossing the bar at
        ' 3.5.
        BarY = DrawP.Height - (draY * 3.2)
		BarY2 = DrawP.Height - (draY * 3.9)
        X1 = ScaleX
        Y1 = BarY
        X2 = ScaleX
        Y2 = BarY2
        g.DrawLine(myPen2, X1, Y1, X2, Y2)
        X1 = LineX
        Y1 = BarY
        X2 = LineX
        Y2 = BarY2
        g.DrawLine(myPen2, X1, Y1, X2, Y2)

		g.Dispose()
		myFont.Dispose()
		objBrush.Dispose()
		myPen.Dispose()
		myPen2.Dispose()
		' Invalidate makes DrawP repaint with the new bitmap.
		DrawP.Invalidate()
		
        Cursor.Current = System.Windows.Forms.Cursors.Default
		Exit Sub

' The handler restores the cursor and frees the drawing objects; the pens are checked first
' because an error can come before they exist. Err 6 is overflow, and the message language follows
' ComAnalysis.Language, with "ENG" giving English and any other value giving Japanese.
ErrorHandle: 
        Cursor.Current = System.Windows.Forms.Cursors.Default
        g.Dispose()
        myFont.Dispose()
        objBrush.Dispose()
        If myPen IsNot Nothing Then myPen.Dispose()
        If myPen2 IsNot Nothing Then myPen2.Dispose()
        If ComAnalysis.Language = "ENG" Then
            If (Err.Number = 6) Then
                MsgBox("Over flow  (LensDrawG --DrawBase)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("（LensDrawG --DrawBase）Error#" & CStr(Err.Number), MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        Else
            If (Err.Number = 6) Then
                MsgBox("オーバーフローしました。（LensDrawG --DrawBase)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("（LensDrawG --DrawBase）エラー #" & CStr(Err.Number), MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        End If
        Exit Sub
    End Sub

End Class
