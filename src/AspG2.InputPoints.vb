' Draws a three-dimensional scatter view of the input data points into the ASPP picture box
' bitmap, with a header of summary values and three labelled axes. PlotInpData3 projects each
' point (Xdata, Ydata, Xdatb) through two rotations given in degrees. It then finds the bounding
' box of the projected points and axis ends, and from it derives one common pixel scale and the
' vertical origin as_yzero, which it stores in class fields that other code reads.
' DataLocalPlotFlag sets how far drawing goes: 0 stops after the header and scaling, 1 stops after
' the axes, and any other value also plots the points and invalidates ASPP. AspgControlOption
' picks the header wording and axis labels: 2 gives OPD values in mm and in wavelengths, and 4
' gives peak and intensity text.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class AspG2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xAlphat tilts about the horizontal screen axis and yBetat turns about the vertical data
    ''' axis, both in degrees; all three ByRef parameters are only read here.
    ''' </summary>
    Private Sub PlotInpData3(ByRef DataLocalPlotFlag As Short, ByRef xAlphat As Double, ByRef yBetat As Double)
        Dim zxmax, zxmin As Double
        Dim ndp1, ndp2 As Integer
        Dim Rad As Double
        Dim xs, ys, xe, ye As Double
        Dim xs1, ys1 As Double
        Dim xpos1, ypos1, xpbef, ypbef As Double
        Dim xdiff, ydiff, xslength, yslength As Double
        Dim wdth, hght, wdth2, hght2 As Double
        Dim G_Holder As System.Drawing.Graphics
        Dim dx1, dy1, dx2, dy2 As Single
        Dim n1num, n2num As Integer
        Dim ii, jj As Short
        Dim xdata2(,) As Double
        Dim ydata2(,) As Double
        Dim Xdata_ndp_b() As Double
        Dim xpos, ypos As Double
        Dim xmin_tmp, xmax_tmp, ymin_tmp, ymax_tmp As Double
        Dim yymax, yymin, xxmin, xxmax As Double
        Dim yy0, yy1, rms_wave As String
        Dim yyex, xxex, yy19_ztext As String
        Dim D_yy0, peak_wvl As Double

        ' The bitmap is created only when ASPP has none, so later calls redraw into the existing
        ' bitmap at the size it had when it was first made.
        If ASPP.Image Is Nothing Then
            ASPP.Image = New System.Drawing.Bitmap(ASPP.ClientRectangle.Width, ASPP.ClientRectangle.Height)
        End If
        G_Holder = System.Drawing.Graphics.FromImage(ASPP.Image)
        ' One fixed 9-point font is used for every label; it and the brush are disposed on each of
        ' the three exits.
        Dim sysFont As New System.Drawing.Font("ＭＳ 明朝", 9, FontStyle.Regular)
        Dim myBrush As New SolidBrush(System.Drawing.Color.Black)
        Dim drawSize1 As New System.Drawing.SizeF(0.0F, 0.0F)

        ' Degree-to-radian factor with pi rounded to 3.14159, so an angle of -90 gives a cosine of
        ' about 1.3e-6 rather than exactly 0.
        Rad = 3.14159 / 180

        n1num = NOBS
        n2num = 1
        ' The arrays run from 0 to NOBS, so NDPstat and NDPend must lie in that range; the second
        ' dimension only ever uses index 1.
        ReDim xdata2(n1num, n2num)
        ReDim ydata2(n1num, n2num)
        ReDim Xdata_ndp_b(n1num)

        G_Holder.Clear(Color.White)

        yymax = as_yzero
        yymin = as_yzero - (ASPP.Height * 0.7)
        xxmin = as_xzero
        xxmax = as_xzero + (ASPP.Width * 0.7)

        ' The title is skipped for options 2 and 4; otherwise the first 60 characters of Asp_Title
        ' go half a text height in from the top-left corner.
        If AspgControlOption = 2 Or AspgControlOption = 4 Then
        Else
            ' 図面表題
            yy1 = Mid$(Asp_Title, 1, 60)
            drawSize1 = G_Holder.MeasureString(yy1, sysFont)
            wdth = drawSize1.Width
            hght = drawSize1.Height
            dx1 = hght * 0.5
            dy1 = hght * 0.5
            G_Holder.DrawString(yy1, sysFont, Brushes.Black, dx1, dy1)
        End If

        ' 図面表題の下に、最大値を print
        yy0 = VB6.Format(as_ydmaxS, "0.000E+00")
        If AspgControlOption = 2 Then
            If Language = "ENG" Then
                yy0 = "Peak OPD= " + yy0 + "mm("
            Else
                yy0 = "Peak OPD値= " + yy0 + "mm("
            End If
            ' Converts the value to wavelengths by dividing by WaveLen(SPDwaveNbr) times 0.001,
            ' e.g. 0.0005 / (0.5 * 0.001) = 1; a zero wavelength gives Infinity or NaN in this
            ' Double division rather than an error.
            peak_wvl = as_ydmaxS / (WaveLen((SPDwaveNbr)) * 0.001)
            rms_wave = VB6.Format(peak_wvl, "0.00E+00")
            If Language = "ENG" Then
                yy0 = yy0 + rms_wave + " WVL)"
            Else
                yy0 = yy0 + rms_wave + "λ)"
            End If
        ElseIf AspgControlOption = 4 Then
            If Language = "ENG" Then
                yy0 = "Peak= " + yy0
            Else
                yy0 = "ピーク値= " + yy0
            End If

        Else
            If Language = "ENG" Then
                yy0 = "Max data= " + yy0
            Else
                yy0 = "データ最大値= " + yy0
            End If
        End If

        drawSize1 = G_Holder.MeasureString(yy0, sysFont)
        wdth = drawSize1.Width
        hght = drawSize1.Height
        dx1 = ASPP.Width - wdth - hght
        dy1 = hght * 0.5 + hght
        G_Holder.DrawString(yy0, sysFont, Brushes.Black, dx1, dy1)

        ' 図面表題の下に、最小値を print
        yy0 = VB6.Format(as_ydminS, "0.000E+00")
        If AspgControlOption = 2 Then
            If Language = "ENG" Then
                yy0 = "Valley OPD= " + yy0 + "mm("
            Else
                yy0 = "Valley OPD値= " + yy0 + "mm("
            End If
            ' Same conversion for the valley, so a negative valley gives a negative wave count.
            peak_wvl = as_ydminS / (WaveLen((SPDwaveNbr)) * 0.001)
            rms_wave = VB6.Format(peak_wvl, "0.00E+00")
            If Language = "ENG" Then
                yy0 = yy0 + rms_wave + " WVL)"
            Else
                yy0 = yy0 + rms_wave + "λ)"
            End If
        ElseIf AspgControlOption = 4 Then
            If Language = "ENG" Then
                ' Option 4 uses a fixed zero text here and then does not draw it at all.
                yy0 = "Min= 0.000E+00"
            Else
                yy0 = "最小値= 0.000E+00"
            End If

        Else
            If Language = "ENG" Then
                yy0 = "Min data= " + yy0
            Else
                yy0 = "データ最小値= " + yy0
            End If
        End If

        drawSize1 = G_Holder.MeasureString(yy0, sysFont)
        wdth = drawSize1.Width
        hght = drawSize1.Height
        dx1 = ASPP.Width - wdth - hght
        ' dy1 moves down whether or not this line is drawn, so the P-V and RMS lines below stack
        ' under this slot.
        dy1 = dy1 + hght
        If AspgControlOption = 4 Then
        Else
            G_Holder.DrawString(yy0, sysFont, Brushes.Black, dx1, dy1)
        End If


        ' 図面表題の下に、P-V値を print
        If AspgControlOption = 2 Then
            ' P-V is max minus min, e.g. 0.0003 - (-0.0002) = 0.0005 mm.
            D_yy0 = as_ydmaxS - as_ydminS
            yy0 = VB6.Format(D_yy0, "0.00E+00")
            If Language = "ENG" Then
                yy0 = "P-V OPD= " + yy0 + "mm("
            Else
                yy0 = "P-V OPD値= " + yy0 + "mm("
            End If
            ' PVopd is a class field, so the peak-to-valley value in waves is kept after this call
            ' returns.
            PVopd = D_yy0 / (WaveLen((SPDwaveNbr)) * 0.001)
            rms_wave = VB6.Format(PVopd, "0.00E+00")

            If Language = "ENG" Then
                yy0 = yy0 + rms_wave + " WVL)"
            Else
                yy0 = yy0 + rms_wave + "λ)"
            End If
            drawSize1 = G_Holder.MeasureString(yy0, sysFont)
            wdth = drawSize1.Width
            hght = drawSize1.Height
            dx1 = ASPP.Width - wdth - hght
            dy1 = dy1 + hght

            G_Holder.DrawString(yy0, sysFont, Brushes.Black, dx1, dy1)
        End If


        ' 図面表題の下に、RMS値を print
        If AspgControlOption = 2 Then
            ' WvfRms is read as an already computed value; only option 2 draws this line.
            yy0 = VB6.Format(WvfRms, "0.00000E+00")
            If Language = "ENG" Then
                yy0 = "RMS OPD= " + yy0 + "mm"
            Else
                yy0 = "RMS OPD値= " + yy0 + "mm"
            End If
            peak_wvl = WvfRms / (WaveLen((SPDwaveNbr)) * 0.001)
            rms_wave = VB6.Format(peak_wvl, "0.00E+00")
            If Language = "ENG" Then
                yy0 = yy0 + "(" + rms_wave + " WVL)"
            Else
                yy0 = yy0 + "(" + rms_wave + "λ)"
            End If
            drawSize1 = G_Holder.MeasureString(yy0, sysFont)
            wdth = drawSize1.Width
            hght = drawSize1.Height
            dx1 = ASPP.Width - wdth - hght
            dy1 = dy1 + hght

            G_Holder.DrawString(yy0, sysFont, Brushes.Black, dx1, dy1)
        End If




        ' Seeds every running minimum and maximum from the first point NDPstat, so the loop below
        ' needs no sentinel values; if NDPend is below NDPstat, the bounds come from that point
        ' alone.
        ndp1 = NDPstat
        ndp2 = 1
        xdata2(ndp1, ndp2) = Xdata(ndp1)
        Xdata_ndp_b(ndp1) = Xdatb(ndp1)
        ydata2(ndp1, ndp2) = Ydata(ndp1)

        ' 回転後の座標
        xpos = xdata2(ndp1, ndp2) * Math.Cos(yBetat * Rad) + Xdata_ndp_b(ndp1) * Math.Sin(yBetat * Rad)
        ' Projection used throughout. Screen x turns x and the depth b (Xdatb) by yBetat, and
        ' screen y tilts y against the turned depth by xAlphat. With both angles 0 a point maps to
        ' (x, y); with xAlphat = -90 and yBetat = 0 the y term vanishes and screen y becomes b,
        ' giving a view down onto the x-b plane.
        ypos = ydata2(ndp1, ndp2) * Math.Cos(xAlphat * Rad) - (-xdata2(ndp1, ndp2) * Math.Sin(yBetat * Rad) + Xdata_ndp_b(ndp1) * Math.Cos(yBetat * Rad)) * Math.Sin(xAlphat * Rad)
        xpmin = xpos   ' 表示範囲最小値
        xpmax = xpos   ' 表示範囲最大値
        ypmin = ypos   ' 表示範囲最小値
        ypmax = ypos   ' 表示範囲最大値
        ' Bounds of x, y and b before rotation, used below to build the three axis lines from the
        ' minimum corner.
        xmin_tmp = xdata2(ndp1, ndp2)    ' 回転前の座標
        xmax_tmp = xdata2(ndp1, ndp2)    ' 回転前の座標
        ymin_tmp = ydata2(ndp1, ndp2)   ' 回転前の座標
        ymax_tmp = ydata2(ndp1, ndp2)   ' 回転前の座標
        zxmin = Xdata_ndp_b(ndp1)
        zxmax = Xdata_ndp_b(ndp1)


        For ndp1 = NDPstat + 1 To NDPend

            xdata2(ndp1, ndp2) = Xdata(ndp1)
            Xdata_ndp_b(ndp1) = Xdatb(ndp1)
            ydata2(ndp1, ndp2) = Ydata(ndp1)

            ' 回転後の座標
            xpos = xdata2(ndp1, ndp2) * Math.Cos(yBetat * Rad) + Xdata_ndp_b(ndp1) * Math.Sin(yBetat * Rad)
            ypos = ydata2(ndp1, ndp2) * Math.Cos(xAlphat * Rad) - (-xdata2(ndp1, ndp2) * Math.Sin(yBetat * Rad) + Xdata_ndp_b(ndp1) * Math.Cos(yBetat * Rad)) * Math.Sin(xAlphat * Rad)

            ' Projected extent of the data; the axis end points below can widen it further.
            If xpmin > xpos Then xpmin = xpos
            If xpmax < xpos Then xpmax = xpos
            If ypmin > ypos Then ypmin = ypos
            If ypmax < ypos Then ypmax = ypos

            If xmin_tmp > xdata2(ndp1, ndp2) Then xmin_tmp = xdata2(ndp1, ndp2)
            If xmax_tmp < xdata2(ndp1, ndp2) Then xmax_tmp = xdata2(ndp1, ndp2)
            If ymin_tmp > ydata2(ndp1, ndp2) Then ymin_tmp = ydata2(ndp1, ndp2)
            If ymax_tmp < ydata2(ndp1, ndp2) Then ymax_tmp = ydata2(ndp1, ndp2)
            If zxmin > Xdata_ndp_b(ndp1) Then zxmin = Xdata_ndp_b(ndp1)
            If zxmax < Xdata_ndp_b(ndp1) Then zxmax = Xdata_ndp_b(ndp1)
        Next ndp1


        ' X軸の始点、終点
        x_pxs = xmin_tmp * Math.Cos(yBetat * Rad) + zxmin * Math.Sin(yBetat * Rad)
        ' The X axis runs from corner (xmin, ymin, bmin) to (xmax, ymin, bmin). Each axis end is
        ' folded into the projected bounds, so the axes fit in the scaled area even where their
        ' projection reaches past the data.
        x_pys = ymin_tmp * Math.Cos(xAlphat * Rad) - (-xmin_tmp * Math.Sin(yBetat * Rad) + zxmin * Math.Cos(yBetat * Rad)) * Math.Sin(xAlphat * Rad)
        If xpmin > x_pxs Then xpmin = x_pxs
        If xpmax < x_pxs Then xpmax = x_pxs
        If ypmin > x_pys Then ypmin = x_pys
        If ypmax < x_pys Then ypmax = x_pys

        x_pxe = xmax_tmp * Math.Cos(yBetat * Rad) + zxmin * Math.Sin(yBetat * Rad)
        x_pye = ymin_tmp * Math.Cos(xAlphat * Rad) - (-xmax_tmp * Math.Sin(yBetat * Rad) + zxmin * Math.Cos(yBetat * Rad)) * Math.Sin(xAlphat * Rad)
        If xpmin > x_pxe Then xpmin = x_pxe
        If xpmax < x_pxe Then xpmax = x_pxe
        If ypmin > x_pye Then ypmin = x_pye
        If ypmax < x_pye Then ypmax = x_pye

        ' Y軸の始点、終点
        y_pxs = xmin_tmp * Math.Cos(yBetat * Rad) + zxmin * Math.Sin(yBetat * Rad)
        ' The Y axis starts at the same corner as X and ends at (xmin, ymax, bmin).
        y_pys = ymin_tmp * Math.Cos(xAlphat * Rad) - (-xmin_tmp * Math.Sin(yBetat * Rad) + zxmin * Math.Cos(yBetat * Rad)) * Math.Sin(xAlphat * Rad)
        If xpmin > y_pxs Then xpmin = y_pxs
        If xpmax < y_pxs Then xpmax = y_pxs
        If ypmin > y_pys Then ypmin = y_pys
        If ypmax < y_pys Then ypmax = y_pys

        y_pxe = xmin_tmp * Math.Cos(yBetat * Rad) + zxmin * Math.Sin(yBetat * Rad)
        y_pye = ymax_tmp * Math.Cos(xAlphat * Rad) - (-xmin_tmp * Math.Sin(yBetat * Rad) + zxmin * Math.Cos(yBetat * Rad)) * Math.Sin(xAlphat * Rad)
        If xpmin > y_pxe Then xpmin = y_pxe
        If xpmax < y_pxe Then xpmax = y_pxe
        If ypmin > y_pye Then ypmin = y_pye
        If ypmax < y_pye Then ypmax = y_pye

        ' Z軸の始点、終点
        z_pxs = x_pxs
        ' The Z axis reuses the X axis start and ends at (xmin, ymin, bmax).
        z_pys = x_pys
        If xpmin > z_pxs Then xpmin = z_pxs
        If xpmax < z_pxs Then xpmax = z_pxs
        If ypmin > z_pys Then ypmin = z_pys
        If ypmax < z_pys Then ypmax = z_pys

        z_pxe = xmin_tmp * Math.Cos(yBetat * Rad) + zxmax * Math.Sin(yBetat * Rad)
        z_pye = ymin_tmp * Math.Cos(xAlphat * Rad) - (-xmin_tmp * Math.Sin(yBetat * Rad) + zxmax * Math.Cos(yBetat * Rad)) * Math.Sin(xAlphat * Rad)
        If xpmin > z_pxe Then xpmin = z_pxe
        If xpmax < z_pxe Then xpmax = z_pxe
        If ypmin > z_pye Then ypmin = z_pye
        If ypmax < z_pye Then ypmax = z_pye

        ' The scale maps 55% of the box width onto the projected x range; a zero range leaves the
        ' scale at 0 instead of dividing by zero.
        as_xpsca = 0
        If xpmax - xpmin <> 0 Then
            as_xpsca = (ASPP.Width * 0.55) / (xpmax - xpmin)
        End If

        as_ypsca = 0
        If ypmax - ypmin <> 0 Then
            as_ypsca = (ASPP.Height * 0.55) / (ypmax - ypmin)
        End If

        ' Both directions take the smaller scale, so the view keeps equal units. Example: width
        ' 600 with x range 2 gives 165, and height 400 with y range 1 gives 220, so both become
        ' 165. If either range is zero, its 0 becomes the common scale and everything lands on the
        ' origin.
        If as_ypsca >= as_xpsca Then
            as_ypsca = as_xpsca
            ' as_yzero is the screen row of ypmin; ypmax maps to as_yzero - range * scale, so the
            ' top of the box lands at 27% of the height (30% in the RayInterFace cases below). In
            ' the else branch as_yzero keeps whatever value it held before.
            as_yzero = (ASPP.Height * 0.27) + ((ypmax - ypmin) * as_ypsca)
            If AspgControlOption <> 0 And RayInterFace = 3 Then
                as_yzero = (ASPP.Height * 0.3) + ((ypmax - ypmin) * as_ypsca)
            ElseIf AspgControlOption <> 0 And (RayInterFace = 5 Or RayInterFace = 51) Then
                as_yzero = (ASPP.Height * 0.3) + ((ypmax - ypmin) * as_ypsca)
            End If
        Else
            as_xpsca = as_ypsca
        End If

        ' Flag 0 returns with only the header drawn, but with xpmin, ypmin, both scales and
        ' as_yzero already updated; ASPP is not invalidated.
        If DataLocalPlotFlag = 0 Then
            G_Holder.Dispose()
            sysFont.Dispose()
            myBrush.Dispose()
            Exit Sub
        End If

        ' X軸の線表示、矢印表示、目盛表示を行う。
        xs = x_pxs
        ys = x_pys
        xe = x_pxe
        ye = x_pye

        ' World to screen: x is offset from as_xzero, and y is subtracted from as_yzero because
        ' screen rows grow downward.
        xs = as_xzero + ((xs - xpmin) * as_xpsca)
        ys = as_yzero - ((ys - ypmin) * as_ypsca)
        xe = as_xzero + ((xe - xpmin) * as_xpsca)
        ye = as_yzero - ((ye - ypmin) * as_ypsca)

        G_Holder.DrawLine(System.Drawing.Pens.Black, CSng(xs), CSng(ys), CSng(xe), CSng(ye))

        ' Exact comparison of the Double angle, so the arrow and ticks appear only when the caller
        ' passes exactly -90. The arrow extends 1.5 widths of "X" to the right of the axis end and
        ' has two short barbs.
        If xAlphat = -90 Then
            ' X方向の矢印を表示する。
            yy1 = "X"
            drawSize1 = G_Holder.MeasureString(yy1, sysFont)
            xs1 = drawSize1.Width
            ys1 = drawSize1.Height
            xpos1 = xe + xs1 * 1.5
            ypos1 = ye
            G_Holder.DrawLine(System.Drawing.Pens.Black, CSng(xe), CSng(ye), CSng(xpos1), CSng(ypos1))
            xpbef = xpos1 - (xs1 * 0.25)
            ypbef = ypos1 - (ys1 * 0.15)
            G_Holder.DrawLine(System.Drawing.Pens.Black, CSng(xpbef), CSng(ypbef), CSng(xpos1), CSng(ypos1))
            ypbef = ypos1 + (ys1 * 0.15)
            G_Holder.DrawLine(System.Drawing.Pens.Black, CSng(xpbef), CSng(ypbef), CSng(xpos1), CSng(ypos1))
        End If

        ' X軸方向の目盛り系列を表示する。1〜10まで
        If xAlphat = -90 Then
            yy1 = "X"
            drawSize1 = G_Holder.MeasureString(yy1, sysFont)
            xs1 = drawSize1.Width
            ys1 = drawSize1.Height
            ypos1 = ys + (ys1 / 2)
            ' Eleven ticks (jj 0 to 10) split the axis into ten equal steps, each dropping half a
            ' text height below the row ys.
            xdiff = (xe - xs) / 10
            xpbef = xs
            For jj = 0 To 10
                xpbef = xs + (xdiff * jj)
                G_Holder.DrawLine(System.Drawing.Pens.Black, CSng(xpbef), CSng(ys), CSng(xpbef), CSng(ypos1))
            Next jj
        End If

        ' X軸の目盛表示
        yy1 = "x1"
        ' The axis name defaults to x1, then takes the variable text from AspFit or AspFit2
        ' according to AspSplineMode; options 2 and 4 override both.
        If AspFuncVar <> "" And AspSplineMode = 0 Then
            yy1 = AspFit.FxVar.Text
        ElseIf AspFuncVar <> "" And AspSplineMode = 1 Then
            yy1 = AspFit2.FxVar.Text
        End If
        If AspgControlOption = 2 Then
            yy1 = " X "
        ElseIf AspgControlOption = 4 Then
            yy1 = " X "
        End If
        drawSize1 = G_Holder.MeasureString(yy1, sysFont)
        wdth = drawSize1.Width
        hght = drawSize1.Height
        ' xs1 holds the width of "X" only if a -90 block ran; otherwise it is still 0 and the name
        ' starts right at the axis end. The sign follows the axis direction, so the text moves
        ' away from the line.
        If xs <= xe Then
            dx1 = xe + (xs1 * 2)
        Else
            dx1 = xe - (xs1 * 2)
        End If
        dy1 = ye - (hght * 0.5)
        G_Holder.DrawString(yy1, sysFont, Brushes.Black, dx1, dy1)

        ' X軸の最大値表示
        yy1 = VB6.Format(as_xdmax, "0.000E+00")
        ' The @ format right-aligns the text in a 9-character field; a negative value already has
        ' 10 characters and shows unpadded.
        yy1 = VB6.Format(yy1, "@@@@@@@@@")
        ' Option 2 shows fixed end labels 1 and -1 instead of the data range.
        If AspgControlOption = 2 Then
            yy1 = "1"
        End If
        drawSize1 = G_Holder.MeasureString(yy1, sysFont)
        wdth = drawSize1.Width
        hght = drawSize1.Height
        dx1 = xe - (wdth / 2)
        dy1 = ye + (hght / 2)
        G_Holder.DrawString(yy1, sysFont, Brushes.Black, dx1, dy1)

        ' X軸の最小値表示
        yy1 = VB6.Format(as_xdmin, "0.000E+00")
        yy1 = VB6.Format(yy1, "@@@@@@@@@")
        If AspgControlOption = 2 Then
            yy1 = "-1"
        End If
        drawSize1 = G_Holder.MeasureString(yy1, sysFont)
        wdth = drawSize1.Width
        hght = drawSize1.Height
        dx1 = xs - (wdth / 2)
        dy1 = ys + (hght / 2)
        G_Holder.DrawString(yy1, sysFont, Brushes.Black, dx1, dy1)


        ' Y軸の線表示
        xs = y_pxs
        ys = y_pys
        xe = y_pxe
        ye = y_pye
        xs = as_xzero + ((xs - xpmin) * as_xpsca)
        ys = as_yzero - ((ys - ypmin) * as_ypsca)
        xe = as_xzero + ((xe - xpmin) * as_xpsca)
        ye = as_yzero - ((ye - ypmin) * as_ypsca)

        ' The Y axis gets a line and end values but, unlike X and Z, no arrow or ticks.
        G_Holder.DrawLine(System.Drawing.Pens.Black, CSng(xs), CSng(ys), CSng(xe), CSng(ye))

        yy19_ztext = "F(x1="
        If AspFuncVar <> "" And AspSplineMode = 0 Then
            yy19_ztext = "F(" + AspFit.FxVar.Text + "="
        ElseIf AspFuncVar <> "" And AspSplineMode = 1 Then
            yy19_ztext = "F(" + AspFit2.FxVar.Text + "="
        End If
        If AspgControlOption = 2 Then
            yy19_ztext = "OPD(X="
        ElseIf AspgControlOption = 4 Then
            yy19_ztext = "Intensity(X="
        End If
        yy1 = VB6.Format(as_xdmin, "0.000E+00")
        yy1 = VB6.Format(yy1, "@@@@@@@@@")
        yy19_ztext = yy19_ztext + yy1 + ", "
        yyex = "x2"
        If AspFuncVar2 <> "" And AspSplineMode = 0 Then
            yyex = AspFit.FxVar2.Text
        ElseIf AspFuncVar2 <> "" And AspSplineMode = 1 Then
            yyex = AspFit2.FxVar2.Text
        End If
        If AspgControlOption = 2 Then
            yyex = "Y"
        ElseIf AspgControlOption = 4 Then
            yyex = "Y"
        End If
        yy19_ztext = yy19_ztext + yyex + "="
        xxex = VB6.Format(as_xbmin, "0.000E+00")
        xxex = VB6.Format(xxex, "@@@@@@@@@")
        yy19_ztext = yy19_ztext + xxex + ")"
        drawSize1 = G_Holder.MeasureString(yy19_ztext, sysFont)
        xslength = drawSize1.Width
        yslength = drawSize1.Height
        dx1 = xe
        dy1 = ye + yslength

        ' Y軸の最大値表示
        yy19_ztext = VB6.Format(as_ydmax, "0.000E+00")
        yy19_ztext = VB6.Format(yy19_ztext, "@@@@@@@@@")
        drawSize1 = G_Holder.MeasureString(yy19_ztext, sysFont)
        xslength = drawSize1.Width
        yslength = drawSize1.Height
        dx1 = xe - (xslength * 0.5)
        If ye <= ys Then
            dy1 = ye - (yslength * 1.1)
        Else
            dy1 = ye
        End If
        ' At xAlphat of plus or minus 90 the Y axis projects to a near-zero length, so its values
        ' are left out.
        If Math.Abs(xAlphat) <> 90 Then
            G_Holder.DrawString(yy19_ztext, sysFont, Brushes.Black, dx1, dy1)
        End If

        ' Y軸の最小値表示
        yy19_ztext = VB6.Format(as_ydmin, "0.000E+00")
        yy19_ztext = VB6.Format(yy19_ztext, "@@@@@@@@@")
        drawSize1 = G_Holder.MeasureString(yy19_ztext, sysFont)
        xslength = drawSize1.Width
        yslength = drawSize1.Height
        dx1 = xs - (xslength * 0.5)
        If ye <= ys Then
            dy1 = ys
        Else
            dy1 = ys - (yslength * 1.1)
        End If
        If Math.Abs(xAlphat) <> 90 Then
            G_Holder.DrawString(yy19_ztext, sysFont, Brushes.Black, dx1, dy1)
        End If


        ' Z軸の線表示、矢印表示、目盛表示を行う。
        xs = z_pxs
        ys = z_pys
        xe = z_pxe
        ye = z_pye
        xs = as_xzero + ((xs - xpmin) * as_xpsca)
        ys = as_yzero - ((ys - ypmin) * as_ypsca)
        xe = as_xzero + ((xe - xpmin) * as_xpsca)
        ye = as_yzero - ((ye - ypmin) * as_ypsca)

        G_Holder.DrawLine(System.Drawing.Pens.Black, CSng(xs), CSng(ys), CSng(xe), CSng(ye))

        ' The Z arrow rises 1.5 text heights straight up from the axis end, with barbs a quarter
        ' width to either side.
        If xAlphat = -90 Then
            ' Z方向の矢印を表示する。
            yy1 = "X"
            drawSize1 = G_Holder.MeasureString(yy1, sysFont)
            xs1 = drawSize1.Width
            ys1 = drawSize1.Height
            xpos1 = xe
            ypos1 = ye - (ys1 * 1.5)
            G_Holder.DrawLine(System.Drawing.Pens.Black, CSng(xe), CSng(ye), CSng(xpos1), CSng(ypos1))
            xpbef = xpos1 - (xs1 * 0.25)
            ypbef = ypos1 + (ys1 * 0.25)
            G_Holder.DrawLine(System.Drawing.Pens.Black, CSng(xpbef), CSng(ypbef), CSng(xpos1), CSng(ypos1))
            xpbef = xpos1 + (xs1 * 0.25)
            ypbef = ypos1 + (ys1 * 0.25)
            G_Holder.DrawLine(System.Drawing.Pens.Black, CSng(xpbef), CSng(ypbef), CSng(xpos1), CSng(ypos1))
        End If


        ' Z軸方向の目盛り系列を表示する。1〜10まで
        If xAlphat = -90 Then
            yy1 = "X"
            drawSize1 = G_Holder.MeasureString(yy1, sysFont)
            xs1 = drawSize1.Width
            ys1 = drawSize1.Height
            ' Z ticks run horizontally, half a text height to the left of column xs, at ten equal
            ' steps of the axis height.
            xpos1 = xs - (ys1 / 2)
            ydiff = (ye - ys) / 10
            ypbef = ys
            For jj = 0 To 10
                ypbef = ys + (ydiff * jj)
                G_Holder.DrawLine(System.Drawing.Pens.Black, CSng(xs), CSng(ypbef), CSng(xpos1), CSng(ypbef))
            Next jj
        End If

        ' Z軸表示
        yy1 = "x2"
        If AspFuncVar2 <> "" And AspSplineMode = 0 Then
            ' Reads FxVar2 by name through the Controls collection, late-bound under Option Strict
            ' Off, whereas the X name reads FxVar directly.
            yy1 = CObj(AspFit.Controls("FxVar2")).Text
        ElseIf AspFuncVar2 <> "" And AspSplineMode = 1 Then
            yy1 = CObj(AspFit2.Controls("FxVar2")).Text
        End If
        If AspgControlOption = 2 Then
            yy1 = "Y"
        ElseIf AspgControlOption = 4 Then
            yy1 = "Y"
        End If
        drawSize1 = G_Holder.MeasureString(yy1, sysFont)
        wdth = drawSize1.Width
        hght = drawSize1.Height
        ' The name sits 2.5 text heights above the Z axis end, shifted left by half its width when
        ' the axis runs leftward.
        If xe <= xs Then
            dx1 = xe - (wdth * 0.5)
        Else
            dx1 = xe
        End If
        dy1 = ye - (hght * 2.5)
        G_Holder.DrawString(yy1, sysFont, Brushes.Black, dx1, dy1)

        ' Z軸の最大値表示
        xxex = VB6.Format(as_xbmax, "0.000E+00")
        xxex = VB6.Format(xxex, "@@@@@@@@@")
        If AspgControlOption = 2 Then
            xxex = "1"
        End If
        drawSize1 = G_Holder.MeasureString(xxex, sysFont)
        wdth2 = drawSize1.Width
        hght2 = drawSize1.Height
        dx1 = xe - wdth2 - (hght2 * 0.5)
        dy1 = ye - (hght2 * 0.5)
        G_Holder.DrawString(xxex, sysFont, Brushes.Black, dx1, dy1)

        ' Z軸の最小値表示
        xxex = VB6.Format(as_xbmin, "0.000E+00")
        xxex = VB6.Format(xxex, "@@@@@@@@@")
        If AspgControlOption = 2 Then
            xxex = "-1"
        End If
        drawSize1 = G_Holder.MeasureString(xxex, sysFont)
        wdth2 = drawSize1.Width
        hght2 = drawSize1.Height
        dx1 = xs - wdth2 - (hght2 * 0.5)
        dy1 = ys - (hght2 * 0.5)
        G_Holder.DrawString(xxex, sysFont, Brushes.Black, dx1, dy1)

        ' Flag 1 stops after the axes, again without invalidating ASPP.
        If DataLocalPlotFlag = 1 Then
            G_Holder.Dispose()
            sysFont.Dispose()
            myBrush.Dispose()
            Exit Sub
        End If

        ' 散布図
        ndp2 = 1
        ' Each point is projected again with the same formula and mapped with the computed scale.
        ' Only the points also get the as_xzero_move and as_yzero_move offsets, so a non-zero
        ' offset shifts them relative to the axes.
        For ii = NDPstat To NDPend
            xpos = xdata2(ii, ndp2) * Math.Cos(yBetat * Rad) + Xdata_ndp_b(ii) * Math.Sin(yBetat * Rad)
            ypos = ydata2(ii, ndp2) * Math.Cos(xAlphat * Rad) - (-xdata2(ii, ndp2) * Math.Sin(yBetat * Rad) + Xdata_ndp_b(ii) * Math.Cos(yBetat * Rad)) * Math.Sin(xAlphat * Rad)

            dx2 = as_xzero + ((xpos - xpmin) * as_xpsca) + as_xzero_move
            dy2 = as_yzero - ((ypos - ypmin) * as_ypsca) + as_yzero_move

            ' The bounding box of the 3-pixel circle starts at the point, so its centre is 1.5
            ' pixels right of and below it.
            G_Holder.DrawEllipse(System.Drawing.Pens.Black, dx2, dy2, 3, 3)
        Next ii

        ' Only this full path invalidates ASPP, so only here is the updated bitmap repainted.
        G_Holder.Dispose()
        sysFont.Dispose()
        myBrush.Dispose()
        ASPP.Invalidate()

    End Sub
End Class
