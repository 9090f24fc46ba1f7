' Draws one report form's lateral-colour and distortion plots: axes, tick marks and labels,
' per-wavelength point markers, and Akima-spline curves through those points. The two base
' routines fill the shared as_xzero, as_yzero, as_xsca, as_ysca, as_xdmin and as_ydmin fields, and
' the data and spline routines read them, so a base routine must run before its data routine.
' SchemePlotCOLdata copies the points into the shared Xpltemp/Ypltemp arrays and then calls
' SchemeAkimaPlot2 on the index range it filled. The spline routines only read those arrays.
' Colours follow the wavelength index 1 to 5; any other index draws nothing.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fits an Akima spline through Xpltemp/Ypltemp entries StepSV..StepEV and draws it on DrawT as
    ''' line segments joining evenly spaced samples. Each sample's magnitude is plotted, so the
    ''' curve never goes below the as_ydmin line. Pixel mapping uses the shared as_* scale fields,
    ''' which the caller must already have set.
    ''' </summary>
    Private Sub AkimaPlot_DrawT(ByRef iwave As Short, ByRef StepSV As Object, ByRef StepEV As Object)
        If DrawT.Image Is Nothing Then
            ' The bitmap is made only once, at the control's client size, so later calls draw over
            ' what is already there.
            DrawT.Image = New Bitmap(DrawT.ClientRectangle.Width, DrawT.ClientRectangle.Height)
        End If

        Dim obgr As Graphics = Graphics.FromImage(DrawT.Image)
        Dim Fntm As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Brush1 As New SolidBrush(Color.Black)
        Dim csize As SizeF
        csize = New SizeF

        Dim i, j As Short
        Dim Np, i3, nn, nn3, istep, nstep As Short
        Dim jst, jen As Double
        Dim stepS, stepE As Short
        Dim y2, y, yp, xlow, xup, a, dx As Double
        Dim xp As Double
        stepS = StepSV
        stepE = StepEV
        Np = stepE - stepS + 1
        ' Coefficient array size for BuildAkimaSpline works out to 5*Np-2. For example, Np=5 gives
        ' nn3=23, so YC has 24 elements.
        nn3 = 3 + Np + (Np - 1) * 4 - 1
        Dim Xb(Np - 1), Yb(Np - 1), YC(nn3) As Double
        For istep = 1 To Np
            ' Copies into zero-based arrays; the shared temp arrays are indexed from stepS,
            ' usually 1.
            Xb(istep - 1) = Xpltemp(stepS + istep - 1)
            Yb(istep - 1) = Ypltemp(stepS + istep - 1)
        Next
        Call BuildAkimaSpline(Xb, Yb, Np, YC)
        ' At least 101 samples, and never fewer than the number of data points.
        nn = 101 : If nn < Np Then nn = Np
        Dim x(nn), yy(nn), y1p As Double                           'nよりなるベクトルを途中に追加 計算値作成
        ' Even sampling spacing across the fitted range. For example, x from 0 to 1 with nn=101
        ' gives a=0.01, and x(100) lands exactly on Xb(Np-1).
        a = (Xb(Np - 1) - Xb(0)) / (nn - 1)
        For i = 0 To nn - 1
            x(i) = Xb(0) + a * i
        Next i
        For i = 0 To nn - 1
            Call SplineDifferentiation(YC, x(i), y, y1p, y2)
            ' SplineDifferentiation returns the value and both derivatives; only the value is
            ' kept, as its absolute value.
            yy(i) = Math.Abs(y)
        Next i

        ' Data-to-pixel mapping: offset from the axis minimum, times scale, plus the pixel origin.
        xlow = (x(0) - as_xdmin) * as_xsca + as_xzero
        ' Negated because screen y grows downward, so larger values sit higher on the image.
        jst = -(yy(0) - as_ydmin) * as_ysca + as_yzero
        For j = 1 To nn - 1
            xp = (x(j) - as_xdmin) * as_xsca + as_xzero
            yp = -(yy(j) - as_ydmin) * as_ysca + as_yzero
            Dim xsng, ysng As Single
            Dim xpsng, ypsng As Single
            xsng = xlow
            ysng = jst
            xpsng = xp
            ypsng = yp

            ' When RayInterFace is 7 the colour follows iMTFfield instead of iwave, with a darker
            ' palette.
            If RayInterFace <> 7 Then
                Select Case iwave
                    Case Is = 1
                        obgr.DrawLine(Pens.DarkGreen, xsng, ysng, xpsng, ypsng)
                    Case Is = 2
                        obgr.DrawLine(Pens.Blue, xsng, ysng, xpsng, ypsng)
                    Case Is = 3
                        obgr.DrawLine(Pens.Red, xsng, ysng, xpsng, ypsng)
                    Case Is = 4
                        obgr.DrawLine(Pens.Cyan, xsng, ysng, xpsng, ypsng)
                    Case Is = 5
                        obgr.DrawLine(Pens.Magenta, xsng, ysng, xpsng, ypsng)
                End Select
            Else
                Select Case iMTFfield
                    Case Is = 1
                        obgr.DrawLine(Pens.DarkBlue, xsng, ysng, xpsng, ypsng)
                    Case Is = 2
                        obgr.DrawLine(Pens.DarkMagenta, xsng, ysng, xpsng, ypsng)
                    Case Is = 3
                        obgr.DrawLine(Pens.DarkGreen, xsng, ysng, xpsng, ypsng)
                    Case Is = 4
                        obgr.DrawLine(Pens.DarkOrange, xsng, ysng, xpsng, ypsng)
                    Case Is = 5
                        obgr.DrawLine(Pens.DarkCyan, xsng, ysng, xpsng, ypsng)
                End Select
            End If

            ' The end of this segment becomes the start of the next, giving a connected polyline.
            xlow = xp
            jst = yp
        Next j
    End Sub

    ''' <summary>
    ''' Same spline fit as AkimaPlot_DrawT, but on DrawU, keeping the sign of each sample. It
    ''' disposes its Graphics and invalidates DrawU when done.
    ''' </summary>
    Private Sub AkimaPlot(ByRef iwave As Short, ByRef StepSV As Object, ByRef StepEV As Object)
        If DrawU.Image Is Nothing Then
            DrawU.Image = New Bitmap(DrawU.ClientRectangle.Width, DrawU.ClientRectangle.Height)
        End If

        Dim obgr As Graphics = Graphics.FromImage(DrawU.Image)
        Dim Fntm As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Brush1 As New SolidBrush(Color.Black)
        Dim csize As SizeF
        csize = New SizeF

        Dim i, j As Short
        Dim Np, i3, nn, nn3, istep, nstep As Short
        Dim jst, jen As Double
        Dim stepS, stepE As Short
        Dim y2, y, yp, xlow, xup, a, dx As Double
        Dim xp As Double

        stepS = StepSV
        stepE = StepEV
        Np = stepE - stepS + 1
        nn3 = 3 + Np + (Np - 1) * 4 - 1
        Dim Xb(Np - 1), Yb(Np - 1), YC(nn3) As Double
        For istep = 1 To Np
            Xb(istep - 1) = Xpltemp(stepS + istep - 1)
            Yb(istep - 1) = Ypltemp(stepS + istep - 1)
        Next
        Call BuildAkimaSpline(Xb, Yb, Np, YC)
        nn = 101 : If nn < Np Then nn = Np
        Dim x(nn), yy(nn), y1p As Double                           'nよりなるベクトルを途中に追加 計算値作成
        a = (Xb(Np - 1) - Xb(0)) / (nn - 1)
        For i = 0 To nn - 1
            x(i) = Xb(0) + a * i
        Next i
        For i = 0 To nn - 1
            Call SplineDifferentiation(YC, x(i), y, y1p, y2)
            ' The sign is kept here, so values below as_ydmin plot beneath the axis line.
            yy(i) = y
        Next i

        xlow = (x(0) - as_xdmin) * as_xsca + as_xzero
        jst = -(yy(0) - as_ydmin) * as_ysca + as_yzero
        ' The pens hold the same colours as the stock pens used by the other plot routines for
        ' wavelengths 1 to 5.
        Dim gg1, gg2, gg3, gg4, gg5 As Pen
        gg1 = New Pen(Color.DarkGreen, 1)
        gg2 = New Pen(Color.Blue, 1)
        gg3 = New Pen(Color.Red, 1)
        gg4 = New Pen(Color.Cyan, 1)
        gg5 = New Pen(Color.Magenta, 1)
        For j = 1 To nn - 1
            xp = (x(j) - as_xdmin) * as_xsca + as_xzero
            yp = -(yy(j) - as_ydmin) * as_ysca + as_yzero
            Dim xsng, ysng As Single
            Dim xpsng, ypsng As Single
            xsng = xlow
            ysng = jst
            xpsng = xp
            ypsng = yp
            If iwave = 1 Then obgr.DrawLine(gg1, xsng, ysng, xpsng, ypsng)
            If iwave = 2 Then obgr.DrawLine(gg2, xsng, ysng, xpsng, ypsng)
            If iwave = 3 Then obgr.DrawLine(gg3, xsng, ysng, xpsng, ypsng)
            If iwave = 4 Then obgr.DrawLine(gg4, xsng, ysng, xpsng, ypsng)
            If iwave = 5 Then obgr.DrawLine(gg5, xsng, ysng, xpsng, ypsng)
            xlow = xp
            jst = yp
        Next j
        obgr.Dispose()

        ' Invalidate makes the PictureBox repaint, so the new lines appear on screen.
        DrawU.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws onto the image passed in PLobject, with the fit run sideways. Ypltemp supplies the
    ''' spline abscissa and Xpltemp the fitted value, so the curve is the plotted quantity as a
    ''' function of field height, drawn with field on the vertical axis.
    ''' </summary>
    Public Sub SchemeAkimaPlot2(ByRef iwave As Short, ByRef PLobject As Object, ByRef StepSV As Object , ByRef StepEV As Object)
        Dim obgr As Graphics = Graphics.FromImage(PLobject)
        Dim Fntm As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Brush1 As New SolidBrush(Color.Black)
        Dim csize As SizeF
        csize = New SizeF

        Dim i, j As Short
        Dim Np, i3, nn, nn3, istep, nstep As Short
        Dim jst, jen As Short
        Dim stepS, stepE As Short
        Dim y2, y, yp As Double
        Dim ypp, xt, yt, ys, a, dx As Double
        Dim xhigh, xlow As Double
        stepS = StepSV
        stepE = StepEV
        Np = stepE - stepS + 1
        nn3 = 3 + Np + (Np - 1) * 4 - 1
        Dim Xb(Np - 1), Yb(Np - 1), YC(nn3) As Double
        For istep = 1 To Np
            ' The roles are swapped on purpose: Ypltemp (field) becomes the independent variable
            ' of the spline.
            Xb(istep - 1) = Ypltemp(stepS + istep - 1)
            Yb(istep - 1) = Xpltemp(stepS + istep - 1)
        Next
        Call BuildAkimaSpline(Xb, Yb, Np, YC)
        ' 51 samples here, fewer than the 101 used by the other two curve routines.
        nn = 51 : If nn < Np Then nn = Np
        Dim x(nn), yy(nn), y1p As Double                           'nよりなるベクトルを途中に追加 計算値作成
        a = (Xb(Np - 1) - Xb(0)) / (nn - 1)
        For i = 0 To nn - 1
            x(i) = Xb(0) + a * i
        Next i
        For i = 0 To nn - 1
            Call SplineDifferentiation(YC, x(i), y, y1p, y2)
            yy(i) = y
        Next i
        ' Swaps the pairs back so x holds the horizontal quantity and yy the field height before
        ' mapping to pixels.
        For i = 0 To nn - 1
            ys = x(i)
            x(i) = yy(i)
            yy(i) = ys
        Next i

        ' No as_xdmin/as_ydmin offset, so data value 0 maps to as_xzero/as_yzero. This matches the
        ' marker placement in SchemePlotCOLdata.
        xlow = x(0) * as_xsca + as_xzero
        ypp = -yy(0) * as_ysca + as_yzero
        For j = 1 To nn - 1
            xt = x(j) * as_xsca + as_xzero
            yt = -yy(j) * as_ysca + as_yzero
            Dim xsng, ysng As Single
            Dim xpsng, ypsng As Single
            xsng = xlow
            ysng = ypp
            xpsng = xt
            ypsng = yt
            If iwave = 1 Then obgr.DrawLine(Pens.DarkGreen, xsng, ysng, xpsng, ypsng)
            If iwave = 2 Then obgr.DrawLine(Pens.Blue, xsng, ysng, xpsng, ypsng)
            If iwave = 3 Then obgr.DrawLine(Pens.Red, xsng, ysng, xpsng, ypsng)
            If iwave = 4 Then obgr.DrawLine(Pens.Cyan, xsng, ysng, xpsng, ypsng)
            If iwave = 5 Then obgr.DrawLine(Pens.Magenta, xsng, ysng, xpsng, ypsng)
            xlow = xt
            ypp = yt
        Next j


    End Sub


    ''' <summary>
    ''' Sets the lateral-colour plot's scale fields and draws its axes, ticks, title, "Field 1.00"
    ''' label and scale value on DrawR. The horizontal range is symmetric about zero, and the
    ''' vertical range is field 0 to 1.
    ''' </summary>
    Private Sub SchemePlotCOLbase()
        Dim i1, i2, i3 As Object
        Dim i, j, nv As Short
        Dim xorg, yorg, yp, xpl, ypl, xp, stepy, stepx, xsu, cw, ch, dx As Double
        Dim j1, j2 As Double
        Dim obgr As Graphics = Graphics.FromImage(DrawR.Image)
        Dim Fntm As New Font("ＭＳ 明朝", 9, FontStyle.Regular)
        Dim Brush1 As New SolidBrush(Color.Black)
        Dim csize As SizeF
        csize = New SizeF

        ' 0.25*3.1 puts the axis centre at 77.5% of DrawR's width plus half a plot width. The
        ' baseline is at 80% of the height.
        as_xzero = DrawR.Width * 0.25 * 3.1 + Pic_width * 0.5
        as_yzero = DrawR.Height * 0.8
        as_ydmin = 0
        as_ydmax = 1

        ' A positive preset COLscaleV is used as is; zero or negative triggers the data scan
        ' below.
        If COLscaleV > 0 Then GoTo GoscaleV

        If COLscaleV <= 0 Then
            as_xdmin = 0
            as_xdmax = 0
            ' Wavelength 1 is skipped, and only objects with PLChiefErCode 0 count. Both limits
            ' start at 0, so the range always includes zero.
            For i = 2 To Nwave
                For j = 1 To PLObjNbr
                    If PLChiefErCode(j) = 0 Then
                        If PLColor(i, j) < as_xdmin Then
                            as_xdmin = PLColor(i, j)
                        ElseIf PLColor(i, j) > as_xdmax Then
                            as_xdmax = PLColor(i, j)
                        End If
                    End If
                Next j
            Next i
            ' Makes the range symmetric about zero using the larger magnitude. For example, min
            ' -0.003 and max 0.002 give ±0.003.
            If Math.Abs(as_xdmin) >= Math.Abs(as_xdmax) Then             '最大図形幅或いは画面幅指定を決定
                as_xdmax = Math.Abs(as_xdmin)
                as_xdmin = -Math.Abs(as_xdmin)
            Else
                as_xdmax = Math.Abs(as_xdmax)
                as_xdmin = -Math.Abs(as_xdmax)
            End If
            COLscaleV = as_xdmax
        End If

GoscaleV:
        ' Guards the division below when all data is zero.
        If Math.Abs(COLscaleV) < 0.00001 Then
            COLscaleV = 0.00001
        End If
        ' The scale value maps to the plot's right edge (half the width from centre), and field
        ' 1.0 maps to Pic_height pixels above the baseline.
        as_xsca = (Pic_width * 0.5) / COLscaleV
        as_ysca = Pic_height / 1.0
        ' Despite its name, xorg is a vertical pixel coordinate (the baseline); yorg is the top of
        ' the plot.
        xorg = as_yzero
        yorg = xorg - Pic_height

        Dim xm1, xm2, ym1, ym2 As Double
        xm1 = as_xzero - Pic_width * 0.5
        xm2 = as_xzero + Pic_width * 0.5

        '//// Ｙ軸   /////
        Dim sx1, sx2, sy1, sy2 As Single
        sx1 = as_xzero
        sy1 = xorg
        sx2 = as_xzero
        sy2 = yorg
        obgr.DrawLine(Pens.Black, sx1, sy1, sx2, sy2)

        '//// Y軸の目盛り /////
        Dim wy1, wy2, wx1, wx2 As Single
        ' The step is negative (-Pic_height/10), so the ten ticks climb from the baseline, and the
        ' tenth lands on the top.
        wy1 = (yorg - xorg) / 10
        wx1 = (xm2 - xm1) * 0.05
        sx1 = as_xzero - wx1
        sx2 = as_xzero + wx1
        For nv = 1 To 10
            sy1 = xorg + wy1 * nv
            sy2 = sy1
            obgr.DrawLine(Pens.Black, sx1, sy1, sx2, sy2)
        Next nv

        '//// Ｘ軸   /////
        sx1 = xm1
        sy1 = as_yzero
        sx2 = xm2
        sy2 = as_yzero
        obgr.DrawLine(Pens.Black, sx1, sy1, sx2, sy2)

        '/////// Ｘ軸の名称   /////////////////
        Dim ctextx As String
        ' Any Language value other than "ENG" gets the Japanese labels.
        If Language = "ENG" Then
            ctextx = "Lateral Color"
        Else
            ctextx = "倍率色収差"
        End If
        csize = obgr.MeasureString(ctextx, Fntm)
        j1 = csize.Width
        j2 = csize.Height
        sx1 = as_xzero - j1 * 0.5
        ' The title sits 2.3 text heights above the plot top, and the "Field 1.00" label sits 1.3
        ' heights above it, so they stack without overlap.
        sy1 = yorg - j2 * 2.3
        obgr.DrawString(ctextx, Fntm, Brushes.Black, sx1, sy1)

        Dim ctext2 As String

        If Language = "ENG" Then
            ctext2 = "Field 1.00"
        Else
            ctext2 = "物体高比 1.00"
        End If
        csize = obgr.MeasureString(ctext2, Fntm)
        j1 = csize.Width
        j2 = csize.Height
        sx1 = as_xzero - j1 * 0.5
        sy1 = yorg - j2 * 1.3
        obgr.DrawString(ctext2, Fntm, Brushes.Black, sx1, sy1)


        ctextx = VB6.Format(COLscaleV, "0.00")
        ' Scientific notation outside 0.01–10. For example, 0.003 becomes "3.00E-03", and 0.5
        ' stays "0.50".
        If Math.Abs(COLscaleV) > 10 Or Math.Abs(COLscaleV) < 0.01 Then
            ctextx = VB6.Format(COLscaleV, "0.00E+00")
        End If
        csize = obgr.MeasureString(ctextx, Fntm)
        j1 = csize.Width
        j2 = csize.Height
        sx1 = xm2 - j1 * 0.8
        sy1 = xorg + j2 * 0.3
        obgr.DrawString(ctextx, Fntm, Brushes.Black, sx1, sy1)

        '/////////  Ｘ軸の目盛り /////////////////
        stepx = Pic_width * 0.1
        ' Five ticks from each end inward at 10% of the width; the centre is left to the Y axis.
        ' Tick height reuses j2 from the scale label just measured.
        For j = 1 To 5
            sx1 = xm2 - stepx * (j - 1)
            sy1 = xorg + j2 * 0.3
            sx2 = xm2 - stepx * (j - 1)
            sy2 = xorg - j2 * 0.3
            obgr.DrawLine(Pens.Black, sx1, sy1, sx2, sy2)
        Next j

        For j = 1 To 5
            sx1 = xm1 + stepx * (j - 1)
            sy1 = xorg + j2 * 0.3
            sx2 = xm1 + stepx * (j - 1)
            sy2 = xorg - j2 * 0.3
            obgr.DrawLine(Pens.Black, sx1, sy1, sx2, sy2)
        Next j

    End Sub

    ''' <summary>
    ''' Plots lateral colour against field for wavelengths 2..Nwave on DrawR. Each valid object gets
    ''' a marker showing its wavelength number, and the points are joined by a spline curve. It
    ''' relies on as_xsca/as_ysca from SchemePlotCOLbase, so that must run first.
    ''' </summary>
    Private Sub SchemePlotCOLdata()
        Dim i1, i2, i3 As Object
        Dim i, j, nv As Short
        Dim xorg, yorg, yp, xpl, ypl, xp, stepy, stepx, xsu, cw, ch, dx As Double
        Dim j1, j2 As Short
        Dim obgr As Graphics = Graphics.FromImage(DrawR.Image)
        Dim Fntm As New Font("ＭＳ 明朝", 8, FontStyle.Regular)
        Dim Brush1 As New SolidBrush(Color.Black)
        Dim csize As SizeF
        csize = New SizeF

        ' Recomputed with the same formula as SchemePlotCOLbase, so markers line up with the axes
        ' drawn there.
        as_xzero = DrawR.Width * 0.25 * 3.1 + Pic_width * 0.5
        as_yzero = DrawR.Height * 0.8

        For i = 2 To Nwave
            nv = 0
            For j = 1 To PLObjNbr
                ' Objects are walked from PLObjNbr down to 1. Each valid one is packed into
                ' Xpltemp/Ypltemp from index 1 upward, so nv ends as the count of valid points.
                If PLChiefErCode(PLObjNbr - j + 1) = 0 Then
                    nv = nv + 1
                    Xpltemp(nv) = PLColor(i, PLObjNbr - j + 1)
                    Ypltemp(nv) = PLObjY(PLObjNbr - j + 1)
                    ' Same zero-origin mapping as SchemeAkimaPlot2, so markers fall on the curve.
                    xpl = as_xzero + PLColor(i, (PLObjNbr - j + 1)) * as_xsca
                    ypl = as_yzero - PLObjY(PLObjNbr - j + 1) * as_ysca

                    Dim cw0 As String
                    ' The marker is the wavelength index as text, e.g. "2" for wavelength 2.
                    cw0 = VB6.Format(i, "#")
                    cw0 = VB6.Format(cw0, "@")
                    csize = obgr.MeasureString(cw0, Fntm)
                    cw = csize.Width
                    ch = csize.Height
                    Dim x2f, xpf As Single
                    ' Offsets by half the measured text size so the digit is centred on the data
                    ' point.
                    x2f = xpl - cw * 0.5
                    xpf = ypl - ch * 0.5
                    If i = 1 Then obgr.DrawString(cw0, Fntm, Brushes.DarkGreen, x2f, xpf)
                    If i = 2 Then obgr.DrawString(cw0, Fntm, Brushes.Blue, x2f, xpf)
                    If i = 3 Then obgr.DrawString(cw0, Fntm, Brushes.Red, x2f, xpf)
                    If i = 4 Then obgr.DrawString(cw0, Fntm, Brushes.Cyan, x2f, xpf)
                    If i = 5 Then obgr.DrawString(cw0, Fntm, Brushes.Magenta, x2f, xpf)

                End If
            Next j
            ' With fewer than 3 valid points only the markers are drawn, and no curve.
            If nv < 3 Then GoTo Next_i
            ' Passes the range 1..nv just filled in the shared temp arrays.
            Call SchemeAkimaPlot2(i, DrawR.Image, 1, nv)
Next_i:
        Next i
    End Sub

    ''' <summary>
    ''' Distortion counterpart of SchemePlotCOLbase: same axis layout and scaling, with the range
    ''' taken from PLDist, a single value per object.
    ''' </summary>
    Private Sub SchemePlotDISTbase()
        Dim i1, i2, i3 As Object
        Dim i, j, nv As Short
        Dim xorg, yorg, yp, xpl, ypl, xp, stepy, stepx, xsu, cw, ch, dx, vtx As Double
        Dim j1, j2 As Double
        Dim obgr As Graphics = Graphics.FromImage(DrawR.Image)
        Dim Fntm As New Font("ＭＳ 明朝", 9, FontStyle.Regular)
        Dim Brush1 As New SolidBrush(Color.Black)
        Dim csize As SizeF
        csize = New SizeF

        ' 0.25*2.1 places this plot's centre at 52.5% of DrawR's width, left of the lateral-colour
        ' plot.
        as_xzero = DrawR.Width * 0.25 * 2.1 + Pic_width * 0.5
        as_yzero = DrawR.Height * 0.8
        as_ydmin = 0
        as_ydmax = 1
        ' Any nonzero preset skips the scan, negative included, whereas the colour plot rescans
        ' when its preset is not positive.
        If DISscaleV <> 0 Then GoTo GoscaleV

        as_xdmin = 0
        as_xdmax = 0
        ' The limits come from PLDist over PLObjNbr rows whose PLChiefErCode is 0.
        For j = 1 To PLObjNbr
            If PLChiefErCode(j) = 0 Then
                If PLDist(j) < as_xdmin Then
                    as_xdmin = PLDist(j)
                ElseIf PLDist(j) > as_xdmax Then
                    as_xdmax = PLDist(j)
                End If
            End If
        Next j
        ' Symmetric about zero as in the colour plot. For example, PLDist from -1.2 to 0.4 gives
        ' ±1.2 and DISscaleV=1.2.
        If Math.Abs(as_xdmin) >= Math.Abs(as_xdmax) Then             '最大図形幅或いは画面幅指定を決定
            as_xdmax = Math.Abs(as_xdmin)
            as_xdmin = -Math.Abs(as_xdmin)
        Else
            as_xdmax = Math.Abs(as_xdmax)
            as_xdmin = -Math.Abs(as_xdmax)
        End If
        DISscaleV = as_xdmax

GoscaleV:
        ' Same guard against a zero divisor in as_xsca.
        If Math.Abs(DISscaleV) < 0.00001 Then
            DISscaleV = 0.00001
        End If
        ' Maps DISscaleV to the right edge of the plot, half a plot width from the centre.
        as_xsca = (Pic_width * 0.5) / DISscaleV
        as_ysca = Pic_height / 1.0
        xorg = as_yzero
        yorg = xorg - Pic_height

        Dim xm1, xm2, ym1, ym2 As Double
        xm1 = as_xzero - Pic_width * 0.5
        xm2 = as_xzero + Pic_width * 0.5

        '//// Ｙ軸   /////
        Dim sx1, sx2, sy1, sy2 As Single
        sx1 = as_xzero
        sy1 = xorg
        sx2 = as_xzero
        sy2 = yorg
        obgr.DrawLine(Pens.Black, sx1, sy1, sx2, sy2)
        '//// Y軸の目盛り /////
        Dim wy1, wy2, wx1, wx2 As Single
        wy1 = (yorg - xorg) / 10
        wx1 = (xm2 - xm1) * 0.05
        sx1 = as_xzero - wx1
        sx2 = as_xzero + wx1
        For nv = 1 To 10
            sy1 = xorg + wy1 * nv
            sy2 = sy1
            obgr.DrawLine(Pens.Black, sx1, sy1, sx2, sy2)
        Next nv
        '//// Ｘ軸   /////
        sx1 = xm1
        sy1 = as_yzero
        sx2 = xm2
        sy2 = as_yzero
        obgr.DrawLine(Pens.Black, sx1, sy1, sx2, sy2)

        '/////// Ｘ軸の名称   /////////////////
        Dim ctextx As String
        If Language = "ENG" Then
            ctextx = "%Dist"
        Else
            ctextx = "%歪曲収差"
        End If
        csize = obgr.MeasureString(ctextx, Fntm)
        j1 = csize.Width
        j2 = csize.Height
        sx1 = as_xzero - j1 * 0.5
        sy1 = yorg - j2 * 2.3
        obgr.DrawString(ctextx, Fntm, Brushes.Black, sx1, sy1)

        Dim ctext2 As String

        If Language = "ENG" Then
            ctext2 = "Field 1.00"
        Else
            ctext2 = "物体高比 1.00"
        End If
        csize = obgr.MeasureString(ctext2, Fntm)
        j1 = csize.Width
        j2 = csize.Height
        sx1 = as_xzero - j1 * 0.5
        sy1 = yorg - j2 * 1.3
        obgr.DrawString(ctext2, Fntm, Brushes.Black, sx1, sy1)


        ctextx = VB6.Format(DISscaleV, "0.00")
        If Math.Abs(DISscaleV) > 10 Or Math.Abs(DISscaleV) < 0.01 Then
            ctextx = VB6.Format(DISscaleV, "0.00E+00")
        End If
        csize = obgr.MeasureString(ctextx, Fntm)
        j1 = csize.Width
        j2 = csize.Height
        ' The scale value is centred on the right end here, where the colour plot shifts it 0.8 of
        ' its width left.
        sx1 = xm2 - j1 * 0.5
        sy1 = xorg + j2 * 0.3
        obgr.DrawString(ctextx, Fntm, Brushes.Black, sx1, sy1)
        '/////////  Ｘ軸の目盛り /////////////////
        stepx = Pic_width * 0.1
        ' Same five-per-side tick layout as the colour plot, again sized from the last measured
        ' text height.
        For j = 1 To 5
            sx1 = xm2 - stepx * (j - 1)
            sy1 = xorg + j2 * 0.3
            sx2 = xm2 - stepx * (j - 1)
            sy2 = xorg - j2 * 0.3
            obgr.DrawLine(Pens.Black, sx1, sy1, sx2, sy2)
        Next j

        For j = 1 To 5
            sx1 = xm1 + stepx * (j - 1)
            sy1 = xorg + j2 * 0.3
            sx2 = xm1 + stepx * (j - 1)
            sy2 = xorg - j2 * 0.3
            obgr.DrawLine(Pens.Black, sx1, sy1, sx2, sy2)
        Next j
    End Sub
End Class
