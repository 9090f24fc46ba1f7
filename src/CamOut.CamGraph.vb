' Draws the cam graph into a bitmap shown in the DrawP picture box when Cam_Graph is clicked. The
' one handler first finds a single scale factor. That factor fits the cam's total height into 4500
' pixels and its unrolled arc length into the width between the margins. It then draws a frame,
' the Astep profile in black, the Cstep profile in green offset to the start position, and for
' InnerFlag 1 the Fstep outer profile, followed by value, angle and step labels. The Astep and
' Cstep profiles are each drawn as a centre line with parallel edges half the cam width away and
' half-circle end caps. SstepV and EstepV are widened to five steps past each end for the drawing
' and restored before returning, while zero settings such as YsaidaiJissunV, CamHabaV and
' UcamStartV get defaults written back to their text boxes, so later clicks reuse them.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class CamOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every click: when a graph has already been drawn and the picture box is hidden, it
    ''' only shows the existing bitmap again; in every other case it redraws everything.
    ''' </summary>
    Private Sub Cam_Graph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cam_Graph.Click

        ' The bitmap is created once and reused; it is cleared below before each new drawing.
        If DrawP.Image Is Nothing Then
            ' The bitmap takes the client size at the moment it is first created; the resizing of
            ' DrawP further down changes the control, not this bitmap, which keeps its size on
            ' later clicks.
            DrawP.Image = New Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
        End If

        'カムグラフ
        Dim ki As Graphics = Graphics.FromImage(DrawP.Image)  'ｸﾞﾗﾌｨｯｸｽｵﾌﾞｼﾞｪｸﾄの生成
        ' moji is the font used to measure and draw every string on the bitmap.
        Dim moji As Font = New Font("ＭＳ 明朝", 9, FontStyle.Regular)
        Dim black As New SolidBrush(Color.Black)
        Dim Size As New SizeF
        ' The 5-pixel pen draws the frame, the profiles, their width edges and caps; dotpen draws
        ' the guide lines to the start and end marks.
        Dim pen As New Pen(Color.Black, 5)
        Dim dotpen As New Pen(Color.Black) With {.DashStyle = Drawing2D.DashStyle.Dot}
        ' passV scales horizontal lengths and ypassV vertical ones; they start equal and are
        ' always changed together, so the graph keeps one scale in both directions.
        Dim x1, xx, l, l2, passV, ypassV, syuu As Single, xyBstepV As Integer
        Dim y3, y4, y5 As Single
        Dim x4 As Single, h, hh, LL, xxx, yyy As Single, y2ten As Single
        Dim yx1, yy1 As Single
        Dim tx0, tY0, tx1, ty2, tx2, tx3, tx4, tx5, daihenbo, cosa, a As Single
        Dim daihenbox, daihenhamoji As Single
        Dim sa As Single
        Dim moji2 As String, kyok1 As Single
        Dim SsaiddV As Single
        Dim mojisizeHendV As Single
        Dim daihenhaniV As Single, daihenhaniVa As Single
        Dim momo As String, monuk As Single, mo As Single

        '切上げ分（道）
        Dim yokodou As Single
        '切上げ分（高さ）
        Dim tatedou As Single
        '切上げ高さ
        Dim takadou As Single
        '隣接凸部内指値
        Dim tonari2, tonari22 As Single
        'グラフ始点制御（原点）
        Dim xsettei, ysettei As Single
        'カム位相角度値
        Dim kaku As Single
        'カムスッテップ
        Dim Csstep, Csstep1 As Short
        Dim asav As Short
        Dim mm As Single

        ' CamGraphGener is 1 once a graph has been drawn, so this path only reveals the previous
        ' picture without recomputing, releasing the GDI objects made above before leaving.
        If CamGraphGener = 1 And DrawP.Visible = False Then
            DrawP.Visible = True
            SuHyou.Enabled = True
            SuFile.Enabled = False
            ki.Dispose()
            moji.Dispose()
            black.Dispose()
            pen.Dispose()
            dotpen.Dispose()
            Exit Sub
        End If
        ki.Clear(Color.White)
        ' The user's step range is saved here and restored at the end; in between, the loops run
        ' from step -4 to NstepV + 5 and read array entries from index -5, so the profiles extend
        ' five steps past both ends.
        Csstep = SstepV
        Csstep1 = EstepV
        SstepV = -5
        EstepV = NstepV + 5

        CamGraphGener = 1
        'P鉛ペン層の座標指定
        DrawP.Top = 0
        DrawP.Left = 0
        ' DrawP.Width is read again below as the horizontal space: 9500 minus two 2500 margins
        ' leaves 4500, the same as the maximum frame height.
        DrawP.Width = 9500
        DrawP.Height = 7200

        'カムグラフ描画
        Dim x As Single = 2500   '原点指定 X軸
        Dim y As Single = 1000   '原点指定 Y軸

        Me.Visible = True
        SuHyou.Enabled = True
        SuFile.Enabled = False
        DrawP.Visible = True
        DrawP.Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        If NanameCheck = 1 Then
            DrawP.Font = New Font("ＭＳ 明朝", 10, FontStyle.Italic)
        End If
        Dim tx1V, tY1V, tZ1V As Integer
        Dim Catstep, Ccstep As Double
        Dim cc As Integer
        tx1V = Th1V
        tY1V = Th2V
        tZ1V = Th3V
        ' Catstep and Ccstep become the minimum and maximum of Cstep over steps 0 to NstepV; their
        ' spread yy0 is reserved twice in the total height.
        Catstep = Cstep(1)
        Ccstep = Cstep(1)
        For cc = 0 To NstepV
            If Ccstep < Cstep(cc) Then
                Ccstep = Cstep(cc)
            End If
            If Catstep >= Cstep(cc) Then
                Catstep = Cstep(cc)
            End If
        Next cc
        Dim yy0 As Single
        yy0 = Ccstep - Catstep
        Dim Cfstep, fmax, yy2 As Single

        '△△△△△△△△△△△△△△△△△△△
        '△  カム高さ取得
        '△△△△△△△△△△△△△△△△△△△
        '外形ありの場合の外形の最大、最小値取得
        yy2 = 0
        ' For InnerFlag 1, Cfstep and fmax become the minimum and maximum of Fstep, and their
        ' spread yy2 is added to the height; otherwise yy2 stays 0.
        If InnerFlag = 1 Then
            Cfstep = Fstep(1)
            fmax = Fstep(1)
            For cc = 0 To NstepV
                If fmax < Fstep(cc) Then fmax = Fstep(cc)
                If Cfstep >= Fstep(cc) Then Cfstep = Fstep(cc)
            Next cc
            yy2 = fmax - Cfstep
        End If

        'Uｶﾑ開始位置が０より大きい時はその差分だけｶﾑ位置をずらす
        ShiftY = 0
        ' ShiftY is how far the start height has been raised above the value kept in UcamStartDV
        ' when it was defaulted; only a positive difference enlarges the height, e.g. start 5.5
        ' against 5.0 adds 0.5.
        If UcamStartV <> 0 Then
            ShiftY = UcamStartV - UcamStartDV
        End If
        If ShiftY <= 0 Then
            ShiftY = 0
        End If
        'カム全高の計算
        '内径ありの場合
        If InnerFlag = 0 Then
            ' For InnerFlag 0 the height is the total rise DeltaThV × NstepV plus twice the Cstep
            ' spread plus the shift, e.g. 0.05 × 100 + 2 × 1.5 + 0 = 8.
            h = DeltaThV * NstepV + yy0 * 2 + ShiftY
        End If
        '外径ありの場合
        If InnerFlag = 1 Then
            ' For InnerFlag 1 the rise is taken from the span of the Xstep table instead, and the
            ' outer profile's spread yy2 is added.
            h = Xstep(NstepV) - Xstep(0) + yy0 * 2 + ShiftY + yy2
        End If
        ' A zero YsaidaiJissunV means no height has been chosen, so the computed one is stored and
        ' shown; any non-zero value replaces the computed height, so the vertical scale stays
        ' fixed until that value is zero again.
        If YsaidaiJissunV = 0 Then
            YsaidaiJissunV = h
            ' Assigning the formatted string to the Single rounds the height to five decimals;
            ' formatting it again with the @ pattern right-aligns it in 13 characters for the text
            ' box.
            mojisizeHendV = VB6.Format(YsaidaiJissunV, "######0.00000")
            mojisizeHendV = VB6.Format(mojisizeHendV, "@@@@@@@@@@@@@")
            YsaidaiJissun.Text = mojisizeHendV
        End If
        If YsaidaiJissunV <> 0 Then
            h = YsaidaiJissunV
        End If
        Dim hMax As Single
        hMax = 4500 '画面上表示する最大カム高さ
        ' Pixels per unit of height: e.g. h = 9 gives 500, so the frame is 4500 pixels tall.
        ypassV = hMax / h '全高/表示可能高さの比率 この倍率が実際に画面上に表示される際のカムの大きさになる
        passV = ypassV         'カム全高比率とpassVは最終的には同一
        ' syuu is the arc length of the circumference covered by the rotation angle, the graph's
        ' horizontal extent: gaikei 10 and 90 degrees give about 7.854, or 3927 pixels at 500 per
        ' unit.
        syuu = gaikei * pai * kaitenkaku / 360  'カム位相方向の長さ（比率補正前）
        hh = syuu * passV    '長さはpassV倍されるのでその補正後の値がhh
        xx = DrawP.Width - x * 2  '横幅ピックアップ
        ' x方向の値がマイナスの時はその差分だけｶﾑ位置をずらす
        ShiftX = Math.Abs(UcamStartxV)
        ' If the width plus any leftward start shift exceeds the 4500 available, both scales
        ' shrink so it fits exactly and hMax shrinks with them: e.g. syuu 12, no shift and h 9
        ' give passV 375, hh 4500 and hMax 3375.
        If hh + ShiftX * passV > xx Then
            passV = xx / (syuu + ShiftX)
            hh = syuu * passV
            ypassV = passV
            hMax = h * ypassV
        End If
        ' With a negative horizontal start, the frame and black profile move right by the shift,
        ' so the green profile, offset by UcamStartxV below, begins back at the 2500 margin.
        If UcamStartxV < 0 Then
            x = x + ShiftX * passV
        End If
        ' Arc length of one step, used for evenly spaced step positions.
        x1 = syuu / NstepV   '１ステップの時のカム位相角上の位置の値
        ' Frame with its top edge at the origin, width hh and height hMax.
        ki.DrawLine(pen, x, y, x + hh, y)
        ki.DrawLine(pen, x + hh, y, x + hh, y + hMax)
        ki.DrawLine(pen, x + hh, y + hMax, x, y + hMax)
        ki.DrawLine(pen, x, y, x, y + hMax)

        'カム幅
        If CamHabaV = 0 Then
            ' Default cam width of 3 when none is set; reading it back through Val keeps the value
            ' identical to what the text box shows.
            CamHabaV = 3
            mojisizeHendV = VB6.Format(CamHabaV, "#0.00")
            CamHaba.Text = VB6.Format(mojisizeHendV, "@@@@@@")
            CamHabaV = Val(CamHaba.Text)
        End If
        '外径の値片側
        If InnerFlag = 0 Then
            ' Pixel position of the BtenXV break point; for CamTypeV 2, steps after NstepBV are
            ' spaced by DeltaKyokusen from here instead of by the uniform step.
            daihenbo = BtenXV * passV + x
        End If
        '目盛り
        For xyBstepV = SstepV + 1 To EstepV
            'カムスッテップが公差ライン上にある時には表示形状を変える
            If InnerFlag = 1 Then
                ' Each pass draws the segment from step xyBstepV − 1 to xyBstepV; for InnerFlag 1
                ' the x positions come from the Xstep table.
                tx0 = (Xstep(xyBstepV - 1) * passV) + x
                tx1 = (Xstep(xyBstepV) * passV) + x

            Else
                If CamTypeV <> 2 Or xyBstepV <= NstepBV Then
                    tx0 = (xyBstepV - 1) * x1 * passV + x
                    tx1 = xyBstepV * x1 * passV + x
                Else
                    tx0 = ((xyBstepV - 1) - NstepBV) * DeltaKyokusen * passV + daihenbo
                    tx1 = ((xyBstepV) - NstepBV) * DeltaKyokusen * passV + daihenbo
                End If
            End If
            ' Astep values are measured downward from the top edge, since screen y grows downward.
            tY0 = (Astep(xyBstepV - 1) * ypassV) + y
            ty2 = (Astep(xyBstepV) * ypassV) + y
            DrawP.ForeColor = Color.Black
            ' Centre segment; the three values below describe its line as yokodou·X + tatedou·Y +
            ' takadou = 0, used to place the width edges.
            ki.DrawLine(pen, tx0, tY0, tx1, ty2)
            '切上げ分（道）
            yokodou = ty2 - tY0
            '切上げ分（高さ） 
            tatedou = tx0 - tx1
            '切上げ高さ
            takadou = -(tx0 * (ty2 - tY0)) + tY0 * (tx1 - tx0)
            'カム幅の描画
            If yokodou = 0 Then
                ' A horizontal segment has a vertical perpendicular, so the edge points lie
                ' straight above and below the end point by half the cam width.
                cosa = 0
                tx3 = tx1
                y3 = ty2 - (CamHabaV / 2 * ypassV)
                tx5 = tx1
                y5 = ty2 + (CamHabaV / 2 * ypassV)
            Else
                ' cosa is the slope of the perpendicular through the end point; solving for where
                ' the line expression equals ± half width × √(yokodou² + tatedou²) gives the
                ' points at that distance on each side, e.g. (0,0)→(100,100) with half width 10
                ' gives about (107,93) and (93,107).
                cosa = tatedou / yokodou
                tx3 = CamHabaV / 2 * passV * Math.Sqrt(yokodou * yokodou + tatedou * tatedou) - takadou - tatedou * (ty2 - cosa * tx1)
                tx3 = tx3 / (yokodou + tatedou * cosa)
                y3 = cosa * tx3 + ty2 - (cosa * tx1)
                tx5 = -(CamHabaV / 2 * passV * Math.Sqrt(yokodou * yokodou + tatedou * tatedou)) - takadou - tatedou * (ty2 - cosa * tx1)
                tx5 = tx5 / (yokodou + tatedou * cosa)
                y5 = cosa * tx5 + ty2 - (cosa * tx1)
            End If
            ' The first segment has no previous end point, so the start-side edge points tx2,y2ten
            ' and tx4,y4 are computed the same way at its start.
            If xyBstepV = SstepV + 1 Then
                yokodou = ty2 - tY0
                tatedou = tx0 - tx1
                takadou = -(tx0 * (ty2 - tY0)) + tY0 * (tx1 - tx0)
                'カム幅の描画
                If yokodou = 0 Then
                    cosa = 0
                    tx2 = tx0
                    y2ten = tY0 - (CamHabaV / 2 * ypassV)
                    tx4 = tx0
                    y4 = tY0 + (CamHabaV / 2 * ypassV)
                Else
                    cosa = tatedou / yokodou
                    tx2 = CamHabaV / 2 * passV * Math.Sqrt(yokodou * yokodou + tatedou * tatedou) - takadou - tatedou * (tY0 - cosa * tx0)
                    tx2 = tx2 / (yokodou + tatedou * cosa)
                    y2ten = cosa * tx2 + tY0 - (cosa * tx0)
                    tx4 = -(CamHabaV / 2 * passV * Math.Sqrt(yokodou * yokodou + tatedou * tatedou)) - takadou - tatedou * (tY0 - cosa * tx0)
                    tx4 = tx4 / (yokodou + tatedou * cosa)
                    y4 = cosa * tx4 + tY0 - (cosa * tx0)
                End If
            End If
            ' Edges run from the previous step's offset points to this step's, which the copies at
            ' the end of the loop make continuous.
            ki.DrawLine(pen, tx2, y2ten, tx3, y3)
            ki.DrawLine(pen, tx4, y4, tx5, y5)
            ' Start cap: a half circle of half the cam width around the first point, sweeping −180
            ' degrees from the perpendicular's angle; for cosa 0 it starts at −90 degrees, the
            ' top, and passes 180 to the bottom, closing the left end.
            If xyBstepV = SstepV + 1 Then
                l = CamHabaV / 2 * passV
                kaku = -Math.Atan(cosa) + pai
                If cosa = 0 Then kaku = -pai / 2 + pai
                If cosa < 0 Then kaku = -Math.Atan(cosa)
                l2 = kaku + pai
                ki.DrawArc(pen, tx0 - l, tY0 - l, l * 2, l * 2, CSng(-kaku * 180 / pai), CSng((kaku - l2) * 180 / pai))
            End If
            ' End cap: the same half circle around the last point with kaku shifted half a turn;
            ' for cosa 0 it starts at 90 degrees, the bottom, and sweeps through 0 to the top,
            ' closing the right end.
            If xyBstepV = EstepV Then
                l = CamHabaV / 2 * passV
                kaku = -Math.Atan(cosa) + pai * 2
                If cosa = 0 Then kaku = -pai / 2 + pai * 2
                If cosa < 0 Then kaku = -Math.Atan(cosa) + pai
                l2 = kaku - pai
                ki.DrawArc(pen, tx1 - l, ty2 - l, l * 2, l * 2, CSng(-kaku * 180 / pai), CSng((l2 - kaku) * 180 / pai))
            End If
            ' This step's end points become the next step's start points.
            tx2 = tx3
            tx4 = tx5
            y2ten = y3
            y4 = y5
        Next
        '原点設定
        xsettei = x
        ysettei = (h - yy2 - yy0 * 1.3) * ypassV + y
        '原点設定値がゼロの時にはｶﾑ最右点の値をｾｯﾄする
        If UcamStartV = 0 Then
            ' Without a start height, the default is the height minus the outer spread and 1.3
            ' Cstep spreads, e.g. 8 − 0 − 1.3 × 1.5 = 6.05; it is also kept in UcamStartDV, the
            ' value ShiftY is measured against on later clicks.
            UcamStartV = (h - yy2 - yy0 * 1.3)
            mojisizeHendV = VB6.Format(UcamStartV, "####0.000")
            UcamStart.Text = VB6.Format(mojisizeHendV, "@@@@@@@@@")
            UcamStartV = Val(UcamStart.Text)
            UcamStartDV = UcamStartV
        End If
        ' The green profile hangs from this start height: Cstep values are subtracted from it
        ' below.
        ysettei = UcamStartV * ypassV + y

        '原点設定（左右）
        If UcamStartxV = 0 Then
            ' A zero horizontal start is only written to its text box as 0.
            mojisizeHendV = VB6.Format(UcamStartxV, "####0")
            UcamStartx.Text = VB6.Format(mojisizeHendV, "@@@@@@")
            UcamStartxV = Val(UcamStartx.Text)
        End If
        ' Horizontal start of the green profile; the break point moves with it.
        xsettei = UcamStartxV * passV + x
        '外径の値片側
        If InnerFlag = 0 Then
            daihenbo = (UcamStartxV + BtenXV) * passV + x
        End If
        '目盛り線（外径）
        For xyBstepV = SstepV + 1 To EstepV
            'カムスッテップが公差ライン上にある時には表示形状を変える
            If InnerFlag = 1 Then
                tx0 = (Xstep(xyBstepV - 1) * passV) + xsettei
                tx1 = (Xstep(xyBstepV) * passV) + xsettei
            Else
                If CamTypeV <> 2 Or xyBstepV <= NstepBV Then
                    tx0 = (xyBstepV - 1) * x1 * passV + xsettei
                    tx1 = xyBstepV * x1 * passV + xsettei
                Else
                    tx0 = ((xyBstepV - 1) - NstepBV) * DeltaKyokusen * passV + daihenbo
                    tx1 = ((xyBstepV) - NstepBV) * DeltaKyokusen * passV + daihenbo
                End If
            End If
            ' Cstep is negated, so larger values are drawn higher above the start height, the
            ' opposite direction to the black profile.
            tY0 = -Cstep(xyBstepV - 1) * ypassV + ysettei
            ty2 = -Cstep(xyBstepV) * ypassV + ysettei
            DrawP.ForeColor = Color.Green
            ki.DrawLine(pen, tx0, tY0, tx1, ty2)
            ' The last step has no following segment, so the peak test stops one step early;
            ' opposite slopes on both sides (product below 0) mark a peak or valley, while a flat
            ' side gives 0 and is not marked.
            If xyBstepV <= EstepV - 1 Then
                tonari2 = -(Cstep(xyBstepV) - Cstep(xyBstepV - 1))
                tonari22 = -(Cstep(xyBstepV + 1) - Cstep(xyBstepV))
                kyok1 = tonari2 * tonari22
                If kyok1 < 0 Then
                    '偏差表示
                    sa = -(Cstep(xyBstepV) - Cstep(0))
                    asav = xyBstepV

                    DrawP.Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
                    DrawP.ForeColor = Color.Green
                    momo = VB6.Format(SugakuMinus * sa, "##0.000")
                    moji2 = VB6.Format(asav, "###0")
                    If sa > 0 Then mm = 5
                    Size = ki.MeasureString("ﾋﾟｰｸ移動量:" & momo & "mm" & "(" & moji2 & "ｽﾃｯﾌﾟ)", moji)
                    If sa <= 0 Then mm = -Size.Height - 5

                    monuk = Size.Width
                    ki.DrawString("ﾋﾟｰｸ移動量:" & momo & "mm" & "(" & moji2 & "ｽﾃｯﾌﾟ)", moji, Brushes.Green, tx1 - monuk / 2, ty2 + mm)
                End If

            End If
            '切上げ分（道）
            yokodou = ty2 - tY0
            '切上げ分（高さ） 
            tatedou = tx0 - tx1
            '切上げ高さ
            takadou = -(tx0 * (ty2 - tY0)) + tY0 * (tx1 - tx0)
            'カム幅の描画
            If yokodou = 0 Then
                ' Width edges and caps are built exactly as for the black profile.
                cosa = 0
                tx3 = tx1
                y3 = ty2 - (CamHabaV / 2 * ypassV)
                tx5 = tx1
                y5 = ty2 + (CamHabaV / 2 * ypassV)
            Else
                cosa = tatedou / yokodou
                tx3 = CamHabaV / 2 * passV * Math.Sqrt(yokodou * yokodou + tatedou * tatedou) - takadou - tatedou * (ty2 - cosa * tx1)
                tx3 = tx3 / (yokodou + tatedou * cosa)
                y3 = cosa * tx3 + ty2 - (cosa * tx1)
                tx5 = -(CamHabaV / 2 * passV * Math.Sqrt(yokodou * yokodou + tatedou * tatedou)) - takadou - tatedou * (ty2 - cosa * tx1)
                tx5 = tx5 / (yokodou + tatedou * cosa)
                y5 = cosa * tx5 + ty2 - (cosa * tx1)
            End If
            If xyBstepV = SstepV + 1 Then
                yokodou = ty2 - tY0
                tatedou = tx0 - tx1
                takadou = -(tx0 * (ty2 - tY0)) + tY0 * (tx1 - tx0)
                'カム幅の描画
                If yokodou = 0 Then
                    cosa = 0
                    tx2 = tx0
                    y2ten = tY0 - (CamHabaV / 2 * ypassV)
                    tx4 = tx0
                    y4 = tY0 + (CamHabaV / 2 * ypassV)
                Else
                    cosa = tatedou / yokodou
                    tx2 = CamHabaV / 2 * passV * Math.Sqrt(yokodou * yokodou + tatedou * tatedou) - takadou - tatedou * (tY0 - cosa * tx0)
                    tx2 = tx2 / (yokodou + tatedou * cosa)
                    y2ten = cosa * tx2 + tY0 - (cosa * tx0)
                    tx4 = -(CamHabaV / 2 * passV * Math.Sqrt(yokodou * yokodou + tatedou * tatedou)) - takadou - tatedou * (tY0 - cosa * tx0)
                    tx4 = tx4 / (yokodou + tatedou * cosa)
                    y4 = cosa * tx4 + tY0 - (cosa * tx0)
                End If
            End If
            ki.DrawLine(pen, tx2, y2ten, tx3, y3)
            ki.DrawLine(pen, tx4, y4, tx5, y5)
            If xyBstepV = SstepV + 1 Then
                l = CamHabaV / 2 * passV
                kaku = -Math.Atan(cosa) + pai
                If cosa = 0 Then kaku = -pai / 2 + pai
                If cosa < 0 Then kaku = -Math.Atan(cosa)
                l2 = kaku + pai
                ki.DrawArc(pen, tx0 - l, tY0 - l, l * 2, l * 2, CSng(-kaku * 180 / pai), CSng((kaku - l2) * 180 / pai))
            End If
            If xyBstepV = EstepV Then
                l = CamHabaV / 2 * passV
                l = CamHabaV / 2 * passV
                kaku = -Math.Atan(cosa) + pai * 2
                If cosa = 0 Then kaku = -pai / 2 + pai * 2
                If cosa < 0 Then kaku = -Math.Atan(cosa) + pai
                l2 = kaku - pai
                ki.DrawArc(pen, tx1 - l, ty2 - l, l * 2, l * 2, CSng(-kaku * 180 / pai), CSng((l2 - kaku) * 180 / pai))
            End If
            tx2 = tx3
            tx4 = tx5
            y2ten = y3
            y4 = y5
        Next


        '外形目盛り
        If InnerFlag = 1 Then
            ' The outer profile uses the same Xstep positions and widened step range as the black
            ' one but has no width outline; its baseline is h − yy2 below the top, moved by
            ' Fstep(0) − Cfstep.
            yx1 = x
            yy1 = (h - yy2 + Fstep(0) - Cfstep) * ypassV + y
            For xyBstepV = -4 To NstepV + 5
                tx0 = (Xstep(xyBstepV - 1) * passV) + yx1
                tx1 = (Xstep(xyBstepV) * passV) + yx1
                tY0 = (Fstep(xyBstepV - 1) * ypassV) + yy1
                ty2 = (Fstep(xyBstepV) * ypassV) + yy1
                ki.DrawLine(pen, tx0, tY0, tx1, ty2)
            Next xyBstepV
        End If


        ' Red caption at the upper left: outer diameter, then rotation angle 2.2 text heights
        ' below the origin.
        DrawP.Font = New Font("ＭＳ 明朝", 19, FontStyle.Regular)
        momo = VB6.Format(gaikei, "#####0.00")
        Size = ki.MeasureString("カム外径＝" & momo, moji)
        mojisizeHendV = Size.Height
        yokodou = Size.Width
        xxx = 500
        yyy = y + mojisizeHendV
        'グラフ左下に文字を印字
        ki.DrawString(("カム外径＝" & momo), moji, Brushes.Red, xxx, yyy)
        moji2 = VB6.Format(kaitenkaku, "#####0.0")
        yyy = y + mojisizeHendV * 2 * 1.1
        ki.DrawString(("回 転 角＝" & moji2 & "度"), moji, Brushes.Red, xxx, yyy)
        DrawP.Font = New Font("ＭＳ 明朝", 9.75, FontStyle.Regular)

        ' Labels under the frame's bottom right corner, each centred by half its width: step
        ' count, angle and arc length.
        x4 = syuu * passV + x
        y4 = hMax + y


        '文字位置を中央にする計算
        moji2 = VB6.Format(NstepV, "###0")
        Size = ki.MeasureString(moji2, moji)
        mo = Size.Width
        mojisizeHendV = Size.Height
        ki.DrawString(moji2 & "ｽﾃｯﾌﾟ", moji, Brushes.Black, x4 - mo / 2, y4 + 5)

        ' NstepV cancels, leaving the rotation angle; the 0.001 nudges a value on a rounding
        ' boundary upward before it is shown with one decimal.
        LL = (NstepV * kaitenkaku / NstepV + 0.001)
        moji2 = VB6.Format(LL, "###0.0")
        Size = ki.MeasureString(moji2, moji)
        mo = Size.Width
        mojisizeHendV = Size.Height
        ki.DrawString(moji2 + "deg.ﾟ", moji, Brushes.Black, x4 - mo / 2, y4 + mojisizeHendV + 5)

        moji2 = VB6.Format(syuu, "#####0.00000")
        Size = ki.MeasureString(moji2, moji)
        mo = Size.Width
        mojisizeHendV = Size.Height
        ki.DrawString(moji2 + "mmﾟ", moji, Brushes.Black, x4 - mo / 2, y4 + mojisizeHendV * 2 + 5)

        ' Tick marks one text height tall at a half, three quarters and a quarter of the width;
        ' only the zero position at the left edge is numbered.
        x4 = syuu * passV / 2 + x
        moji2 = VB6.Format(NstepV / 2, "###0")
        Size = ki.MeasureString(moji2, moji)
        mo = Size.Width
        mojisizeHendV = Size.Height
        ki.DrawLine(Pens.Black, x4, y4, x4, y4 - mojisizeHendV)

        x4 = syuu * passV * 3 / 4 + x
        moji2 = VB6.Format(NstepV * 3 / 4, "###0")
        Size = ki.MeasureString(moji2, moji)
        mo = Size.Width
        mojisizeHendV = Size.Height
        ki.DrawLine(pen, x4, y4, x4, y4 - mojisizeHendV)

        x4 = syuu * passV * 1 / 4 + x
        moji2 = VB6.Format(NstepV * 1 / 4, "###0")
        Size = ki.MeasureString(moji2, moji)
        mo = Size.Width
        mojisizeHendV = Size.Height
        ki.DrawLine(Pens.Black, x4, y4, x4, y4 - mojisizeHendV)

        x4 = syuu * passV * 0 / 4 + x
        moji2 = VB6.Format(NstepV * 0 / 4, "###0")
        Size = ki.MeasureString(moji2, moji)
        mo = Size.Width
        mojisizeHendV = Size.Height
        ki.DrawString(moji2, moji, Brushes.Black, x4 - mo / 2, y4 + 5)
        ki.DrawLine(Pens.Black, x4, y4, x4, y4 - mojisizeHendV)

        ' Header text above the frame's left side.
        moji2 = LensHeadder
        Size = ki.MeasureString(moji2, moji)
        mo = Size.Width
        mojisizeHendV = Size.Height
        ki.DrawString(moji2, moji, Brushes.Black, 100, y - mojisizeHendV * 2.8)

        moji2 = "  ﾊﾞﾘ移動量"
        Size = ki.MeasureString(moji2, moji)
        mo = Size.Width
        mojisizeHendV = Size.Height
        ki.DrawString(moji2, moji, Brushes.Black, syuu * passV + x + 200, y - mojisizeHendV - 5)

        '倍率表現出力
        moji2 = "コンペ"
        Size = ki.MeasureString(moji2, moji)
        mo = Size.Width
        ki.DrawString(moji2, moji, Brushes.Black, x + 100, ysettei - 300)

        '左側スッテップ値符号なしの時の外径値推定
        DrawP.ForeColor = Color.Black
        ' Right of the frame, the total rise (DeltaThV × NstepV, or the last Astep for InnerFlag
        ' 1) is printed at its own height, times SugakuMinus.
        daihenbox = hh + x
        If InnerFlag = 0 Then daihenhamoji = DeltaThV * NstepV
        If InnerFlag = 1 Then daihenhamoji = Astep(NstepV)
        yyy = daihenhamoji * ypassV + y
        moji2 = VB6.Format(SugakuMinus * daihenhamoji, "#####0.000")
        Size = ki.MeasureString(moji2, moji)
        mojisizeHendV = Size.Height
        ki.DrawString(moji2 & "mm", moji, Brushes.Black, daihenbox + 300, (yyy - mojisizeHendV / 2))

        'Ｌ１０マーク
        If EstepV >= NstepV Then
            ' EstepV still holds NstepV + 5 here, so the end mark is drawn: start height minus the
            ' last Cstep, with dotted lines from the frame's right edge to the green profile's end
            ' and down to the bottom.
            daihenbox = xsettei + hh
            yyy = -Cstep(NstepV) * ypassV + ysettei
            DrawP.ForeColor = Color.Green
            SsaiddV = SugakuMinus * UcamStartV - SugakuMinus * Cstep(NstepV)
            moji2 = VB6.Format(SsaiddV, "#####0.000mm")
            Size = ki.MeasureString(moji2, moji)
            yokodou = Size.Width
            mojisizeHendV = Size.Height
            ki.DrawString(moji2, moji, Brushes.Black, x + hh - yokodou - 100, (yyy - mojisizeHendV / 2))
            ki.DrawLine(dotpen, x + hh, yyy, daihenbox, yyy)
            ki.DrawLine(dotpen, daihenbox, yyy, daihenbox, y + hMax)
            ki.DrawLine(pen, daihenbox, y + hMax, x + hh, y + hMax)
            moji2 = VB6.Format(Val(UcamStartx.Text) + NstepV, "####0")
            Size = ki.MeasureString(moji2, moji)
            yokodou = Size.Width
            mojisizeHendV = Size.Height
            ' Angle at the end: start step plus NstepV steps at kaitenkaku / NstepV degrees each,
            ' e.g. start 10 and 100 steps over 90 degrees give 99.0.
            LL = (Val(UcamStartx.Text) + NstepV) * kaitenkaku / NstepV + 0.001
            moji2 = VB6.Format(LL, "####0.0")
            Size = ki.MeasureString(moji2, moji)
            yokodou = Size.Width
            mojisizeHendV = Size.Height
            ki.DrawString(moji2 + "deg.", moji, Brushes.Black, daihenbox - yokodou / 2, y + hMax - mojisizeHendV - 5)

            'カム分かれ角度の表示
            moji2 = VB6.Format(UcamStartxV + syuu, "#####0.00000")
            Size = ki.MeasureString(moji2, moji)
            yokodou = Size.Width
            mojisizeHendV = Size.Height
        End If

        '番号１カム分かれの値の表示
        daihenbox = xsettei
        yyy = ysettei
        DrawP.ForeColor = Color.Green
        moji2 = VB6.Format(SugakuMinus * UcamStartV, "##0.000")
        Size = ki.MeasureString(moji2, moji)
        yokodou = Size.Width
        mojisizeHendV = Size.Height
        ki.DrawString(moji2 & "mm", moji, Brushes.Black, x + 100, (yyy - mojisizeHendV / 2))

        ki.DrawLine(dotpen, x, yyy, daihenbox, yyy)
        ki.DrawLine(dotpen, daihenbox, yyy, daihenbox, y + hMax)
        ki.DrawLine(Pens.Black, daihenbox, y + hMax, x, y + hMax)

        moji2 = VB6.Format(Val(UcamStartx.Text), "####0")
        Size = ki.MeasureString(moji2, moji)
        yokodou = Size.Width
        mojisizeHendV = Size.Height
        ' e.g. start 10 with 100 steps over 90 degrees gives 9.0.
        LL = Val(UcamStartx.Text) * kaitenkaku / NstepV + 0.001
        moji2 = VB6.Format(LL, "####0.0")
        Size = ki.MeasureString(moji2, moji)
        yokodou = Size.Width
        mojisizeHendV = Size.Height
        ki.DrawString(moji2 + "deg.", moji, Brushes.Black, daihenbox - yokodou / 2, y + hMax - mojisizeHendV - 5)

        moji2 = VB6.Format(UcamStartxV, "#####0.00000")
        Size = ki.MeasureString(moji2, moji)
        yokodou = Size.Width
        mojisizeHendV = Size.Height

        '隣接凸部内指値設定ver
        If InnerFlag = 0 And CamTypeV <> 3 Then
            If CamTypeV = 2 Then
                daihenhaniV = BtenXV
                daihenhaniVa = BtenYV
                daihenbox = daihenhaniV * passV + x
                yyy = daihenhaniVa * ypassV + y
                ki.DrawLine(pen, daihenbox, yyy, x + hh, yyy)
                ki.DrawLine(pen, daihenbox, yyy, daihenbox, y + hMax)
                DrawP.ForeColor = Color.Black
                moji2 = VB6.Format(SugakuMinus * daihenhaniVa, "##0.000")
                Size = ki.MeasureString(moji2, moji)
                yokodou = Size.Width
                mojisizeHendV = Size.Height
                ki.DrawString(moji2 + "mm", moji, Brushes.Black, x + hh + 300, (yyy - mojisizeHendV / 2))

                moji2 = VB6.Format(NstepBV, "####0")
                Size = ki.MeasureString(moji2, moji)
                yokodou = Size.Width
                mojisizeHendV = Size.Height
                ki.DrawString(moji2 + "ｽﾃｯﾌﾟ", moji, Brushes.Black, daihenbox - yokodou / 2, y + hMax + 5)
                LL = NstepBV * kaitenkaku / NstepV + 0.001
                moji2 = VB6.Format(LL, "####0.0")
                Size = ki.MeasureString(moji2, moji)
                yokodou = Size.Width
                mojisizeHendV = Size.Height
                ki.DrawString(moji2 + "deg.", moji, Brushes.Black, daihenbox - yokodou / 2, y + hMax + mojisizeHendV + 5)

                moji2 = VB6.Format(daihenhaniV, "#####0.00000")
                Size = ki.MeasureString(moji2, moji)
                yokodou = Size.Width
                mojisizeHendV = Size.Height
                ki.DrawString(moji2 + "mm", moji, Brushes.Black, daihenbox - yokodou / 2, y + hMax + mojisizeHendV * 2 + 5)
            End If
            If CamTypeV < 2 Then
                ' θ is the angle of the total rise over the arc length, so a rise of 7.854 over
                ' 7.854 gives 45 degrees; for CamTypeV 2 the break point's rise over its run is
                ' used.
                a = 180 / pai * Math.Atan(DeltaThV * NstepV / syuu)
            End If
            If CamTypeV = 2 Then
                a = 180 / pai * Math.Atan(BtenYV / BtenXV)
            End If

            moji2 = VB6.Format(a, "#####0.000")
            Size = ki.MeasureString(moji2, moji)
            tx0 = x + hh * 0.2
            tY0 = y + 5
            ki.DrawString("θ＝" & moji2 & " 度", moji, Brushes.Black, tx0, tY0)

            l = hh * 0.15
            If CamTypeV < 2 Then
                a = Math.Atan(DeltaThV * NstepV / syuu)
            End If
            If CamTypeV = 2 Then
                a = Math.Atan(BtenYV / BtenXV)
            End If
            ' The arc of radius 0.15 × hh about the frame's top-left corner starts at −(360 − θ)
            ' degrees, which is θ, and sweeps back by θ to the top edge, spanning the angle below
            ' it.
            kaku = pai * 2 - a
            l2 = 0
            DrawP.ForeColor = Color.Black
            ki.DrawArc(pen, x - l, y - l, l * 2, l * 2, CSng(-kaku * 180 / pai), CSng(-a * 180 / pai))
        End If
        ' Restores the step range saved at the start, undoing the widening used for drawing.
        SstepV = Csstep
        EstepV = Csstep1
        moji.Dispose()
        moji = New Font("ＭＳ 明朝", 9, FontStyle.Regular)
        moji.Dispose()
        black.Dispose()
        pen.Dispose()
        dotpen.Dispose()
        ki.Dispose()
        ' Invalidate makes the picture box repaint with the updated bitmap.
        DrawP.Invalidate()
    End Sub

End Class
