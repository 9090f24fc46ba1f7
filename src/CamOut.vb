' Draws a cam development chart into the bitmap behind DrawP: a scaled frame, a template path from
' Astep, the cam path from Cstep moved to its start position, an Fstep path when InnerFlag is 1,
' and dimension labels. PrinCamG2 reads form-wide state (the step arrays, NstepV, CamTypeV,
' InnerFlag, and dimensions such as gaikei, kaitenkaku and CamHabaV) and writes ShiftX and ShiftY.
' It widens SstepV and EstepV to five steps past each end while drawing and restores them before
' returning. The template and cam paths are each drawn as a centreline with two groove walls at
' half the groove width and round caps at both ends. NstepV must be nonzero and the arrays filled
' before it runs; it ends by invalidating DrawP so the new image is shown.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Public Class CamOut
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Astep, Cstep and Xstep, and Fstep when InnerFlag is 1, are read at indices from -5 up to
	''' NstepV+5, so they must accept that whole range.
	''' </summary>
	Private Sub PrinCamG2()
		Dim syuF As System.Drawing.Font
		Dim syuP As System.Drawing.SolidBrush
		Dim syuPn As Pen
		Dim syuPnDash As Pen
		Dim syuG As Graphics

		Dim Sizu As System.Drawing.SizeF
		Sizu = New System.Drawing.SizeF

        ' An existing image is reused and cleared first, so no earlier chart shows through.
        If DrawP.Image Is Nothing Then
            DrawP.Image = New System.Drawing.Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
        End If

        ' All drawing goes to the bitmap rather than the screen; DrawP only shows the result after
        ' the Invalidate at the end.
        syuG = Graphics.FromImage(DrawP.Image)
        syuG.Clear(System.Drawing.Color.White)
		syuF = New System.Drawing.Font("ＭＳ 明朝", 9, System.Drawing.FontStyle.Regular)
		syuP = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
		' The 5-pixel pen is used only once, dashed, for the θ arc near the end.
		syuPn = New Pen(System.Drawing.Color.Black, 5)
		syuPnDash = New Pen(System.Drawing.Color.Black)
		syuPnDash.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash

        Dim SstepVsv, EstepVsv As Short
        SstepVsv = SstepV
        EstepVsv = EstepV

        ' Widen the drawn range to five steps before 0 and five after NstepV. Both loops run i
        ' from SstepV+1 to EstepV, so with NstepV = 100 they cover segments -5..-4 through
        ' 104..105. The saved values are put back at the end.
        SstepV = -5
        EstepV = NstepV + 5

        If NanameCheck = 1 Then

        End If


        Dim xst, xyaxe, yyaxe, xax, yax As Single

        Dim i, j As Integer
        Dim mojisaiz As String
        Dim mojiHeight As String
        Dim mojiWidth As Single
        Dim mojisizeH, mojisizeW As Single
        Dim angxst As Single

        xyaxe = 70    'x軸原点
        yyaxe = 50    'y軸原点
        Dim th1tate, th2tate, th3tate As Integer
        th1tate = Th1V
        th2tate = Th2V
        th3tate = Th3V

        Dim ysaisyo, ysaidai As Single
        Dim Ystepsaisyo, Ystepsaidai As Single
        ' Scan Cstep(0..NstepV) for its largest and smallest value, seeding both with Cstep(1);
        ' ysaisyo holds the spread between them.
        Ystepsaisyo = Cstep(1)
        Ystepsaidai = Cstep(1)
        For i = 0 To NstepV
            If Ystepsaidai < Cstep(i) Then
                Ystepsaidai = Cstep(i)
            End If
            If Ystepsaisyo >= Cstep(i) Then
                Ystepsaisyo = Cstep(i)
            End If
        Next i
        ysaisyo = Ystepsaidai - Ystepsaisyo
        Dim ysaisyoF As Single
        ysaisyoF = 0
        Dim Fstepsaidai As Single

        ' With InnerFlag = 1 the same scan runs on Fstep. FstepsaidaiF ends as the largest value
        ' and Fstepsaidai as the smallest, and ysaisyoF is their difference, used below to place
        ' the Fstep path.
        If InnerFlag = 1 Then
            Fstepsaidai = Fstep(1)
            Dim FstepsaidaiF As Single

            FstepsaidaiF = Fstep(1)
            For i = 0 To NstepV
                If FstepsaidaiF < Fstep(i) Then
                    FstepsaidaiF = Fstep(i)
                End If

                If Fstepsaidai >= Fstep(i) Then
                    Fstepsaidai = Fstep(i)
                End If
            Next i
            ysaisyoF = FstepsaidaiF - Fstepsaidai
        End If


        ' ShiftY is the start height above UcamStartDV. It stays 0 when UcamStartV is 0 or when
        ' the difference is negative.
        ShiftY = 0
        If UcamStartV <> 0 Then
            ShiftY = UcamStartV - UcamStartDV
        End If
        If ShiftY <= 0 Then
            ShiftY = 0
        End If

        Dim ySysyou, ax, ay, bx, cx, rx As Single
        '時計で回す     　　計算用プログラム
        ySysyou = YsaidaiJissunV
        ysaidai = DrawP.Height - 60 - 20
        ax = (ysaidai) / ySysyou
        ay = ax
        bx = gaikei * pai * kaitenkaku / 360
        cx = bx * ay
        rx = DrawP.Width - 100 - 10
        ShiftX = Math.Abs(UcamStartxV)
        ' If the path plus the horizontal start offset would not fit in DrawP.Width minus 110
        ' pixels, both scales shrink to fit the width and the chart height follows. Example:
        ' height 480, width 640, YsaidaiJissunV 20, gaikei 40, kaitenkaku 90 and offset 0 give ax
        ' = 400/20 = 20 and bx ≈ 31.416, so cx ≈ 628 > 530; ay becomes 530/31.416 ≈ 16.87 and
        ' ysaidai ≈ 337.
        If cx + ShiftX * ay > rx Then
            ay = rx / (bx + ShiftX)
            cx = bx * ay
            ax = ay
            ysaidai = ySysyou * ax
        End If
        ' A negative start offset would put the cam path's start left of the frame, so the origin
        ' moves right by that offset in pixels.
        If UcamStartxV < 0 Then
            xyaxe = xyaxe + ShiftX * ay
        End If
		' Horizontal distance in mm per step: the arc length bx split into NstepV equal steps.
		xst = bx / NstepV  '角度1度の時の移動量
        xax = DrawP.Width
        yax = DrawP.Height

        ' Outer border of the whole image, 10 pixels in from the sides and bottom and 30 from the
        ' top.
        syuG.DrawLine(Pens.Black, 10, 30, DrawP.Width - 10, 30)
        syuG.DrawLine(Pens.Black, DrawP.Width - 10, 30, DrawP.Width - 10, DrawP.Height - 10)
        syuG.DrawLine(Pens.Black, DrawP.Width - 10, DrawP.Height - 10, 10, DrawP.Height - 10)
        syuG.DrawLine(Pens.Black, 10, DrawP.Height - 10, 10, 30)

        syuG.DrawLine(Pens.Black, xyaxe, yyaxe, xyaxe + cx, yyaxe)               '外枠描画
		syuG.DrawLine(Pens.Black, xyaxe + cx, yyaxe, xyaxe + cx, yyaxe + ysaidai)
		syuG.DrawLine(Pens.Black, xyaxe + cx, yyaxe + ysaidai, xyaxe, yyaxe + ysaidai)
		syuG.DrawLine(Pens.Black, xyaxe, yyaxe, xyaxe, yyaxe + ysaidai)
        Dim yyaxeKyokusen As Single
        ' For CamTypeV 2 without InnerFlag, steps after NstepBV are placed from this x pixel,
        ' BtenXV mm from the origin, advancing DeltaKyokusen mm per step instead of xst.
        If InnerFlag = 0 Then
            yyaxeKyokusen = BtenXV * ay + xyaxe
        End If

        Dim xst1, xst2, ystlinex, ystlinex2 As Single
        Dim toxy, toyx, toys As Single
        Dim angfx As Single    '傾き用変数
        Dim jx1, jx2, jx As Single
        Dim radx, rady, radr As Single
        Dim kakkouWidth As Single
        Dim Lbtx1, Lbty1, Lbtx2, Lbty2 As Single
        Dim hox1, hoy1, hox2, hoy2 As Single

        ' Template path from Astep. Each step's x comes from Xstep when InnerFlag is 1, from the
        ' even spacing xst, or, for CamTypeV 2 beyond NstepBV, from the spacing DeltaKyokusen. y
        ' grows downward with Astep.
        For i = SstepV + 1 To EstepV
            If InnerFlag = 1 Then
                xst1 = (Xstep(i - 1) * ay + xyaxe)
                xst2 = (Xstep(i) * ay + xyaxe)

            ElseIf (CamTypeV <> 2) Or (i <= NstepBV) Then
                xst1 = (i - 1) * xst * ay + xyaxe
                xst2 = i * xst * ay + xyaxe
            Else
                xst1 = ((i - 1) - NstepBV) * DeltaKyokusen * ay + yyaxeKyokusen
                xst2 = ((i) - NstepBV) * DeltaKyokusen * ay + yyaxeKyokusen
            End If

            ystlinex = Astep(i - 1) * ax + yyaxe
            ystlinex2 = Astep(i) * ax + yyaxe
			syuG.DrawLine(Pens.Black, xst1, ystlinex, xst2, ystlinex2)          '雛型描画

            ' The segment line is toxy*x + toyx*y + toys = 0, with toxy = dy and toyx = -dx. angfx
            ' = -dx/dy is the slope of the perpendicular through the segment end. Lbtx1 and Lbtx2
            ' solve for the two points on that perpendicular whose distance from the segment line
            ' is plus or minus CamHabaV/2 in pixels; these are the groove walls.
            toxy = ystlinex2 - ystlinex
            toyx = xst1 - xst2
            toys = -xst1 * (ystlinex2 - ystlinex) + ystlinex * (xst2 - xst1)
            ' A horizontal segment has dy = 0, which would divide by zero, so its wall points are
            ' placed straight above and below the end point instead.
            If toxy = 0 Then
                angfx = 0
                Lbtx1 = xst2
                Lbty1 = ystlinex2 - CamHabaV / 2 * ax
                Lbtx2 = xst2
                Lbty2 = ystlinex2 + CamHabaV / 2 * ax
            Else
            angfx = toyx / toxy
            '最低位置が回転軸のとき
			Lbtx1 = CamHabaV / 2 * ay * Math.Sqrt(toxy * toxy + toyx * toyx) - toys - toyx * (ystlinex2 - angfx * xst2)
			Lbtx1 = Lbtx1 / (toxy + toyx * angfx)
			Lbty1 = angfx * Lbtx1 + ystlinex2 - angfx * xst2


			Lbtx2 = -CamHabaV / 2 * ay * Math.Sqrt(toxy * toxy + toyx * toyx) - toys - toyx * (ystlinex2 - angfx * xst2)
			Lbtx2 = Lbtx2 / (toxy + toyx * angfx)
			Lbty2 = angfx * Lbtx2 + ystlinex2 - angfx * xst2
            End If
			' On the first segment there is no previous step, so the start wall points are
			' computed the same way on the perpendicular through the start point. Later steps
			' reuse the previous end points, copied at the bottom of the loop.
			If i = SstepV + 1 Then
                toxy = ystlinex2 - ystlinex
                toyx = xst1 - xst2

                toys = -xst1 * (ystlinex2 - ystlinex) + ystlinex * (xst2 - xst1)
                If toxy = 0 Then
                    angfx = 0
                    hox1 = xst1
                    hoy1 = ystlinex - CamHabaV / 2 * ax
                    hox2 = xst1
                    hoy2 = ystlinex + CamHabaV / 2 * ax
                Else
                angfx = toyx / toxy
                hox1 = CamHabaV / 2 * ay * Math.Sqrt(toxy * toxy + toyx * toyx) - toys - toyx * (ystlinex - angfx * xst1)
                hox1 = hox1 / (toxy + toyx * angfx)
                hoy1 = angfx * hox1 + ystlinex - angfx * xst1

                hox2 = -CamHabaV / 2 * ay * Math.Sqrt(toxy * toxy + toyx * toyx) - toys - toyx * (ystlinex - angfx * xst1)
                hox2 = hox2 / (toxy + toyx * angfx)
                hoy2 = angfx * hox2 + ystlinex - angfx * xst1
                End If
            End If
			' Each wall runs from the previous step's wall point to this one, so the walls follow
			' the path as a chain of straight pieces.
			syuG.DrawLine(Pens.Black, hox1, hoy1, Lbtx1, Lbty1)

			syuG.DrawLine(Pens.Black, hox2, hoy2, Lbtx2, Lbty2)         'カム溝幅描画

			' Round cap at the path start: a half circle of half the groove width, with start
			' angle -rady degrees and sweep -180 degrees. For a horizontal segment (angfx 0), rady
			' is π/2, so the arc runs from the top round the left to the bottom, closing the
			' groove's left end.
			If i = SstepV + 1 Then
                radx = CamHabaV / 2 * ay
                rady = -Math.Atan(angfx) + pai
                If angfx = 0 Then
                    rady = -pai / 2 + pai
                End If
                If angfx < 0 Then
                    rady = -Math.Atan(angfx)
                End If
                radr = rady + pai
				syuG.DrawArc(Pens.Black, xst1 - radx, ystlinex - radx, radx * 2, radx * 2, CSng(-rady * 180 / pai), CSng((rady - radr) * 180 / pai))
			End If

            ' Matching cap at the path end. With angfx 0, rady is 3π/2, so the arc starts at the
            ' bottom and runs round the right side to the top.
            If i = EstepV Then    'カム山描画
                radx = CamHabaV / 2 * ay
                rady = -Math.Atan(angfx) + 2 * pai
                If angfx = 0 Then
                    rady = -pai / 2 + 2 * pai
                End If
                If angfx < 0 Then
                    rady = -Math.Atan(angfx) + pai
                End If
                radr = rady - pai
				syuG.DrawArc(Pens.Black, xst2 - radx, ystlinex2 - radx, radx * 2, radx * 2, CSng(-rady * 180 / pai), CSng((radr - rady) * 180 / pai))
			End If
			' This end's wall points become the next step's start points.
			hox1 = Lbtx1
			hox2 = Lbtx2
			hoy1 = Lbty1
			hoy2 = Lbty2
        Next
		' Cam path from Cstep. Its origin (cxst, cyst) is the start position UcamStartxV,
		' UcamStartV converted to pixels, and Cstep is subtracted so that larger values rise on
		' the chart.
		Dim cxst, cyst As Single
        cxst = xyaxe
        cyst = UcamStartV * ax + yyaxe
        cxst = UcamStartxV * ay + xyaxe
        If InnerFlag = 0 Then
        ' The curved-section start is shifted by the same start offset as the rest of the cam
        ' path.
        yyaxeKyokusen = (UcamStartxV + BtenXV) * ay + xyaxe
        End If
        For i = SstepV + 1 To EstepV

            If InnerFlag = 1 Then
                xst1 = (Xstep(i - 1) * ay + cxst)
                xst2 = (Xstep(i) * ay + cxst)
            ElseIf (CamTypeV <> 2) Or (i <= NstepBV) Then
                xst1 = (i - 1) * xst * ay + cxst
                xst2 = i * xst * ay + cxst
            Else
                xst1 = ((i - 1) - NstepBV) * DeltaKyokusen * ay + yyaxeKyokusen
                xst2 = ((i) - NstepBV) * DeltaKyokusen * ay + yyaxeKyokusen
            End If

            ystlinex = (-Cstep(i - 1)) * ax + cyst
            ystlinex2 = (-Cstep(i)) * ax + cyst

			syuG.DrawLine(Pens.Black, xst1, ystlinex, xst2, ystlinex2)

            ' A peak or valley is where the step-to-step change flips sign, making the product of
            ' the two neighbouring changes negative; a flat neighbour gives 0 and no label.
            ' Example: Cstep values 1.0, 1.5, 1.2 give changes -0.5 and 0.3, product -0.15, so
            ' step i is labelled with SugakuMinus times -(Cstep(i) - Cstep(0)). Stopping at
            ' EstepV-1 keeps Cstep(i+1) inside the drawn range.
            If i <= EstepV - 1 Then
                jx1 = -(Cstep(i) - Cstep(i - 1))
                jx2 = -(Cstep(i + 1) - Cstep(i))
                jx = jx1 * jx2
                Dim pjsinth2 As Single

                If jx < 0 Then
                    pjsinth2 = -(Cstep(i) - Cstep(0))


                    Dim pjstep As Short
                    Dim pjstring As String
                    Dim pjstring2 As String

                    pjstep = i
                    pjstring = VB6.Format(SugakuMinus * pjsinth2, "##0.000")
                    pjstring2 = VB6.Format(pjstep, "###0")
                    ' The label is centred on the point and pushed down 1 pixel when the value is
                    ' positive, or one text height when it is zero or negative.
                    If pjsinth2 > 0 Then
                        kakkouWidth = 1
                    End If
                    sizu = syuG.MeasureString("ﾋﾟｰｸ移動量:" & pjstring & "mm" & "(" & pjstring2 & "ｽﾃｯﾌﾟ)", syuF)
                    If pjsinth2 <= 0 Then
                        kakkouWidth = sizu.Height
                    End If
                    mojiWidth = sizu.Width
                    syuG.DrawString("ﾋﾟｰｸ移動量:" & pjstring & "mm" & "(" & pjstring2 & "ｽﾃｯﾌﾟ)", syuF, Brushes.Black, xst2 - mojiWidth / 2, ystlinex2 + kakkouWidth)

                End If

            End If
            ' Groove walls and end caps for the cam path, computed exactly as for the template
            ' path above.
            toxy = ystlinex2 - ystlinex
            toyx = xst1 - xst2
            toys = -xst1 * (ystlinex2 - ystlinex) + ystlinex * (xst2 - xst1)
            If toxy = 0 Then
                angfx = 0
                Lbtx1 = xst2
                Lbty1 = ystlinex2 - CamHabaV / 2 * ax
                Lbtx2 = xst2
                Lbty2 = ystlinex2 + CamHabaV / 2 * ax

            Else
                angfx = toyx / toxy
                Lbtx1 = CamHabaV / 2 * ay * Math.Sqrt(toxy * toxy + toyx * toyx) - toys - toyx * (ystlinex2 - angfx * xst2)
                Lbtx1 = Lbtx1 / (toxy + toyx * angfx)
                Lbty1 = angfx * Lbtx1 + ystlinex2 - angfx * xst2


                Lbtx2 = -CamHabaV / 2 * ay * Math.Sqrt(toxy * toxy + toyx * toyx) - toys - toyx * (ystlinex2 - angfx * xst2)
                Lbtx2 = Lbtx2 / (toxy + toyx * angfx)
                Lbty2 = angfx * Lbtx2 + ystlinex2 - angfx * xst2
            End If

            If i = SstepV + 1 Then
                toxy = ystlinex2 - ystlinex
				toyx = xst1 - xst2
				toys = -xst1 * (ystlinex2 - ystlinex) + ystlinex * (xst2 - xst1)
				If toxy = 0 Then
                    angfx = 0
                    hox1 = xst1
                    hoy1 = ystlinex - CamHabaV / 2 * ax
                    hox2 = xst1
                    hoy2 = ystlinex + CamHabaV / 2 * ax
				Else
					angfx = toyx / toxy
					hox1 = CamHabaV / 2 * ay * Math.Sqrt(toxy * toxy + toyx * toyx) - toys - toyx * (ystlinex - angfx * xst1)
					hox1 = hox1 / (toxy + toyx * angfx)
					hoy1 = angfx * hox1 + ystlinex - angfx * xst1

					hox2 = -CamHabaV / 2 * ay * Math.Sqrt(toxy * toxy + toyx * toyx) - toys - toyx * (ystlinex - angfx * xst1)
					hox2 = hox2 / (toxy + toyx * angfx)
					hoy2 = angfx * hox2 + ystlinex - angfx * xst1
				End If
			End If
			syuG.DrawLine(Pens.Black, hox1, hoy1, Lbtx1, Lbty1)
			syuG.DrawLine(Pens.Black, hox2, hoy2, Lbtx2, Lbty2)
			If i = SstepV + 1 Then
                radx = CamHabaV / 2 * ay
                rady = -Math.Atan(angfx) + pai
                If angfx = 0 Then
                    rady = -pai / 2 + pai
                End If
                If angfx < 0 Then
                    rady = -Math.Atan(angfx)
                End If
                radr = rady + pai
				syuG.DrawArc(Pens.Black, xst1 - radx, ystlinex - radx, radx * 2, radx * 2, CSng(-rady * 180 / pai), CSng((rady - radr) * 180 / pai))
			End If
			If i = EstepV Then
                radx = CamHabaV / 2 * ay
                rady = -Math.Atan(angfx) + 2 * pai
                If angfx = 0 Then
                    rady = -pai / 2 + 2 * pai
                End If
                If angfx < 0 Then
                    rady = -Math.Atan(angfx) + pai
                End If
                radr = rady - pai
				syuG.DrawArc(Pens.Black, xst2 - radx, ystlinex2 - radx, radx * 2, radx * 2, CSng(-rady * 180 / pai), CSng((radr - rady) * 180 / pai))
			End If
			hox1 = Lbtx1
			hox2 = Lbtx2
			hoy1 = Lbty1
			hoy2 = Lbty2
		Next

        'Fstep
        If InnerFlag = 1 Then
            Dim FcxstF, FcyStF As Single
            FcxstF = xyaxe
            ' The Fstep path shares the template's x origin. It is shifted down by YsaidaiJissunV
            ' minus the Fstep spread, plus Fstep(0) minus the smallest Fstep, in mm. It is drawn
            ' as a bare centreline, without walls or caps.
            FcyStF = ((ySysyou - ysaisyoF + Fstep(0) - Fstepsaidai) * ax + yyaxe)
            For i = SstepV + 1 To EstepV

                xst1 = (Xstep(i - 1) * ay + FcxstF)
                xst2 = (Xstep(i) * ay + FcxstF)

                ystlinex = Fstep(i - 1) * ax + FcyStF
                ystlinex2 = Fstep(i) * ax + FcyStF

                syuG.DrawLine(Pens.Black, xst1, ystlinex, xst2, ystlinex2)


            Next


        End If

        '計算用プログラム  角度計算

        sizu = syuG.MeasureString("カム外径＝", syuF)

        ' Fixed labels at x = 20: outer diameter, rotation angle and groove width, each 1.1 text
        ' heights below the previous one.
        mojiHeight = VB6.Format(gaikei, "#####0.00")
		mojisizeH = sizu.Height
		mojisizeW = sizu.Width

        xst2 = 20
		ystlinex2 = yyaxe + mojisizeH
		syuG.DrawString("カム外径＝" & mojiHeight & "mm", syuF, Brushes.Black, xst2, ystlinex2)

		mojiHeight = VB6.Format(kaitenkaku, "#####0.0")

		ystlinex2 = ystlinex2 + mojisizeH * 1.1
		syuG.DrawString("回 転 角＝" & mojiHeight & "度", syuF, Brushes.Black, xst2, ystlinex2)

		mojiHeight = VB6.Format(CamHabaV, "##.00")

		ystlinex2 = ystlinex2 + mojisizeH * 1.1
		syuG.DrawString("カム溝幅＝" & mojiHeight & "mm", syuF, Brushes.Black, xst2, ystlinex2)

		' 上部ループ無し
		mojisaiz = LensHeadder
		' LensHeadder goes three text heights above the frame top.
		sizu = syuG.MeasureString(mojisaiz, syuF)
		mojisizeW = sizu.Width
		mojisizeH = sizu.Height
		syuG.DrawString(mojisaiz, syuF, Brushes.Black, xst2, yyaxe - mojisizeH * 3)
		' 下部ステップ数
		xst2 = bx * ay + xyaxe
		' Labels under the frame's right edge (bx*ay + xyaxe equals xyaxe + cx): step count, angle
		' and arc length, stacked one text height apart.
		ystlinex2 = ysaidai + yyaxe
		mojisaiz = VB6.Format(NstepV, "###0")
		sizu = syuG.MeasureString(mojisaiz, syuF)
		mojisizeW = sizu.Width
		mojisizeH = sizu.Height
        syuG.DrawString(mojisaiz & " ｽﾃｯﾌﾟ", syuF, Brushes.Black, xst2 - mojisizeW / 2, ystlinex2 + 1)
		'下部角度
		angxst = (NstepV * kaitenkaku) / NstepV + 0.001
		' NstepV cancels, so angxst is kaitenkaku plus 0.001 before rounding to one decimal; 90
		' gives 90.001, shown as 90.0.
		mojisaiz = VB6.Format(angxst, "###0.0")
		sizu = syuG.MeasureString(mojisaiz, syuF)
		mojisizeW = sizu.Width
		mojisizeH = sizu.Height
        syuG.DrawString(mojisaiz & " deg.", syuF, Brushes.Black, xst2 - mojisizeW / 2, ystlinex2 + mojisizeH + 1)
		'下部X軸位置
		mojisaiz = VB6.Format(bx, "#####0.00000")
		sizu = syuG.MeasureString(mojisaiz, syuF)
		mojisizeW = sizu.Width
		mojisizeH = sizu.Height
        syuG.DrawString(mojisaiz & " mm.", syuF, Brushes.Black, xst2 - mojisizeW / 2, ystlinex2 + 2 * mojisizeH + 1)

        ' Tick marks on the frame bottom at a half, three quarters, a quarter and zero of the
        ' width, each one text height tall; only the zero mark gets a number.
        xst2 = bx * ay / 2 + xyaxe
		mojisaiz = VB6.Format(NstepV / 2, "###0")
		sizu = syuG.MeasureString(mojisaiz, syuF)
		mojisizeW = sizu.Width
		mojisizeH = sizu.Height
		syuG.DrawLine(Pens.Black, xst2, ystlinex2, xst2, ystlinex2 - mojisizeH)
		'下部3/4Y軸位置
		xst2 = bx * ay * 3 / 4 + xyaxe
		mojisaiz = VB6.Format(NstepV * 3 / 4, "###0")
		mojisizeH = sizu.Height
		syuG.DrawLine(Pens.Black, xst2, ystlinex2, xst2, ystlinex2 - mojisizeH)
		'下部1/4Y軸位置
		xst2 = bx * ay * 1 / 4 + xyaxe
		mojisaiz = VB6.Format(NstepV * 1 / 4, "###0")
		sizu = syuG.MeasureString(mojisaiz, syuF)
		mojisizeW = sizu.Width
		mojisizeH = sizu.Height
		syuG.DrawLine(Pens.Black, xst2, ystlinex2, xst2, ystlinex2 - mojisizeH)
		xst2 = bx * ay * 0 / 4 + xyaxe
		mojisaiz = VB6.Format(NstepV * 0 / 4, "###0")
		sizu = syuG.MeasureString(mojisaiz, syuF)
		mojisizeW = sizu.Width
		mojisizeH = sizu.Height
        syuG.DrawString(mojisaiz, syuF, Brushes.Black, xst2 - mojisizeW / 2, ystlinex2 + 1)                 '0点位置
        syuG.DrawLine(Pens.Black, xst2, ystlinex2, xst2, ystlinex2 - mojisizeH)                             '0点位置
		DrawP.Font = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
		mojisaiz = "ﾊﾞﾘ移動量"
		sizu = syuG.MeasureString(mojisaiz, syuF)
		mojisizeW = sizu.Width
		mojisizeH = sizu.Height
		syuG.DrawString(mojisaiz, syuF, Brushes.Black, bx * ay + xyaxe + 5, yyaxe - mojisizeH - 2)

        mojisaiz = "コンペ"
        sizu = syuG.MeasureString(mojisaiz, syuF)
        mojisizeW = sizu.Width

        syuG.DrawString(mojisaiz, syuF, Brushes.Black, xyaxe + 2, cyst - 10)               '各座標計算

        DrawP.Font = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)

        xst2 = cx + xyaxe
		' The total rise DeltaThV*NstepV in mm is printed at its own height beside the frame's
		' right edge, multiplied by SugakuMinus.
		angxst = DeltaThV * NstepV
		ystlinex2 = angxst * ax + yyaxe
		mojisaiz = VB6.Format(SugakuMinus * angxst, "#####0.000")
		sizu = syuG.MeasureString(mojisaiz, syuF)
		mojisizeH = sizu.Height

		syuG.DrawString(mojisaiz & "; mm", syuF, Brushes.Black, xst2 + 5, ystlinex2 - mojisizeH / 2)    '各座標計算

		' End point of the cam path. PIN is the drop from the start height UcamStartV to the last
		' Cstep value, scaled by SugakuMinus, and is printed inside the right edge. The three
		' lines join the frame's right edge at that height to the end point, run down to the frame
		' bottom and go back along it.
		xst2 = cxst + cx
		ystlinex2 = -Cstep(NstepV) * ax + cyst
        Dim PIN As Single
        PIN = SugakuMinus * UcamStartV - SugakuMinus * Cstep(NstepV)
        mojisaiz = VB6.Format(PIN, "#####0.000 mm")
        sizu = syuG.MeasureString(mojisaiz, syuF)
        mojisizeW = sizu.Width
        mojisizeH = sizu.Height
        syuG.DrawString(mojisaiz, syuF, Brushes.Black, xyaxe + cx - mojisizeW - 3, ystlinex2 - mojisizeH / 2)    '各座標計算

		syuG.DrawLine(Pens.Black, xyaxe + cx, ystlinex2, xst2, ystlinex2)

        syuG.DrawLine(Pens.Black, xst2, ystlinex2, xst2, yyaxe + ysaidai)
        syuG.DrawLine(Pens.Black, xst2, yyaxe + ysaidai, xyaxe + cx, yyaxe + ysaidai)
        '素材計算
        mojisaiz = VB6.Format(Val(UcamStartx.Text) + NstepV, "####0")
        sizu = syuG.MeasureString(mojisaiz, syuF)
        mojisizeW = sizu.Width
        mojisizeH = sizu.Height
        ' The angle at the cam path end uses the start offset read again from the UcamStartx text
        ' box. With text 10, NstepV 100 and kaitenkaku 90 it is (110*90)/100 + 0.001, shown as
        ' 99.0 just above the frame bottom.
        angxst = ((Val(UcamStartx.Text) + NstepV) * kaitenkaku) / NstepV + 0.001
        mojisaiz = VB6.Format(angxst, "####0.0")
        sizu = syuG.MeasureString(mojisaiz, syuF)
        mojisizeW = sizu.Width
        mojisizeH = sizu.Height
		syuG.DrawString(mojisaiz & "; deg.", syuF, Brushes.Black, xst2 - mojisizeW / 2, yyaxe + ysaidai - mojisizeH - 1)      '素材計算
		mojisaiz = VB6.Format(UcamStartxV + bx, "#####0.00000")
		sizu = syuG.MeasureString(mojisaiz, syuF)
		mojisizeW = sizu.Width
		mojisizeH = sizu.Height

        ' The cam path start gets the same markers: its height label, dashed guides from the left
        ' frame edge to the start point and down, and the angle
        ' Val(UcamStartx.Text)*kaitenkaku/NstepV above the bottom.
        xst2 = cxst
        ystlinex2 = cyst

        mojisaiz = VB6.Format(SugakuMinus * UcamStartV, "##0.000")
        DrawP.Font = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
        sizu = syuG.MeasureString(mojisaiz, syuF)
        mojisizeW = sizu.Width
        mojisizeH = sizu.Height
        syuG.DrawString(mojisaiz & "; mm", syuF, Brushes.Black, xyaxe + 3, ystlinex2 - mojisizeH / 2)    '各座標計算

        syuG.DrawLine(syuPnDash, xyaxe, ystlinex2, xst2, ystlinex2)

        syuG.DrawLine(syuPnDash, xst2, ystlinex2, xst2, yyaxe + ysaidai)
        syuG.DrawLine(Pens.Black, xst2, yyaxe + ysaidai, xyaxe, yyaxe + ysaidai)
        '素材計算
        mojisaiz = VB6.Format(Val(UcamStartx.Text), "####0")
        sizu = syuG.MeasureString(mojisaiz, syuF)
        mojisizeW = sizu.Width
        mojisizeH = sizu.Height
        angxst = ((Val(UcamStartx.Text) * kaitenkaku) / NstepV + 0.001)
        mojisaiz = VB6.Format(angxst, "####0.0")
        sizu = syuG.MeasureString(mojisaiz, syuF)
        mojisizeW = sizu.Width
        mojisizeH = sizu.Height

        syuG.DrawString(mojisaiz & "; deg.", syuF, Brushes.Black, xst2 - mojisizeW / 2, yyaxe + ysaidai - mojisizeH - 1)      '素材計算
        mojisaiz = VB6.Format(UcamStartxV, "#####0.00000")
        sizu = syuG.MeasureString(mojisaiz, syuF)
        mojisizeW = sizu.Width
        mojisizeH = sizu.Height


        Dim Mkaitenky, Mkaitenkx, Mcompey As Single

        ' Slope information is drawn only without InnerFlag and for CamTypeV other than 3. Type 2
        ' also gets dashed guides to the break point (BtenXV, BtenYV), labelled with its height,
        ' step NstepBV, angle and x position.
        If InnerFlag = 0 And CamTypeV <> 3 Then
            If CamTypeV = 2 Then
                Mkaitenkx = BtenXV
                Mkaitenky = BtenYV
                xst2 = Mkaitenkx * ay + xyaxe
                ystlinex2 = Mkaitenky * ax + yyaxe
                syuG.DrawLine(syuPnDash, xst2, ystlinex2, xyaxe + cx, ystlinex2)    '各座標計算
                syuG.DrawLine(syuPnDash, xst2, ystlinex2, xst2, yyaxe + ysaidai)


                mojisaiz = VB6.Format(SugakuMinus * Mkaitenky, "##0.000")
                sizu = syuG.MeasureString(mojisaiz, syuF)
                mojisizeW = sizu.Width
                mojisizeH = sizu.Height
                syuG.DrawString(mojisaiz & "; mm", syuF, Brushes.Black, xyaxe + cx + 5, ystlinex2 - mojisizeH / 2)    '各座標計算

                mojisaiz = VB6.Format(NstepBV, "####0")
                sizu = syuG.MeasureString(mojisaiz, syuF)
                mojisizeW = sizu.Width
                mojisizeH = sizu.Height
                syuG.DrawString(mojisaiz & "; ｽﾃｯﾌﾟ", syuF, Brushes.Black, xst2 - mojisizeW / 2, yyaxe + ysaidai + 1)      '各座標計算

                angxst = (NstepBV * kaitenkaku) / NstepV + 0.001
                mojisaiz = VB6.Format(angxst, "####0.0")
                sizu = syuG.MeasureString(mojisaiz, syuF)
                mojisizeW = sizu.Width
                mojisizeH = sizu.Height
                syuG.DrawString(mojisaiz & "; deg.", syuF, Brushes.Black, xst2 - mojisizeW / 2, yyaxe + ysaidai + mojisizeH + 1)    '各座標計算

                mojisaiz = VB6.Format(Mkaitenkx, "#####0.00000")
                sizu = syuG.MeasureString(mojisaiz, syuF)
                mojisizeW = sizu.Width
                mojisizeH = sizu.Height
                syuG.DrawString(mojisaiz & "; mm", syuF, Brushes.Black, xst2 - mojisizeW / 2, yyaxe + ysaidai + 2 * mojisizeH + 1)    '各座標計算


            End If

            ' θ is the slope angle in degrees: total rise over arc length for types below 2,
            ' BtenYV over BtenXV for type 2, and 0 for any other type. Example: a rise of 5 mm
            ' over bx 31.416 mm gives atan(0.159) ≈ 9.04 degrees.
            If CamTypeV < 2 Then
                Mcompey = 180 / pai * Math.Atan((DeltaThV * NstepV) / bx)
            End If
            If CamTypeV = 2 Then
                Mcompey = 180 / pai * Math.Atan(BtenYV / BtenXV)
            End If

            mojisaiz = VB6.Format(Mcompey, "#####0.000")

            xst1 = xyaxe + cx * 0.2
            ystlinex = yyaxe + 5
            syuG.DrawString("θ＝" & mojisaiz & " 度", syuF, Brushes.Black, xst1, ystlinex)              'θ度計算
            Dim r, sx, ex As Single
            r = cx * 0.15

            ' The same angle in radians sets the sweep of a dashed arc of radius 0.15*cx at the
            ' origin, starting at 0 degrees. Positive sweeps run clockwise, which is downward on
            ' screen.
            If CamTypeV < 2 Then
                Mcompey = Math.Atan((DeltaThV * NstepV) / bx)
            End If
            If CamTypeV = 2 Then
                Mcompey = Math.Atan(BtenYV / BtenXV)
            End If

            sx = 0
            ex = Mcompey * 180 / pai

            syuPn.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            syuG.DrawArc(syuPn, xyaxe - r, yyaxe - r, r * 2, r * 2, sx, ex)                   '最低点と最高点角度描画

        End If
        ' Restore the caller's step range that was widened at the start.
        SstepV = SstepVsv
        EstepV = EstepVsv

        DrawP.Font = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)

        ' The GDI objects made here are disposed; Invalidate makes DrawP repaint with the new
        ' bitmap.
        syuF.Dispose()
        syuP.Dispose()
        syuPn.Dispose()
        syuPnDash.Dispose()
        syuG.Dispose()
        DrawP.Invalidate()
    End Sub
End Class
