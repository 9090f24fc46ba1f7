' Renders a projected 3-D view of the current input data points into the bitmap of the AspP
' picture box. It first writes a title and summary values in the upper right: peak, valley, P-V
' and RMS OPD in mm and in wavelengths, or max/min data. It then turns every point from NDPstat to
' NDPend by two viewing angles onto a plane and derives a pixel scale that fits the projected
' extent into the box. Finally it draws three axis lines with labels and a dot for each point.
' Projected bounds, axis endpoints and scales are written to shared form fields (xpmin, x_pxs,
' as_xpsca and similar) as it goes, so an early stop chosen by DataLocalPlotFlag still leaves them
' set.
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class AspG
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' DataLocalPlotFlag sets how far drawing goes: 0 stops after the text and scale, 1 stops after
    ''' the axes, and any other value also plots the points. xAlphat (tilt) and yBetat (turn) are
    ''' angles in degrees. The ByRef arguments are only read here.
    ''' </summary>
    Private Sub PlotInpData2(ByRef DataLocalPlotFlag As Short, ByRef xAlphat As Double, ByRef yBetat As Double)
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '   Module Name : PlotInpData2
        '   Function    : Plot Individual Data
        '
        '   year/month/day
        '   2005/November/4th 'Devide Ref&Err Item 
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim iPoint As Integer, Krf As Integer, s As Double, DP As Integer
        Dim xp As Double, yp As Double
        Dim xpt As Double, ypt As Double
        Dim xpta As Double, ypta As Double
        Dim xptb As Double, yptb As Double
        Dim xpsc As Double, ypsc As Double, zpsc As Double, xtlin As Double, ytlin As Double, ztlin As Double
        Dim xps As Double, xpe As Double, yps As Double, ype As Double, zps As Double, zpe As Double
        Dim xstr As String, ystr As String, zstr As String
        Dim xlen As Double, ylen As Double, zlen As Double, zzlin As Double
        Dim len1 As Double, len2 As Double, slen1 As Double, slen2 As Double
        Dim Phi As Double, Theta As Double, Psi As Double, alp As Double, bet As Double
        Dim xtxs As Double, xtxe As Double, xtys As Double, xtye As Double
        Dim ytxs As Double, ytxe As Double, ytys As Double, ytye As Double
        Dim ALSgn As Double, ztxs As Double, ztxe As Double, ztys As Double, ztye As Double, zlin As Double
        Dim xstr1 As String, xstr2 As String, xstr3 As String
        Dim ystr1 As String, ystr2 As String, ystr3 As String
        Dim zstr1 As String, zstr2 As String, zstr3 As String
        Dim Im As Integer, Nm As Integer

        Dim a1 As Single, a2 As Single, a3 As Single, a4 As Single, a5 As Single, a6 As Single
        Dim fila1 As String, fila2 As String, fila3 As String
        Dim xtmax As Double, xtmin As Double, ytmax As Double, ytmin As Double
        Dim zpmax As Double, zpmin As Double
        Dim xtlen As Double, ytlen As Double
        Dim slen As Double
        Dim sx As Double, sy As Double, sz As Double
        Dim sxp As Double, syp As Double
        Dim w1 As Double, wid1 As Double, h1 As Double
        Dim w2 As Double, wid2 As Double, h2 As Double
        Dim sx1 As Double, sy1 As Double
        ' Create graphics object for memory bitmap.
        '
        If (AspP.Image Is Nothing) Then
            ' The bitmap is made once, at the client size of that moment, and is reused by later
            ' calls. The Graphics below draws into it rather than onto the screen, and
            ' AspP.Invalidate at each normal exit shows the result.
            AspP.Image = New Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
        End If

        Dim g As Graphics = Graphics.FromImage(AspP.Image)
        ' Clearing the whole visible area to white on every call removes the previous plot before
        ' anything new is drawn.
        g.FillRectangle(Brushes.White, g.VisibleClipBounds)
        Dim bf As New System.Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim fl As New SizeF
        Dim xdtaw() As Double
        Dim ydtaw() As Double, xpp As Double, ypp As Double, zpp As Double

        Dim xmin As Double, xmax As Double, ymin As Double, ymax As Double, xpwd As Double, ypwd As Double

        '
        On Error GoTo err_PlotInpData2
        '
        s = 3.14159 / 180

        ' The arrays below are dimensioned 0 to NOBS, so NDPstat and NDPend must lie in that
        ' range; an index beyond it raises an error that jumps to err_PlotInpData2. The s set just
        ' above converts degrees to radians for every Cos and Sin below.
        DP = NOBS
        Nm = 1

        ' 初期化
        Dim Xdtas(DP, Nm) As Double
        Dim Ydtas(DP, Nm) As Double
        Dim Zdtas(DP) As Double

        xmin = as_xzero
        xmax = as_xzero + AspP.Width * 0.7

        ymin = as_yzero - AspP.Height * 0.7
        ymax = as_yzero

        ' タイトル出力
        Dim tstr As String
        Dim strl As String, strnbr As String
        Dim wid As Double, hgt As Single
        ' Options 2 and 4 jump past the title. Otherwise the first 60 characters of Asp_Title are
        ' drawn half a text height in from the top-left corner.
        If (AspgControlOption = 2 Or AspgControlOption = 4) Then
            GoTo Title100
        End If
        tstr = Mid(Asp_Title, 1, 60)
        fl = g.MeasureString(tstr, bf)
        w1 = fl.Width
        h1 = fl.Height
        sxp = h1 * 0.5
        syp = h1 * 0.5
        g.DrawString(tstr, bf, Brushes.Black, sxp, syp)      ' print Title
Title100:

        ' Peak line: the value is formatted in scientific notation with five decimals. Option 2
        ' adds mm and the same value in wavelengths, option 4 labels it Peak, and other options
        ' label it Max data. Language chooses English or Japanese text.
        tstr = VB6.Format(as_ydmaxS, "0.00000E+00")
        If (AspgControlOption = 2) Then     ' OPD
            If (Language = "ENG") Then
                strl = "Peak OPD= "
                tstr = strl & tstr & "mm("
            Else
                strl = "Peak OPD値= "
                tstr = strl & tstr & "mm("
            End If
            ' Dividing mm by WaveLen*0.001 gives the count of waves, so WaveLen is in thousandths
            ' of a mm. For example, a peak of 0.00055 mm at WaveLen 0.55 gives 0.00055 / 0.00055 =
            ' 1 wave.
            slen = as_ydmaxS / (WaveLen(SPDwaveNbr) * 0.001)           ' S&P Version (17/04/07)
            strnbr = VB6.Format(slen, "0.00E+00")
            If (Language = "ENG") Then
                strl = " WVL)"
            Else
                strl = "λ)"
            End If
            tstr = tstr & strnbr & strl
        Else
            If (AspgControlOption = 4) Then
                If (Language = "ENG") Then     ' S&P Version (17/04/07)
                    strl = "Peak= "
                    tstr = strl & tstr
                Else
                    strl = "ピーク値= "
                    tstr = strl & tstr
                End If
            Else
                If (Language = "ENG") Then     ' S&P Version (17/04/07)
                    strl = "Max data=  "
                    tstr = strl & tstr
                Else
                    strl = "データ最大値= "
                    tstr = strl & tstr
                End If
            End If
        End If

        fl = g.MeasureString(tstr, bf)
        w1 = fl.Width
        h1 = fl.Height
        ' Summary lines are right-aligned with one text height of margin from the right edge. They
        ' are stacked at 0.1 text height plus 1, 2, 3 and 4 text heights for peak, valley, P-V and
        ' RMS.
        sxp = AspP.Width - w1 - h1
        syp = h1 * 0.1 + h1                    ' Coordinate of Y
        g.DrawString(tstr, bf, Brushes.Black, sxp, syp)     ' Print Max Value

        tstr = VB6.Format(as_ydminS, "0.00000E+00")
        If (AspgControlOption = 2) Then     ' OPD
            If (Language = "ENG") Then
                strl = "Valley OPD= "
                tstr = strl & tstr & "mm("
            Else
                strl = "Valley OPD値= "
                tstr = strl & tstr & "mm("
            End If
            slen = as_ydminS / (WaveLen(SPDwaveNbr) * 0.001)           ' S&P Version (17/04/07)
            strnbr = VB6.Format(slen, "0.00E+00")
            If (Language = "ENG") Then
                strl = " WVL)"
            Else
                strl = "λ)"
            End If
            tstr = tstr & strnbr & strl
        Else
            If (AspgControlOption = 4) Then     ' S&P Version (17/04/07)
                If (Language = "ENG") Then
                    ' Option 4 builds a fixed zero-minimum text, but the check below leaves it
                    ' undrawn, so the second row stays empty for that option.
                    tstr = "Minimum Value= 0.000E+00"
                Else
                    tstr = "最小値= 0.000E+00"
                End If
            Else
                If (Language = "ENG") Then     ' S&P Version (17/04/07)
                    strl = "Minimum Data= "
                    tstr = strl & tstr
                Else
                    strl = "データ最小値= "
                    tstr = strl & tstr
                End If
            End If
        End If

        fl = g.MeasureString(tstr, bf)
        w1 = fl.Width
        h1 = fl.Height
        sxp = AspP.Width - w1 - h1
        syp = h1 * 0.1 + h1 * 2         ' Coordinate of Y
        If (AspgControlOption <> 4) Then        ' S&P Version (17/04/07)
            g.DrawString(tstr, bf, Brushes.Black, sxp, syp)     ' Print Min Value
        End If
        If (AspgControlOption = 2) Then     ' OPD
            ' P-V is peak minus valley; for example, peak 0.002 and valley -0.001 give 0.003 mm,
            ' which is shown as well in waves.
            zzlin = as_ydmaxS - as_ydminS
            tstr = VB6.Format(zzlin, "0.00E+00")
            If (Language = "ENG") Then
                strl = "P-V OPD= "
                tstr = strl & tstr & "mm("
            Else
                strl = "P-V OPD値= "
                tstr = strl & tstr & "mm("
            End If
            zzlin = zzlin / (WaveLen(SPDwaveNbr) * 0.001)         ' S&P Version (17/04/07)
            ' PVopd is set to the P-V value in waves, not in mm; it is the only shared field this
            ' text section writes.
            PVopd = zzlin
            strnbr = VB6.Format(zzlin, "0.00E+00")
            If (Language = "ENG") Then
                strl = " WVL)"
            Else
                strl = "λ)"
            End If
            tstr = tstr & strnbr & strl


            fl = g.MeasureString(tstr, bf)
            w1 = fl.Width
            h1 = fl.Height
            sxp = AspP.Width - w1 - h1
            syp = h1 * 0.1 + h1 * 3         ' Coordinate of Y
            g.DrawString(tstr, bf, Brushes.Black, sxp, syp)

        End If

        If (AspgControlOption = 2) Then     ' OPD
            tstr = VB6.Format(WvfRms, "0.00000E+00")
            ' The '@' pattern right-aligns the formatted number in an eleven-character field,
            ' padding shorter strings with leading spaces.
            tstr = VB6.Format(tstr, "@@@@@@@@@@@")
            If (Language = "ENG") Then
                strl = "RMS OPD= "
                tstr = strl & tstr & "mm"
            Else
                strl = "RMS OPD値= "
                tstr = strl & tstr & "mm"
            End If
            slen = WvfRms / (WaveLen(SPDwaveNbr) * 0.001)         ' S&P Version (17/04/07)
            strnbr = VB6.Format(slen, "0.00E+00")
            If (Language = "ENG") Then
                strl = " WVL)"
                tstr = tstr & "(" & strnbr & strl
            Else
                strl = "λ)"
                tstr = tstr & "(" & strnbr & strl
            End If

            fl = g.MeasureString(tstr, bf)
            w1 = fl.Width
            h1 = fl.Height
            sxp = AspP.Width - w1 - h1
            syp = h1 * 0.1 + h1 * 4         ' Coordinate of Y
            g.DrawString(tstr, bf, Brushes.Black, sxp, syp)     ' Print RMS Value
        End If

        '   ////////////////////////////////////////////////////////////////////
        '   3-D Surface Figure description Coordinate Calculation
        '   ////////////////////////////////////////////////////////////////////

        '   ////////////////////////////////////////////////////////////////////
        '   convert rectangular Coordinate to DisPlay Coordinate(using rot.Matrix)
        '   --- set initial datas ---
        DP = NDPstat
        Krf = 1

        ' The min/max trackers are seeded with the first point so every comparison starts from a
        ' real value. Krf fixes the second array index at 1.
        Xdtas(DP, Krf) = Xdata(DP)
        Zdtas(DP) = Xdatb(DP)
        Ydtas(DP, Krf) = Ydata(DP)

        ' The point is turned by yBetat about the vertical Y axis, giving screen x = x cos β + z
        ' sin β and depth = -x sin β + z cos β. It is then tilted by xAlphat, giving screen y = y
        ' cos α - depth sin α. With α = β = 0 the result is just (x, y); with β = 90 and α = 0,
        ' screen x becomes z.
        xtxs = Xdtas(DP, Krf) * Math.Cos(yBetat * s) + Zdtas(DP) * Math.Sin(yBetat * s)
        ytxs = Ydtas(DP, Krf) * Math.Cos(xAlphat * s) - (-Xdtas(DP, Krf) * Math.Sin(yBetat * s) + Zdtas(DP) * Math.Cos(yBetat * s)) * Math.Sin(xAlphat * s)

        xpmin = xtxs
        xpmax = xtxs
        ypmin = ytxs
        ypmax = ytxs

        xtmax = Xdtas(DP, Krf)
        xtmin = Xdtas(DP, Krf)
        ytmax = Ydtas(DP, Krf)
        ytmin = Ydtas(DP, Krf)
        zpmax = Zdtas(DP)
        zpmin = Zdtas(DP)

        ' The remaining points get the same projection. Projected bounds (xpmin to ypmax) and raw
        ' data bounds (xtmin to zpmax) are widened point by point.
        For iPoint = NDPstat + 1 To NDPend

            Xdtas(iPoint, Krf) = Xdata(iPoint)
            Zdtas(iPoint) = Xdatb(iPoint)
            Ydtas(iPoint, Krf) = Ydata(iPoint)
            xtxs = Xdtas(iPoint, Krf) * Math.Cos(yBetat * s) + Zdtas(iPoint) * Math.Sin(yBetat * s)
            ytxs = Ydtas(iPoint, Krf) * Math.Cos(xAlphat * s) - (-Xdtas(iPoint, Krf) * Math.Sin(yBetat * s) + Zdtas(iPoint) * Math.Cos(yBetat * s)) * Math.Sin(xAlphat * s)

            If (xpmin > xtxs) Then xpmin = xtxs
            If (xpmax < xtxs) Then xpmax = xtxs
            If (ypmin > ytxs) Then ypmin = ytxs
            If (ypmax < ytxs) Then ypmax = ytxs

            If (xtmin > Xdtas(iPoint, Krf)) Then xtmin = Xdtas(iPoint, Krf)
            If (xtmax < Xdtas(iPoint, Krf)) Then xtmax = Xdtas(iPoint, Krf)
            If (ytmin > Ydtas(iPoint, Krf)) Then ytmin = Ydtas(iPoint, Krf)
            If (ytmax < Ydtas(iPoint, Krf)) Then ytmax = Ydtas(iPoint, Krf)
            If (zpmin > Zdtas(iPoint)) Then zpmin = Zdtas(iPoint)
            If (zpmax < Zdtas(iPoint)) Then zpmax = Zdtas(iPoint)

        Next iPoint

        '   PLOT SCALE
        '        ---- X- Y- Z-
        '        ---- x1 y1 z1
        '        ---- x2 y2 z2
        '
        '          （３）           座標変換ースケ－ル化座標に変換
        '変換後（単位;ミリメタ－）の３軸 + 方向の座標に変換
        '変換後の座標で最大／最小XYの位置を特定する

        '１
        '軸X　の　長さの最大と最小の座標（それぞれ前と後の端点座標)を求める
        'set Upper-Lower End Coordinate of Length (Length X1 direction)
        xtxs = xtmin * Math.Cos(yBetat * s) + zpmin * Math.Sin(yBetat * s)
        ytxs = ytmin * Math.Cos(xAlphat * s) - (-xtmin * Math.Sin(yBetat * s) + zpmin * Math.Cos(yBetat * s)) * Math.Sin(xAlphat * s)

        ' All three axis lines start from the bounding-box corner (xtmin, ytmin, zpmin), which
        ' need not be a data point. Each projected axis endpoint therefore also widens the
        ' projected bounds, so the axes stay inside the area that gets scaled.
        If (xpmin > xtxs) Then xpmin = xtxs
        If (xpmax < xtxs) Then xpmax = xtxs
        If (ypmin > ytxs) Then ypmin = ytxs
        If (ypmax < ytxs) Then ypmax = ytxs

        ' X axis end: only x moves to xtmax, while y and z stay at their minima.
        xtxe = xtmax * Math.Cos(yBetat * s) + zpmin * Math.Sin(yBetat * s)
        ytxe = ytmin * Math.Cos(xAlphat * s) - (-xtmax * Math.Sin(yBetat * s) + zpmin * Math.Cos(yBetat * s)) * Math.Sin(xAlphat * s)

        If (xpmin > xtxe) Then xpmin = xtxe
        If (xpmax < xtxe) Then xpmax = xtxe
        If (ypmin > ytxe) Then ypmin = ytxe
        If (ypmax < ytxe) Then ypmax = ytxe

        'X1軸　の　印字用座標
        x_pxs = xtxs
        x_pys = ytxs
        x_pxe = xtxe
        x_pye = ytxe

        'Y1軸　の　印字用座標
        xtxs = xtmin * Math.Cos(yBetat * s) + zpmin * Math.Sin(yBetat * s)
        ytxs = ytmin * Math.Cos(xAlphat * s) - (-xtmin * Math.Sin(yBetat * s) + zpmin * Math.Cos(yBetat * s)) * Math.Sin(xAlphat * s)

        If (xpmin > xtxs) Then xpmin = xtxs
        If (xpmax < xtxs) Then xpmax = xtxs
        If (ypmin > ytxs) Then ypmin = ytxs
        If (ypmax < ytxs) Then ypmax = ytxs

        xtxe = xtmin * Math.Cos(yBetat * s) + zpmin * Math.Sin(yBetat * s)
        ' The Y axis runs from the same corner to ytmax; the Z axis below runs to zpmax in the
        ' same way.
        ytxe = ytmax * Math.Cos(xAlphat * s) - (-xtmin * Math.Sin(yBetat * s) + zpmin * Math.Cos(yBetat * s)) * Math.Sin(xAlphat * s)

        If (xpmin > xtxe) Then xpmin = xtxe
        If (xpmax < xtxe) Then xpmax = xtxe
        If (ypmin > ytxe) Then ypmin = ytxe
        If (ypmax < ytxe) Then ypmax = ytxe

        ' Axis endpoints are kept in the shared x_p*, y_p* and z_p* fields in projected units;
        ' they become pixels only when the axes are drawn.
        y_pxs = xtxs
        y_pys = ytxs
        y_pxe = xtxe
        y_pye = ytxe

        xtxs = xtmin * Math.Cos(yBetat * s) + zpmin * Math.Sin(yBetat * s)
        ytxs = ytmin * Math.Cos(xAlphat * s) - (-xtmin * Math.Sin(yBetat * s) + zpmin * Math.Cos(yBetat * s)) * Math.Sin(xAlphat * s)

        If (xpmin > xtxs) Then xpmin = xtxs
        If (xpmax < xtxs) Then xpmax = xtxs
        If (ypmin > ytxs) Then ypmin = ytxs
        If (ypmax < ytxs) Then ypmax = ytxs

        xtxe = xtmin * Math.Cos(yBetat * s) + zpmax * Math.Sin(yBetat * s)
        ytxe = ytmin * Math.Cos(xAlphat * s) - (-xtmin * Math.Sin(yBetat * s) + zpmax * Math.Cos(yBetat * s)) * Math.Sin(xAlphat * s)

        If (xpmin > xtxe) Then xpmin = xtxe
        If (xpmax < xtxe) Then xpmax = xtxe
        If (ypmin > ytxe) Then ypmin = ytxe
        If (ypmax < ytxe) Then ypmax = ytxe

        z_pxs = xtxs
        z_pys = ytxs
        z_pxe = xtxe
        z_pye = ytxe

        '   (SCALE=PAINTDISTANCE /  PLOTTINGDISTANCE)
        '
        '          （２）　　描画時のスケ－ルの計算（as_xpsca、as_ypsca）　　単位（ミリ／ピクセル）
        ' SET PLOTTING SCALE (X DIREC)
        as_xpsca = 0.0#
        ' Pixels per projected unit are 70% of the box width over the projected x span, times
        ' AspScaleFactor; width 500, span 10 and factor 1 give 35. A zero span leaves the scale at
        ' 0, so all x positions collapse onto the origin instead of dividing by zero.
        If (xpmax - xpmin = 0.0#) Then
        Else
            as_xpsca = AspP.Width * 0.7 / (xpmax - xpmin) * AspScaleFactor
        End If
        '       1　　（幅）ミリあたり、何ピクセルになるか。倍率である。
        '       本当のＸ値とＹ値を、描画する線の本数を比例的にふやしておくこと。
        ' SET PLOTTING SCALE (Y DIREC)
        as_ypsca = 0.0#
        If (ypmax - ypmin = 0.0#) Then
        Else
            ' The Y scale uses 67% of the box height over the projected y span in the same way,
            ' again left at 0 for a zero span.
            as_ypsca = AspP.Height * 0.67 / (ypmax - ypmin) * AspScaleFactor
        End If
        '       1　　（高さ）ミリあたり、何ピクセルになるか。倍率である。
        '       本当のＸ値とＹ値を、描画する線の本数を比例的にふやしておくこと。
        If (AspPlotScale = 0) Then
            ' With AspPlotScale 0, both axes take the smaller scale so the view keeps its shape;
            ' for example, x 35 and y 20 give 20 for both. When the y scale is the one lowered,
            ' as_yzero is reset to 30% of the height plus the new pixel height of the plot, the
            ' baseline from which y is drawn upward.
            If (as_ypsca >= as_xpsca) Then
                as_ypsca = as_xpsca
                as_yzero = AspP.Height * 0.3 + ((ypmax - ypmin) * as_ypsca)
            Else
                as_xpsca = as_ypsca
            End If
        End If
        '
        'X-Y---XY-MIN---XY-MAX
        If (DataLocalPlotFlag = 0) Then
            ' Flag 0 ends here with the text drawn and the shared projection and scale fields set,
            ' but with no axes or points.
            g.Dispose()
            bf.Dispose()
            AspP.Invalidate()
            Exit Sub
        End If
        ' Axes are skipped only when AspPlotFlag is positive and D3Axis is 0.
        If (AspPlotFlag > 0 And D3Axis = 0) Then
            ' No 3-D Model Plot

        Else
            ' A projected value becomes a pixel by taking its offset from the projected minimum,
            ' scaling it, and adding as_xzero and the user shift. Y is subtracted from as_yzero
            ' because screen y grows downward, so the lowest projected y sits on as_yzero plus
            ' as_yzero_move.
            xtxs = as_xzero + (x_pxs - xpmin) * as_xpsca + as_xzero_move
            ytxs = as_yzero - (x_pys - ypmin) * as_ypsca + as_yzero_move

            xtxe = as_xzero + (x_pxe - xpmin) * as_xpsca + as_xzero_move
            ytxe = as_yzero - (x_pye - ypmin) * as_ypsca + as_yzero_move

            sx = xtxs
            sy = ytxs
            sx1 = xtxe
            sy1 = ytxe
            g.DrawLine(Pens.Black, CSng(sx), CSng(sy), CSng(sx1), CSng(sy1))
            ' X1プリント
            xstr = "x1"
            ' The axis name defaults to x1. It is replaced by the FxVar text box of AspFit or
            ' AspFit2 (chosen by AspSplineMode) when AspFuncVar is set, and by S when a nonzero
            ' option is used with RayInterFace 5 or 51.
            If (AspFuncVar <> "" And AspSplineMode = 0) Then
                xstr = AspFit.Controls("FxVar").Text
            ElseIf (AspFuncVar <> "" And AspSplineMode = 1) Then
                xstr = AspFit2.Controls("FxVar").Text
            End If
            If (AspgControlOption <> 0 And (RayInterFace = 5 Or RayInterFace = 51)) Then
                If (Language = "ENG") Then
                    xstr = "S"
                Else
                    xstr = "S(球欠方向)"
                End If
            End If
            fl = g.MeasureString(xstr, bf)
            w1 = fl.Width
            h1 = fl.Height
            ' The name goes just past the axis end, shifted left by its own width when the axis
            ' runs leftward, so it stays clear of the line.
            If (sx <= sx1) Then
                sxp = sx1
            Else
                sxp = sx1 - w1
            End If
            syp = sy1           ' Coordinate of Y
            g.DrawString(xstr, bf, Brushes.Black, sxp, syp)      ' print S
            ' Xプリント- 端点座標-

            xstr = VB6.Format(as_xdmax, "0.000E+00")
            ' The max value is centred on the axis end, one text height below it if the end is
            ' lower on screen than the start, otherwise above it.
            xstr = VB6.Format(xstr, "@@@@@@@@@")
            fl = g.MeasureString(xstr, bf)
            w1 = fl.Width
            h1 = fl.Height
            If (sx <= sx1) Then
                sxp = sx1 - w1 * 0.5
            Else
                sxp = sx1 - w1 * 0.5
            End If
            If (sy <= sy1) Then
                syp = sy1 + h1 * 1.1
            Else
                syp = sy1 - h1 * 1.1
            End If
            g.DrawString(xstr, bf, Brushes.Black, sxp, syp)      ' print Max Value
            ' In this S/T mode the axis start also gets its minimum value, drawn just below the
            ' start point.
            If (AspgControlOption <> 0 And (RayInterFace = 5 Or RayInterFace = 51)) Then

                xstr = VB6.Format(as_xdmin, "0.000E+00")
                xstr = VB6.Format(xstr, "@@@@@@@@@")
                fl = g.MeasureString(xstr, bf)
                w1 = fl.Width
                h1 = fl.Height
                sxp = sx
                syp = sy + h1 * 1.1
                g.DrawString(xstr, bf, Brushes.Black, sxp, syp)      ' print Min Value

            End If
            'Y1
            xtxs = as_xzero + (y_pxs - xpmin) * as_xpsca + as_xzero_move
            ytxs = as_yzero - (y_pys - ypmin) * as_ypsca + as_yzero_move

            xtxe = as_xzero + (y_pxe - xpmin) * as_xpsca + as_xzero_move
            ytxe = as_yzero - (y_pye - ypmin) * as_ypsca + as_yzero_move

            sx = xtxs
            sy = ytxs
            sx1 = xtxe
            sy1 = ytxe
            g.DrawLine(Pens.Black, CSng(sx), CSng(sy), CSng(sx1), CSng(sy1))

            ' The Y axis caption reads F(x1=as_xdmin, x2=as_xbmin), using the same variable names
            ' as the other axes; for example, F(x1=1.000E+00, x2=2.000E+00).
            ystr = "F(x1="
            If (AspFuncVar <> "" And AspSplineMode = 0) Then
                ystr = "F(" & AspFit.Controls("FxVar").Text & "="
            ElseIf (AspFuncVar <> "" And AspSplineMode = 1) Then
                ystr = "F(" & AspFit2.Controls("FxVar").Text & "="
            End If
            xstr = VB6.Format(as_xdmin, "0.000E+00")
            xstr = VB6.Format(xstr, "@@@@@@@@@")
            ystr = ystr & xstr & ", "

            xstr = "x2"
            If (AspFuncVar2 <> "" And AspSplineMode = 0) Then
                xstr = AspFit.Controls("FxVar2").Text
            ElseIf (AspFuncVar2 <> "" And AspSplineMode = 1) Then
                xstr = AspFit2.Controls("FxVar2").Text
            End If
            If (AspgControlOption <> 0 And (RayInterFace = 5 Or RayInterFace = 51)) Then
                xstr = ""
            End If
            ystr = ystr & xstr         ' &＝＿＿の部分を作成
            ystr = ystr & "="
            xstr = VB6.Format(as_xbmin, "0.000E+00")
            xstr = VB6.Format(xstr, "@@@@@@@@@")
            ystr = ystr & xstr
            ystr = ystr & ")"
            ' In S/T mode the caption becomes only the intensity label; the x2 name was already
            ' blanked above.
            If (AspgControlOption <> 0 And (RayInterFace = 5 Or RayInterFace = 51)) Then
                If (Language = "ENG") Then
                    ystr = "Intensity"
                Else

                    ystr = "強度"
                End If
            End If
            fl = g.MeasureString(ystr, bf)
            w2 = fl.Width
            h2 = fl.Height
            sxp = sx1 - w2 * 0.5
            ' The caption sits two text heights above the top end when the axis points up on
            ' screen, and just below the end otherwise.
            If (sy1 <= sy) Then
                syp = sy1 - h2 * 1.1 * 2
            Else
                syp = sy1 + h2 * 1.1
            End If
            g.DrawString(ystr, bf, Brushes.Black, sxp, syp)      ' print F( x1=____ ,x2=____)

            ' Yプリント- 端点座標-

            ystr = VB6.Format(as_ydmax, "0.000E+00")
            ystr = VB6.Format(ystr, "@@@@@@@@@")
            fl = g.MeasureString(ystr, bf)
            w2 = fl.Width
            h2 = fl.Height
            sxp = sx1 - w2 * 0.5
            If (sy1 <= sy) Then
                syp = sy1 - h2 * 1.1
            Else
                syp = sy1
            End If
            ' At a tilt of ±90 degrees the y term is multiplied by a cosine near zero, so the Y
            ' axis shrinks to almost a point and its max and min labels would overlap; both are
            ' then skipped.
            If (Math.Abs(xAlphat) <> 90) Then       ' Y - AXIS (alp<>0)
                g.DrawString(ystr, bf, Brushes.Black, sxp, syp)      ' print Max Value
            End If

            ystr = VB6.Format(as_ydmin, "0.000E+00")
            ystr = VB6.Format(ystr, "@@@@@@@@@")
            fl = g.MeasureString(ystr, bf)
            w2 = fl.Width
            h2 = fl.Height
            sxp = sx - w2 * 0.5
            If (sy1 <= sy) Then
                syp = sy
            Else
                syp = sy - h2 * 1.1
            End If
            If (AspgControlOption <> 0 And (RayInterFace = 5 Or RayInterFace = 51)) Then

                ystr = ""
            End If
            If (Math.Abs(xAlphat) <> 90) Then           ' y - AXIS is same as MAx value (alp <>0 )
                g.DrawString(ystr, bf, Brushes.Black, sxp, syp)      ' print Min Value
            End If
            'Z
            xtxs = as_xzero + (z_pxs - xpmin) * as_xpsca + as_xzero_move
            ytxs = as_yzero - (z_pys - ypmin) * as_ypsca + as_yzero_move

            xtxe = as_xzero + (z_pxe - xpmin) * as_xpsca + as_xzero_move
            ytxe = as_yzero - (z_pye - ypmin) * as_ypsca + as_yzero_move

            sx = xtxs
            sy = ytxs
            sx1 = xtxe
            sy1 = ytxe

            ' The Z axis is drawn and labelled like the X axis, using x2 or T as its name and
            ' as_xbmax and as_xbmin as its values.
            g.DrawLine(Pens.Black, CSng(sx), CSng(sy), CSng(sx1), CSng(sy1))         ' Z - AXIS
            xstr = "x2"
            If (AspFuncVar2 <> "" And AspSplineMode = 0) Then
                xstr = AspFit.Controls("FxVar2").Text
            ElseIf (AspFuncVar2 <> "" And AspSplineMode = 1) Then
                xstr = AspFit2.Controls("FxVar2").Text
            End If
            If (AspgControlOption <> 0 And (RayInterFace = 5 Or RayInterFace = 51)) Then
                If (Language = "ENG") Then
                    xstr = "T"
                Else
                    xstr = "T(子午方向)"
                End If
            End If
            fl = g.MeasureString(xstr, bf)
            w1 = fl.Width
            h1 = fl.Height
            ' The name goes left of the end when the Z axis runs leftward on screen, following the
            ' same rule as the X axis.
            If (sx1 <= sx) Then
                sxp = sx1 - w1
            Else
                sxp = sx1
            End If
            syp = sy1           ' Coordinate of Y
            g.DrawString(xstr, bf, Brushes.Black, sxp, syp)      ' print T
            ' Xプリント- 端点座標-

            xstr = VB6.Format(as_xbmax, "0.000E+00")
            xstr = VB6.Format(xstr, "@@@@@@@@@")
            fl = g.MeasureString(xstr, bf)
            w1 = fl.Width
            h1 = fl.Height
            If (sx1 <= sx) Then
                sxp = sx1 - w1 * 0.5
            Else
                sxp = sx1 - w1 * 0.5
            End If
            If (sy <= sy1) Then
                syp = sy1 + h1 * 1.1
            Else
                syp = sy1 - h1 * 1.1
            End If
            g.DrawString(xstr, bf, Brushes.Black, sxp, syp)      ' print Max Value
            ' In S/T mode the start point also gets as_xbmin, placed above it, while the X axis
            ' puts its minimum below.
            If (AspgControlOption <> 0 And (RayInterFace = 5 Or RayInterFace = 51)) Then

                xstr = VB6.Format(as_xbmin, "0.000E+00")
                xstr = VB6.Format(xstr, "@@@@@@@@@")
                fl = g.MeasureString(xstr, bf)
                w1 = fl.Width
                h1 = fl.Height
                AspP.ForeColor = Color.Black
                sxp = sx
                syp = sy - h1 * 1.1
                g.DrawString(xstr, bf, Brushes.Black, sxp, syp)      ' print Min Value

            End If

        End If
L100:
        ' Flag 1 ends after the axes, leaving the points undrawn.
        If (DataLocalPlotFlag = 1) Then
            g.Dispose()
            bf.Dispose()
            AspP.Invalidate()
            Exit Sub
        End If
        Krf = 1
        '   Draw Data Point
        For iPoint = NDPstat To NDPend    '        point number
            ' Each point is projected again with the same formula used for the bounds, so it lands
            ' inside the scaled area.
            xp = Xdtas(iPoint, Krf) * Math.Cos(yBetat * s) + Zdtas(iPoint) * Math.Sin(yBetat * s)
            yp = Ydtas(iPoint, Krf) * Math.Cos(xAlphat * s) - (-Xdtas(iPoint, Krf) * Math.Sin(yBetat * s) + Zdtas(iPoint) * Math.Cos(yBetat * s)) * Math.Sin(xAlphat * s)

            xpp = as_xzero + (xp - xpmin) * as_xpsca + as_xzero_move
            ypp = as_yzero - (yp - ypmin) * as_ypsca + as_yzero_move
            sx = xpp
            sy = ypp
            ' A 4 by 4 pixel filled circle centred on the point; its box starts 2 pixels up and to
            ' the left.
            g.FillEllipse(Brushes.Black, CSng(sx) - 2, CSng(sy) - 2, 4, 4)      ' Plot new point.

        Next iPoint

        'Dispose off the memory Graphics object.
        g.Dispose()
        bf.Dispose()
        AspP.Invalidate()
        Exit Sub
' Any runtime error after On Error jumps here. Because g and bf already exist, they are released,
' the cursor is reset and Err.Number is shown, but AspP is not invalidated.
err_PlotInpData2:
        Cursor.Current = Cursors.Default            ' Cursor設定 (normal)
        g.Dispose()
        bf.Dispose()
        If (Language = "ENG") Then
            MsgBox("Unexpected Error" & vbCrLf & "Aspg--PlotInpData2 Err.Number=" & Err.Number, _
                                              MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました" & vbCrLf & "PlotInpData2 Err.Number=" & Err.Number, _
                                              MsgBoxStyle.OkOnly, AppName)
        End If
        Exit Sub
    End Sub
End Class
