' Draws two cross sections of a two-variable surface into the AspP bitmap. The upper frame sweeps
' the first variable across its range with the second held at its midpoint. The lower frame sweeps
' the second variable with the first held at its midpoint. Curve values come from rpn_calc when
' AspSplineMode is 0, or from SplineDifferentiation2D using coefficients read from the file
' SplineBuilded when it is 1. AspgControlOption 2 relabels everything as optical path difference
' in mm and waves, and 4 as intensity normalized to a peak of 1. The routine reads ranges and
' results from DEFINI and ComAnalysis, and writes back RmsSol, ComAnalysis.PVopd, the option-4 y
' range and the frame origins as_xzero/as_yzero.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports System.Drawing.Drawing2D
Partial Friend Class AspG2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every step draws onto one Graphics taken from AspP.Image, and the bitmap is shown only by
    ''' the Invalidate at the end. Both frames map data to pixels the same way: x pixel = left edge
    ''' + (value - range minimum) * pixels per unit, and y pixel = baseline - (f - ydmin) * pixels
    ''' per unit. Screen y grows downward, which is why the baseline sits below the top edge.
    ''' </summary>
    Private Sub PlotSect()
        Dim xa As Double
        Dim xb As Double
        Dim ya As Double
        Dim yb As Double

        Dim xwMax As Double
        Dim x0 As Double
        Dim y0 As Double
        Dim xd As Double
        Dim yd As Double

        Dim ysr As Double
        Dim WaveNorm As Double

        Dim yOpdPV As Double
        Dim yOpdPVu As String

        Dim yOpdRMS As Double
        Dim yOpdRMSu As String

        Dim strText As String

        Dim xm As Double
        Dim ym As Double

        Dim xskal As Double
        Dim yskal As Double
        Dim xstep As Double
        Dim ystep As Double

        Dim cv As Double

        Dim ir As Short

        Dim dSuplineCoef() As Double
        ' An empty array is what SplineDifferentiation2D receives whenever AspSplineMode is not 1,
        ' because only the spline branch below resizes and fills it.
        ReDim dSuplineCoef(-1)

        ' A bitmap is created only on the first call, sized to the client area at that moment.
        ' Later calls reuse the existing image and clear it at whatever size it already has.
        If AspP.Image Is Nothing Then
            AspP.Image = New Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
        End If

        ' Image オブジェクトから　Graphic オブジェクトを作成
        Dim g As Graphics = Graphics.FromImage(AspP.Image)
        Dim fnt As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim sb As New SolidBrush(Color.Black)
        Dim FontSize As New SizeF
        Dim ix As Single
        Dim iy As Single
        Dim xi As Single
        Dim yi As Single

        Dim wf As Double
        Dim hf As Double
        Dim ws As Double
        Dim hs As Double
        Dim wTitle As Double
        Dim hTitle As Double
        Dim wChar As Double
        Dim hChar As Double

        Dim xp As Double
        Dim yp As Double
        Dim xt As Double
        Dim yt As Double

        Dim sTitle As String

        Dim xs As Double
        Dim xe As Double
        Dim ys As Double
        Dim ye As Double

        Dim strDATA As String = ""

        Dim dxOrg As Double
        Dim dyOrg As Double
        Dim dxSpl As Double
        Dim dySpl As Double
        Dim iPow As Short
        Dim iSPcoef As Integer
        Dim dStep As Double

        Dim ymin1 As Double
        Dim ymax1 As Double

        ' 背景をクリア
        g.Clear(Color.White)

        ' AspPlotFlag picks both the rpn_calc mode (1 or 2) and the curve colour: red for 1, dark
        ' green for 2, blue for spline curves. The RMS block and the function max/min labels test
        ' the same flag.
        iPow = DEFINI.AspPlotFlag

        ' Each To draw using the function defined= AspPlotFlag to use
        '------------------------------------------------------------
        If ComAnalysis.AspgControlOption = 2 Or ComAnalysis.AspgControlOption = 4 Then
            ' AddPlotForLensOption0 runs after the background has been cleared and before
            ' PlotBase2, and only in the OPD (2) and intensity (4) modes.
            AddPlotForLensOption0()
        End If

        Dim dXard As Double
        Dim dYard As Double
        Dim dFrd As Double
        Dim ndRms As Double
        Dim icnt As Short

        Dim dblDataSet(100) As Double
        Dim dblDataSet2(100) As Double

        Call PlotBase2()

        If ComAnalysis.AspgControlOption = 2 Or ComAnalysis.AspgControlOption = 4 Then
            ' Nothing to do
        Else
            ' Object Title
            strText = VB.Mid(DEFINI.Asp_Title, 1, 60)
            FontSize = g.MeasureString(strText, fnt)
            ws = FontSize.Width
            hs = FontSize.Height
            wf = hs * 0.1 : hf = hs * 0.1
            g.DrawString(strText, fnt, Brushes.Black, wf, hf)

        End If

        ' The RMS line appears only for function fitting (AspSplineMode 0). Flag 1 shows the
        ' stored initial RMS in red. Flag 2 recomputes the fitted RMS and shows it in green,
        ' centred, 5.1 line heights from the top.
        If DEFINI.AspSplineMode = 0 Then
            If DEFINI.AspPlotFlag = 1 Then
                'rms初期化
                strText = VB6.Format(RmsIni, "0.00000E+00")
                ' The @ placeholders right-align the already formatted number in an 11-character
                ' field, so a shorter string is padded with leading spaces.
                strText = VB6.Format(strText, "@@@@@@@@@@@")
                strText = "初期RMS(f値－測定値)=" & strText
                FontSize = g.MeasureString(strText, fnt)
                ws = FontSize.Width
                hs = FontSize.Height
                wf = AspP.Width * 0.5 - ws * 0.5
                ye = DEFINI.as_yzero - AspP.Height * 0.7
                hf = hs * 0.1 + hs * 5
                g.DrawString(strText, fnt, Brushes.Red, wf, hf)

            ElseIf DEFINI.AspPlotFlag = 2 Then
                'rms解
                ndRms = 0

                ' The fitted RMS is accumulated over the selected sample window
                ' AspStepSV..AspStepEV. For each sample, Xdata and Xdatb are the two inputs to
                ' rpn_calc in mode 2, and Ydata is the measured value subtracted from the result.
                For icnt = DEFINI.AspStepSV To DEFINI.AspStepEV
                    dYard = DEFINI.Xdata(icnt)
                    dXard = DEFINI.Xdatb(icnt)
                    dFrd = rpn_calc(dYard, dXard, 2)
                    ndRms = ndRms + (dFrd - DEFINI.Ydata(icnt)) ^ 2
                Next

                ' The divisor is the inclusive sample count; for example, SV=1 and EV=10 give 10,
                ' so the result is sqrt(sum of squared residuals / 10).
                icnt = DEFINI.AspStepEV - DEFINI.AspStepSV + 1
                ndRms = Math.Sqrt(ndRms / icnt)
                ' RmsSol keeps the fitted RMS in the shared field beside RmsIni, so the ratio
                ' below can compare the two.
                RmsSol = ndRms

                strText = VB6.Format(ndRms, "0.00000E+00")
                strText = VB6.Format(strText, "@@@@@@@@@@@")
                strText = "解RMS(f値－測定値)=" & strText

                Dim wdblRmsRatio As Double = 0

                ' The ratio suffix is added only when an initial RMS exists. With RmsIni = 0,
                ' strDATA keeps its empty initial value and only the absolute RMS is shown.
                If RmsIni <> 0 Then
                    wdblRmsRatio = RmsSol / RmsIni
                    strDATA = VB6.Format(wdblRmsRatio, "0.000E+00")
                    strDATA = VB6.Format(strDATA, "@@@@@@@@@")
                    strDATA = " (初期値比" + strDATA + ")"
                End If

                strText = strText + strDATA

                FontSize = g.MeasureString(strText, fnt)
                ws = FontSize.Width
                hs = FontSize.Height
                wf = AspP.Width * 0.5 - ws * 0.5
                ye = DEFINI.as_yzero - AspP.Height * 0.7
                hf = hs * 0.1 + hs * 5
                g.DrawString(strText, fnt, Brushes.Green, wf, hf)

            End If
        End If

        'Peak
        strText = VB6.Format(DEFINI.as_ydmaxS, "0.000E+00")
        ' The peak label uses as_ydmaxS, read before option 4 overwrites the y range further down.
        ' In option 4 the label therefore shows the value left by earlier code, not 1.
        If ComAnalysis.AspgControlOption = 2 Then
            If ComAnalysis.Language = "ENG" Then
                strText = "Peak OPD= " & strText & "mm("
            Else
                strText = "Peak OPD値= " & strText & "mm("
            End If

            ' The OPD in mm is divided by the selected wavelength times 0.001 to express it in
            ' waves; for example, 0.0005 mm with a WaveLen entry of 0.5 gives 0.0005 / 0.0005 = 1
            ' λ.
            yOpdPV = DEFINI.as_ydmaxS / (ComAnalysis.WaveLen(ComAnalysis.SPDwaveNbr) * 0.001)
            yOpdPVu = VB6.Format(yOpdPV, "0.00E+00")
            strText = strText & yOpdPVu & "λ)"
        ElseIf ComAnalysis.AspgControlOption = 4 Then
            If ComAnalysis.Language = "ENG" Then
                strText = "Peak= " & strText
            Else
                strText = "ピーク値= " & strText
            End If

        Else

            If ComAnalysis.Language = "ENG" Then
                strText = "Max data = " & strText
            Else
                strText = "データ最大値= " & strText
            End If


        End If

        FontSize = g.MeasureString(strText, fnt)
        ws = FontSize.Width
        hs = FontSize.Height
        wf = AspP.Width - ws - hs
        ' Labels are right-aligned with a margin of one line height. Rows step by one line height:
        ' Peak sits 1.1 lines down, Valley 2.1, P-V 3.1 and RMS 4.1.
        hf = hs * 0.1 + hs
        g.DrawString(strText, fnt, sb, wf, hf)

        'Valley
        strText = VB6.Format(DEFINI.as_ydminS, "0.000E+00")
        If ComAnalysis.AspgControlOption = 2 Then
            If ComAnalysis.Language = "ENG" Then
                strText = "Valley OPD= " & strText & "mm("
            Else
                strText = "Valley OPD値= " & strText & "mm("
            End If

            yOpdPV = DEFINI.as_ydminS / (ComAnalysis.WaveLen(ComAnalysis.SPDwaveNbr) * 0.001)
            yOpdPVu = VB6.Format(yOpdPV, "0.00E+00")
            If ComAnalysis.Language = "ENG" Then
                strText = strText & yOpdPVu & " WVL)"
            Else
                strText = strText & yOpdPVu & "λ)"
            End If

        ElseIf ComAnalysis.AspgControlOption = 4 Then
            If ComAnalysis.Language = "ENG" Then
                strText = "Min= 0.000E+00"
            Else
                strText = "最小値= 0.000E+00"
            End If

        Else
            If ComAnalysis.Language = "ENG" Then
                strText = "Min data= " & strText
            Else
                strText = "データ最小値= " & strText

            End If

        End If
        FontSize = g.MeasureString(strText, fnt)
        ws = FontSize.Width
        hs = FontSize.Height
        wf = AspP.Width - ws - hs
        hf = hs * 0.1 + hs * 2
        ' In option 4 the valley text is built but never drawn, so the minimum row stays empty
        ' there.
        If ComAnalysis.AspgControlOption <> 4 Then
            g.DrawString(strText, fnt, sb, wf, hf)
        End If


        'P-V
        If ComAnalysis.AspgControlOption = 2 Then
            ' Peak-to-valley is taken from the same as_ydmaxS/as_ydminS pair as the two labels
            ' above, so the three OPD rows stay consistent.
            yOpdPV = DEFINI.as_ydmaxS - DEFINI.as_ydminS
            strText = VB6.Format(yOpdPV, "0.00E+00")
            If ComAnalysis.Language = "ENG" Then
                strText = "P-V OPD= " & strText & "mm("
            Else
                strText = "P-V OPD値= " & strText & "mm("
            End If

            ' PVopd is written back to ComAnalysis in waves, so this label step also updates that
            ' shared value every time the OPD plot is drawn.
            ComAnalysis.PVopd = yOpdPV / (ComAnalysis.WaveLen(ComAnalysis.SPDwaveNbr) * 0.001)
            yOpdPVu = VB6.Format(ComAnalysis.PVopd, "0.00E+00")
            If ComAnalysis.Language = "ENG" Then
                strText = strText & yOpdPVu & " WVL)"
            Else
                strText = strText & yOpdPVu & "λ)"
            End If

            FontSize = g.MeasureString(strText, fnt)
            ws = FontSize.Width
            hs = FontSize.Height
            wf = AspP.Width - ws - hs
            hf = hs * 0.1 + hs * 3
            g.DrawString(strText, fnt, sb, wf, hf)

        End If

        'RMS
        If ComAnalysis.AspgControlOption = 2 Then
            strText = VB6.Format(ComAnalysis.WvfRms, "0.00000E+00")
            If ComAnalysis.Language = "ENG" Then
                strText = "RMS OPD= " & strText & "mm("
            Else
                strText = "RMS OPD値= " & strText & "mm("
            End If

            ' WvfRms is used as supplied by ComAnalysis; this routine only converts it to waves
            ' with the same wavelength scaling as the peak value.
            yOpdRMS = ComAnalysis.WvfRms / (ComAnalysis.WaveLen(ComAnalysis.SPDwaveNbr) * 0.001)
            yOpdRMSu = VB6.Format(yOpdRMS, "0.00000E+00")
            If ComAnalysis.Language = "ENG" Then
                strText = strText & yOpdRMSu & " WVL)"
            Else
                strText = strText & yOpdRMSu & "λ)"
            End If

            FontSize = g.MeasureString(strText, fnt)
            ws = FontSize.Width
            hs = FontSize.Height
            wf = AspP.Width - ws - hs
            hf = hs * 0.1 + hs * 4
            g.DrawString(strText, fnt, sb, wf, hf)

        End If

        ' Intensity mode fixes the vertical range to 0..1 for both frames, matching the curves
        ' normalized below. The new range is also written to the S copies, so it persists in
        ' DEFINI after this call.
        If ComAnalysis.AspgControlOption = 4 Then
            DEFINI.AspYminUv = 0
            DEFINI.AspYmaxUv = 1

            DEFINI.as_ydmin = DEFINI.AspYminUv
            DEFINI.as_ydmax = DEFINI.AspYmaxUv

            DEFINI.as_ydminS = DEFINI.as_ydmin
            DEFINI.as_ydmaxS = DEFINI.as_ydmax
        End If

        ' xa is the width of the first variable's range (upper frame) and xb that of the second
        ' (lower frame). The wider of the two, xwMax, sets a common pixels-per-unit scale.
        xa = DEFINI.as_xdmax - DEFINI.as_xdmin
        xb = DEFINI.as_xbmax - DEFINI.as_xbmin

        xwMax = xa
        If xb > xa Then
            xwMax = xb
        End If

        ' Each skal is that range's share of the wider one; the wider frame gets 1 and the other
        ' proportionally less. For example, xa=10 and xb=5 give xskal=1 and yskal=0.5. Both stay 0
        ' when both ranges are empty, which avoids dividing by zero.
        xskal = 0
        yskal = 0
        If xwMax <> 0 Then
            xskal = xa / xwMax
            yskal = xb / xwMax
        End If

        ' The left edge is chosen so the frame, 0.7·Width·xskal wide, is centred on Width/2 + 30.
        ' For example, Width=600 and xskal=0.5 give an edge at 30 + 600·0.325 = 225 and a frame
        ' spanning 225..435, centred on 330.
        DEFINI.as_xzero = 30 + AspP.Width * (0.5 - 0.35 * xskal)
        DEFINI.as_yzero = AspP.Height * 0.54

        xd = 0
        If xwMax <> 0 Then
            ' Using xwMax rather than xa gives both frames the same horizontal scale, so equal
            ' data distances are equal pixel distances in both plots.
            xd = AspP.Width * 0.7 / xwMax
        End If

        yd = 0
        If DEFINI.as_ydmax - DEFINI.as_ydmin <> 0 Then
            ' The upper frame's full y range spans 0.28 of the picture height. If ydmax equals
            ' ydmin, yd stays 0 and every curve point falls on the baseline.
            yd = AspP.Height * 0.28 / (DEFINI.as_ydmax - DEFINI.as_ydmin)
        End If

        ys = DEFINI.as_yzero
        ' The upper frame's baseline lies at 54% of the height, with its top 28% of the height
        ' above it. ye is the top edge in screen coordinates.
        ye = DEFINI.as_yzero - AspP.Height * 0.28
        xs = DEFINI.as_xzero
        xe = DEFINI.as_xzero + AspP.Width * 0.7 * xskal
        ya = DEFINI.as_xdmin
        yb = DEFINI.as_xdmax
        ysr = DEFINI.as_ydmin
        WaveNorm = DEFINI.as_ydmax

        ' These four lines draw the frame rectangle: bottom edge, left edge, top edge, then right
        ' edge.
        ix = xs : iy = ys : xi = xe : yi = ys
        g.DrawLine(Pens.Black, ix, iy, xi, yi)
        ix = xs : iy = ys : xi = xs : yi = ye
        g.DrawLine(Pens.Black, ix, iy, xi, yi)
        ix = xs : iy = ye : xi = xe : yi = ye
        g.DrawLine(Pens.Black, ix, iy, xi, yi)
        ix = xe : iy = ys : xi = xe : yi = ye
        g.DrawLine(Pens.Black, ix, iy, xi, yi)
        ' The x-axis arrow extends 1.5 character widths past the bottom-right corner. The two
        ' short strokes from 0.25 widths back, 0.15 heights above and below, form its head.
        xp = xe : yp = ys
        sTitle = "X"
        FontSize = g.MeasureString(sTitle, fnt)
        wChar = FontSize.Width
        hChar = FontSize.Height
        x0 = xp + wChar * 1.5 : y0 = yp
        ix = xp : iy = yp : xi = x0 : yi = y0
        g.DrawLine(Pens.Black, ix, iy, xi, yi)
        xt = x0 - wChar * 0.25 : yt = y0 - hChar * 0.15
        ix = xt : iy = yt : xi = x0 : yi = y0
        g.DrawLine(Pens.Black, ix, iy, xi, yi)
        yt = y0 + hChar * 0.15
        ix = xt : iy = yt : xi = x0 : yi = y0
        g.DrawLine(Pens.Black, ix, iy, xi, yi)

        sTitle = "  x1"
        ' The axis name comes from the fit dialog's variable field (AspFit for functions, AspFit2
        ' for splines) whenever a variable name is defined. Options 2 and 4 then override it with
        ' a plain X, because that check comes second.
        If DEFINI.AspFuncVar <> "" And DEFINI.AspSplineMode = 0 Then
            sTitle = "  " & AspFit.FxVar.Text
        ElseIf DEFINI.AspFuncVar <> "" And DEFINI.AspSplineMode = 1 Then
            sTitle = "  " & AspFit2.FxVar.Text
        End If
        If ComAnalysis.AspgControlOption = 2 Then
            sTitle = "  X "
        ElseIf ComAnalysis.AspgControlOption = 4 Then
            sTitle = "  X "
        End If
        FontSize = g.MeasureString(sTitle, fnt)
        ws = FontSize.Width
        hs = FontSize.Height
        wf = xp
        hf = yp - hs * 0.5
        g.DrawString(sTitle, fnt, sb, wf, hf)

        strText = VB6.Format(yb, "0.000E+00")
        strText = VB6.Format(strText, "@@@@@@@@@")
        ' The OPD mode labels the horizontal extremes as 1 and -1 instead of the data range
        ' values.
        If ComAnalysis.AspgControlOption = 2 Then
            strText = "1"
        End If
        FontSize = g.MeasureString(strText, fnt)
        ws = FontSize.Width
        hs = FontSize.Height
        ' The maximum label is right-aligned to one line height past the frame's right edge, under
        ' the arrow. The minimum label below starts one line height left of the frame's left edge.
        wf = xp - ws + hs
        hf = yp + hs * 0.1
        g.DrawString(strText, fnt, sb, wf, hf)

        strText = VB6.Format(ya, "0.000E+00")
        strText = VB6.Format(strText, "@@@@@@@@@")
        If ComAnalysis.AspgControlOption = 2 Then
            strText = "-1"
        End If

        xm = xs : ym = ys
        FontSize = g.MeasureString(strText, fnt)
        ws = FontSize.Width
        hs = FontSize.Height
        wf = xm - hs : hf = ym + hs * 0.1
        g.DrawString(strText, fnt, sb, wf, hf)


        xp = xs : yp = ye : sTitle = "Y"
        FontSize = g.MeasureString(sTitle, fnt)
        wChar = FontSize.Width
        hChar = FontSize.Height
        x0 = xp : y0 = yp - hChar * 1.5
        ix = xp : iy = yp : xi = x0 : yi = y0
        g.DrawLine(Pens.Black, ix, iy, xi, yi)

        xt = x0 - wChar * 0.25 : yt = y0 + hChar * 0.25
        ix = xt : iy = yt : xi = x0 : yi = y0
        g.DrawLine(Pens.Black, ix, iy, xi, yi)

        xt = x0 + wChar * 0.25 : yt = y0 + hChar * 0.25
        ix = xt : iy = yt : xi = x0 : yi = y0
        g.DrawLine(Pens.Black, ix, iy, xi, yi)

        sTitle = "F"
        If ComAnalysis.AspgControlOption = 2 Then
            sTitle = " OPD "
        ElseIf ComAnalysis.AspgControlOption = 4 Then
            sTitle = "Intensity"
        End If
        FontSize = g.MeasureString(sTitle, fnt)
        wTitle = FontSize.Width
        hTitle = FontSize.Height

        ' The vertical axis name is centred over the arrow tip. The ydmax and ydmin labels that
        ' follow end just left of the axis, at the top edge and at the baseline; ym still holds
        ' the baseline from the minimum x label.
        wf = xp - wTitle * 0.5 : hf = y0 - hTitle
        g.DrawString(sTitle, fnt, sb, wf, hf)

        strText = VB6.Format(DEFINI.as_ydmax, "0.000E+00")
        strText = VB6.Format(strText, "@@@@@@@@@")
        FontSize = g.MeasureString(strText, fnt)
        wTitle = FontSize.Width
        hTitle = FontSize.Height
        wf = xp - wTitle * 1.1 : hf = yp - hTitle * 0.5
        g.DrawString(strText, fnt, sb, wf, hf)

        strText = VB6.Format(DEFINI.as_ydmin, "0.000E+00")
        strText = VB6.Format(strText, "@@@@@@@@@")
        FontSize = g.MeasureString(strText, fnt)
        wTitle = FontSize.Width
        hTitle = FontSize.Height
        wf = xp - wTitle * 1.1 : hf = ym - hTitle * 0.5
        g.DrawString(strText, fnt, sb, wf, hf)

        ' Nine dashed lines split the frame into tenths, first vertically, then horizontally;
        ' ystep is positive because ye lies above ys on screen.
        xstep = (xe - xs) / 10
        Dim myPen_black As New Pen(Color.Black)
        myPen_black.DashStyle = Drawing2D.DashStyle.Dash
        For ir = 1 To 9
            xt = xs + xstep * ir
            ix = xt : iy = ys : xi = xt : yi = ye
            g.DrawLine(myPen_black, ix, iy, xi, yi)
        Next

        ystep = -(ye - ys) / 10
        For ir = 1 To 9
            yt = ys - ystep * ir
            ix = xs : iy = yt : xi = xe : yi = yt
            g.DrawLine(myPen_black, ix, iy, xi, yi)
        Next


        Dim nSplineSize As Integer
        ' Spline file layout: first the point count n, then n-1 coefficients. Element 0 of the
        ' array holds n itself and elements 1..n-1 hold the coefficients read in order, so the
        ' array passed to SplineDifferentiation2D carries its own size.
        If DEFINI.AspSplineMode = 1 Then
            'SplineCalc start

            ' Get the Spline file
            FileOpen(9, "SplineBuilded", OpenMode.Input)
            ' Input times and values

            Input(9, nSplineSize)
            'Index= count, not considering the initial value= point numbers
            'Array contain also SplineSize as first element

            ReDim dSuplineCoef(nSplineSize - 1)
            dSuplineCoef(0) = nSplineSize
            For iSPcoef = 1 To nSplineSize - 1
                Input(9, dSuplineCoef(iSPcoef))
            Next
            FileClose(9)


        End If
        'SplineCalc end
        'define to use and connect to the Coeff

        cv = (DEFINI.as_xbmax + DEFINI.as_xbmin) * 0.5

        ' The section label names the fixed second variable: x2 by default, the dialog's
        ' second-variable text when one is defined, then Y for options 2 and 4, which win here
        ' because they are checked last.
        strText = "x2"

        Select Case True
            Case DEFINI.AspFuncVar2 <> "" And DEFINI.AspSplineMode = 0
                strText = AspFit.FxVar2.Text
            Case DEFINI.AspFuncVar2 <> "" And DEFINI.AspSplineMode = 1
                strText = AspFit2.FxVar2.Text
        End Select
        If ComAnalysis.AspgControlOption = 2 Then
            strText = " Y "
        ElseIf ComAnalysis.AspgControlOption = 4 Then
            strText = " Y "
        End If
        If ComAnalysis.Language = "ENG" Then
            strText = strText & "= " & VB6.Format(cv, "0.000E+00") & "cross section"
        Else
            strText = strText & "= " & VB6.Format(cv, "0.000E+00") & "断面"
        End If

        FontSize = g.MeasureString(strText, fnt)
        ws = FontSize.Width
        hs = FontSize.Height
        wf = AspP.Width * 0.5 - ws * 0.5
        ' The label is placed on the same row as the vertical axis title, using the arrow tip y0
        ' and the last measured text height.
        hf = y0 - hTitle
        g.DrawString(strText, fnt, sb, wf, hf)

        ' Both loops below take 101 samples, 0..100, at a hundredth of the first variable's range
        ' apart, with the second variable held at the midpoint cv.
        dStep = (DEFINI.as_xdmax - DEFINI.as_xdmin) / 100
        If ComAnalysis.AspgControlOption = 4 Then

            ' Intensity mode evaluates the whole section from the spline first, so it can scale
            ' the values before they are drawn. The value used is dxOrg returned by
            ' SplineDifferentiation2D.
            For iSPcoef = 0 To 100
                dblDataSet(iSPcoef) = DEFINI.as_xdmin + dStep * iSPcoef
                'For Disppy surface
                Call SplineDifferentiation2D(dSuplineCoef, dblDataSet(iSPcoef), cv, dxOrg, dyOrg, dxSpl, dySpl)
                dblDataSet2(iSPcoef) = dxOrg
            Next
            'Normalized to 1the maximum value now setted in dblDataSet2
            dxOrg = 1
            ' The divisor starts at 1, so it is never below 1: curves whose maximum is under 1 are
            ' left unscaled. For example, a maximum of 250 divides every point by 250, while a
            ' maximum of 0.4 leaves the values unchanged.
            For iSPcoef = 0 To 100
                If dxOrg < dblDataSet2(iSPcoef) Then
                    dxOrg = dblDataSet2(iSPcoef)
                End If

            Next
            For iSPcoef = 0 To 100
                dblDataSet2(iSPcoef) = dblDataSet2(iSPcoef) / dxOrg
            Next

        End If

        ' The AspSplineMode 0 test comes first in this loop. The option-4 branch therefore keeps
        ' the precomputed, normalized values only when the spline mode is not 0; otherwise they
        ' are recomputed from rpn_calc.
        For iSPcoef = 0 To 100
            'dat x draw
            If DEFINI.AspSplineMode = 0 Then
                dblDataSet(iSPcoef) = DEFINI.as_xdmin + dStep * iSPcoef
                ' With mode 0 the function is evaluated as rpn_calc(first variable, second
                ' variable, flag), here with the second variable fixed at cv.
                If iPow = 1 Then
                    dblDataSet2(iSPcoef) = rpn_calc(dblDataSet(iSPcoef), cv, 1)
                ElseIf iPow = 2 Then
                    dblDataSet2(iSPcoef) = rpn_calc(dblDataSet(iSPcoef), cv, 2)
                End If
            ElseIf ComAnalysis.AspgControlOption = 4 Then
                'Nothing to do
            ElseIf DEFINI.AspSplineMode = 1 Then
                dblDataSet(iSPcoef) = DEFINI.as_xdmin + dStep * iSPcoef
                'For Disppy surface
                Call SplineDifferentiation2D(dSuplineCoef, dblDataSet(iSPcoef), cv, dxOrg, dyOrg, dxSpl, dySpl)
                dblDataSet2(iSPcoef) = dxOrg
            End If

            'dat y draw
            xm = xs + (dblDataSet(iSPcoef) - ya) * xd
            ' The data value is converted to a screen row: subtracting from the baseline ys makes
            ' larger values appear higher in the frame.
            ym = ys - (dblDataSet2(iSPcoef) - ysr) * yd

            ' The first sample only sets the pen position and seeds the running min/max. Each
            ' later sample draws a segment from the previous point, giving 100 segments per
            ' section.
            If iSPcoef = 0 Then
                x0 = xm
                y0 = ym
                ymin1 = dblDataSet2(iSPcoef)
                ymax1 = dblDataSet2(iSPcoef)
            Else
                ix = x0 : iy = y0 : xi = xm : yi = ym
                ' The colour follows the same rule as the RMS text: red for flag 1 functions, dark
                ' green for flag 2 functions, blue for everything else, including all spline
                ' curves.
                If DEFINI.AspSplineMode = 0 And iPow = 1 Then
                    g.DrawLine(Pens.Red, ix, iy, xi, yi)
                ElseIf DEFINI.AspSplineMode = 0 And iPow = 2 Then
                    g.DrawLine(Pens.DarkGreen, ix, iy, xi, yi)
                Else
                    g.DrawLine(Pens.Blue, ix, iy, xi, yi)
                End If
                x0 = xm
                y0 = ym

                If dblDataSet2(iSPcoef) < ymin1 Then
                    ymin1 = dblDataSet2(iSPcoef)
                End If
                If ymax1 < dblDataSet2(iSPcoef) Then
                    ymax1 = dblDataSet2(iSPcoef)
                End If

            End If
        Next

        'Change right part
        DEFINI.as_xzero = 30 + AspP.Width * (0.5 - 0.35 * yskal)
        ' The lower frame reuses the same layout rules with yskal and a baseline at 95% of the
        ' height. as_xzero/as_yzero therefore end this call holding the lower frame's origin.
        DEFINI.as_yzero = AspP.Height * 0.95

        xd = 0
        If xwMax <> 0 Then
            xd = AspP.Width * 0.7 / xwMax
        End If

        yd = 0
        If DEFINI.as_ydmax - DEFINI.as_ydmin <> 0 Then
            ' The lower frame's full y range spans 0.3 of the height, slightly taller than the
            ' upper frame's 0.28.
            yd = AspP.Height * 0.3 / (DEFINI.as_ydmax - DEFINI.as_ydmin)
        End If

        ys = DEFINI.as_yzero
        ye = DEFINI.as_yzero - AspP.Height * 0.3
        xs = DEFINI.as_xzero
        xe = DEFINI.as_xzero + AspP.Width * 0.7 * yskal
        ' The horizontal range now comes from the second variable's limits, as_xbmin..as_xbmax.
        ya = DEFINI.as_xbmin
        yb = DEFINI.as_xbmax
        ysr = DEFINI.as_ydmin
        WaveNorm = DEFINI.as_ydmax

        ix = xs : iy = ys : xi = xe : yi = ys
        g.DrawLine(Pens.Black, ix, iy, xi, yi)
        ix = xs : iy = ys : xi = xs : yi = ye
        g.DrawLine(Pens.Black, ix, iy, xi, yi)
        ix = xs : iy = ye : xi = xe : yi = ye
        g.DrawLine(Pens.Black, ix, iy, xi, yi)
        ix = xe : iy = ys : xi = xe : yi = ye
        g.DrawLine(Pens.Black, ix, iy, xi, yi)

        xp = xe : yp = ys : sTitle = "X"
        FontSize = g.MeasureString(sTitle, fnt)
        wChar = FontSize.Width
        hChar = FontSize.Height
        x0 = xp + wChar * 1.5 : y0 = yp
        ix = xp : iy = yp : xi = x0 : yi = y0
        g.DrawLine(Pens.Black, ix, iy, xi, yi)

        xt = x0 - wChar * 0.25 : yt = y0 - hChar * 0.15
        ix = xt : iy = yt : xi = x0 : yi = y0
        g.DrawLine(Pens.Black, ix, iy, xi, yi)

        yt = y0 + hChar * 0.15
        ix = xt : iy = yt : xi = x0 : yi = y0
        g.DrawLine(Pens.Black, ix, iy, xi, yi)

        sTitle = "  x2"
        If ComAnalysis.AspgControlOption = 2 Then
            sTitle = "  Y "
        ElseIf ComAnalysis.AspgControlOption = 4 Then
            sTitle = "  Y "
        End If

        ' Here a defined variable name overrides the Y of options 2 and 4, the reverse of the
        ' upper frame's x-axis title, because the name check comes second.
        If DEFINI.AspFuncVar2 <> "" And DEFINI.AspSplineMode = 0 Then
            sTitle = "  " & AspFit.FxVar2.Text
        ElseIf DEFINI.AspFuncVar2 <> "" And DEFINI.AspSplineMode = 1 Then
            sTitle = "  " & AspFit2.FxVar2.Text
        End If

        FontSize = g.MeasureString(sTitle, fnt)
        ws = FontSize.Width
        hs = FontSize.Height
        wf = xp
        hf = yp - hs * 0.5
        g.DrawString(sTitle, fnt, sb, wf, hf)

        strText = VB6.Format(yb, "0.000E+00")
        strText = VB6.Format(strText, "@@@@@@@@@")
        'make 1
        If ComAnalysis.AspgControlOption = 2 Then
            strText = "1"
        End If
        FontSize = g.MeasureString(strText, fnt)
        ws = FontSize.Width
        hs = FontSize.Height
        wf = xp - ws + hs
        hf = yp + hs * 0.1
        g.DrawString(strText, fnt, sb, wf, hf)


        strText = VB6.Format(ya, "0.000E+00")
        strText = VB6.Format(strText, "@@@@@@@@@")
        'make -1
        If ComAnalysis.AspgControlOption = 2 Then
            strText = "-1"
        End If
        xm = xs : ym = ys
        FontSize = g.MeasureString(strText, fnt)
        ws = FontSize.Width
        hs = FontSize.Height
        wf = xm - hs
        hf = ym + hs * 0.1
        g.DrawString(strText, fnt, sb, wf, hf)

        xp = xs : yp = ye : sTitle = "Y"
        FontSize = g.MeasureString(sTitle, fnt)
        wChar = FontSize.Width
        hChar = FontSize.Height
        x0 = xp : y0 = yp - hChar * 1.5
        ix = xp : iy = yp : xi = x0 : yi = y0
        g.DrawLine(Pens.Black, ix, iy, xi, yi)

        ' xm was just set to xs, and x0 equals xs too, so the arrowhead strokes are symmetric
        ' about the vertical arrow.
        xt = xm - wChar * 0.25 : yt = y0 + hChar * 0.25
        ix = xt : iy = yt : xi = x0 : yi = y0
        g.DrawLine(Pens.Black, ix, iy, xi, yi)

        xt = xm + wChar * 0.25 : yt = y0 + hChar * 0.25
        ix = xt : iy = yt : xi = x0 : yi = y0
        g.DrawLine(Pens.Black, ix, iy, xi, yi)

        sTitle = "F"
        If ComAnalysis.AspgControlOption = 2 Then
            sTitle = " OPD "
        ElseIf ComAnalysis.AspgControlOption = 4 Then
            sTitle = "Intensity"
        End If
        FontSize = g.MeasureString(sTitle, fnt)
        wTitle = FontSize.Width
        hTitle = FontSize.Height
        wf = xp - wTitle * 0.5 : hf = y0 - hTitle

        g.DrawString(sTitle, fnt, Brushes.Black, wf, hf)

        strText = VB6.Format(DEFINI.as_ydmax, "0.000E+00")
        strText = VB6.Format(strText, "@@@@@@@@@")
        FontSize = g.MeasureString(strText, fnt)
        wTitle = FontSize.Width
        hTitle = FontSize.Height
        wf = xp - wTitle * 1.1 : hf = yp - hTitle * 0.5
        g.DrawString(strText, fnt, Brushes.Black, wf, hf)

        strText = VB6.Format(DEFINI.as_ydmin, "0.000E+00")
        strText = VB6.Format(strText, "@@@@@@@@@")

        FontSize = g.MeasureString(strText, fnt)
        wTitle = FontSize.Width
        hTitle = FontSize.Height
        wf = xp - wTitle * 1.1 : hf = ym - hTitle * 0.5
        g.DrawString(strText, fnt, Brushes.Black, wf, hf)

        xstep = (xe - xs) / 10
        For ir = 1 To 9
            xt = xs + xstep * ir
            ix = xt : iy = ys : xi = xt : yi = ye
            g.DrawLine(myPen_black, ix, iy, xi, yi)
        Next

        ystep = -(ye - ys) / 10
        For ir = 1 To 9
            yt = ys - ystep * ir
            ix = xs : iy = yt : xi = xe : yi = yt
            g.DrawLine(myPen_black, ix, iy, xi, yi)
        Next

        ' The lower section holds the first variable fixed at the midpoint of its own range.
        cv = (DEFINI.as_xdmax + DEFINI.as_xdmin) * 0.5

        strText = "x1"

        If ComAnalysis.AspgControlOption = 2 Then
            strText = " X "
        ElseIf ComAnalysis.AspgControlOption = 4 Then
            strText = " X "
        End If

        ' A defined first-variable name replaces the X of options 2 and 4, because this check
        ' comes last.
        If DEFINI.AspFuncVar <> "" And DEFINI.AspSplineMode = 0 Then
            strText = AspFit.FxVar.Text
        ElseIf DEFINI.AspFuncVar <> "" And DEFINI.AspSplineMode = 1 Then
            strText = AspFit2.FxVar.Text
        End If

        If ComAnalysis.Language = "ENG" Then
            strText = strText & "= " & VB6.Format(cv, "0.000E+00") & "cross section"
        Else
            strText = strText & "= " & VB6.Format(cv, "0.000E+00") & "断面"
        End If

        FontSize = g.MeasureString(strText, fnt)
        ws = FontSize.Width
        hs = FontSize.Height
        wf = AspP.Width * 0.5 - ws * 0.5
        hf = y0 - hs
        g.DrawString(strText, fnt, Brushes.Black, wf, hf)


        ' The second variable is now swept over its range in 101 steps; the argument order to
        ' SplineDifferentiation2D and rpn_calc is swapped, so the first input stays cv.
        dStep = (DEFINI.as_xbmax - DEFINI.as_xbmin) / 100
        If ComAnalysis.AspgControlOption = 4 Then

            For iSPcoef = 0 To 100
                dblDataSet(iSPcoef) = DEFINI.as_xbmin + dStep * iSPcoef
                'For Disppy surface
                Call SplineDifferentiation2D(dSuplineCoef, cv, dblDataSet(iSPcoef), dxOrg, dyOrg, dxSpl, dySpl)
                dblDataSet2(iSPcoef) = dxOrg
            Next
            'Normalized to 1the maximum value now setted in dblDataSet2
            dxOrg = 1
            For iSPcoef = 0 To 100
                If dxOrg < dblDataSet2(iSPcoef) Then
                    dxOrg = dblDataSet2(iSPcoef)
                End If

            Next
            For iSPcoef = 0 To 100
                dblDataSet2(iSPcoef) = dblDataSet2(iSPcoef) / dxOrg
            Next

        End If


        For iSPcoef = 0 To 100
            'dat x
            If DEFINI.AspSplineMode = 0 Then
                dblDataSet(iSPcoef) = DEFINI.as_xbmin + dStep * iSPcoef
                If iPow = 1 Then
                    ' rpn_calc keeps the first-variable argument first, so the fixed cv goes first
                    ' and the swept value second.
                    dblDataSet2(iSPcoef) = rpn_calc(cv, dblDataSet(iSPcoef), 1)
                ElseIf iPow = 2 Then
                    dblDataSet2(iSPcoef) = rpn_calc(cv, dblDataSet(iSPcoef), 2)
                End If
            ElseIf ComAnalysis.AspgControlOption = 4 Then
                'Nothing to do
            ElseIf DEFINI.AspSplineMode = 1 Then
                dblDataSet(iSPcoef) = DEFINI.as_xbmin + dStep * iSPcoef
                Call SplineDifferentiation2D(dSuplineCoef, cv, dblDataSet(iSPcoef), dxOrg, dyOrg, dxSpl, dySpl)
                dblDataSet2(iSPcoef) = dxOrg
            End If
            'dat y
            xm = xs + (dblDataSet(iSPcoef) - ya) * xd

            ym = ys - (dblDataSet2(iSPcoef) - ysr) * yd

            If iSPcoef = 0 Then
                x0 = xm
                y0 = ym
            Else
                ix = x0 : iy = y0 : xi = xm : yi = ym
                If DEFINI.AspSplineMode = 0 And iPow = 1 Then
                    g.DrawLine(Pens.Red, ix, iy, xi, yi)
                ElseIf DEFINI.AspSplineMode = 0 And iPow = 2 Then
                    g.DrawLine(Pens.DarkGreen, ix, iy, xi, yi)
                Else
                    g.DrawLine(Pens.Blue, ix, iy, xi, yi)
                End If
                x0 = xm
                y0 = ym
            End If

            ' Unlike the upper loop, min/max are updated for every sample, continuing from the
            ' upper section's values. The final ymin1/ymax1 therefore cover both cross sections.
            If dblDataSet2(iSPcoef) < ymin1 Then
                ymin1 = dblDataSet2(iSPcoef)
            End If
            If ymax1 < dblDataSet2(iSPcoef) Then
                ymax1 = dblDataSet2(iSPcoef)
            End If

        Next

        ' Curve extremes are shown only in the plain data modes. They use rows 3 and 4, which the
        ' OPD P-V and RMS rows occupy only in option 2, so the two never overlap.
        If ComAnalysis.AspgControlOption <> 2 And ComAnalysis.AspgControlOption <> 4 Then


            If DEFINI.AspSplineMode = 0 Then
                strText = VB6.Format(ymax1, "0.000E+00")
                strText = VB6.Format(strText, "@@@@@@@@@")
                strText = "関数最大値=" & strText
                FontSize = g.MeasureString(strText, fnt)
                ws = FontSize.Width
                hs = FontSize.Height
                wf = AspP.Width - ws - hs
                ' Function extremes are coloured to match the curve for flags 1 and 2. For any
                ' other flag value nothing is drawn.
                hf = hs * 0.1 + hs * 3
                If iPow = 1 Then
                    g.DrawString(strText, fnt, Brushes.Red, wf, hf)
                ElseIf iPow = 2 Then
                    g.DrawString(strText, fnt, Brushes.Green, wf, hf)
                End If
                strText = VB6.Format(ymin1, "0.000E+00")
                strText = VB6.Format(strText, "@@@@@@@@@")
                strText = "関数最小値=" & strText
                FontSize = g.MeasureString(strText, fnt)
                ws = FontSize.Width
                hs = FontSize.Height
                wf = AspP.Width - ws - hs
                hf = hs * 0.1 + hs * 4
                If iPow = 1 Then
                    g.DrawString(strText, fnt, Brushes.Red, wf, hf)
                ElseIf iPow = 2 Then
                    g.DrawString(strText, fnt, Brushes.Green, wf, hf)
                End If
            End If
            ' Spline extremes are always drawn in blue, matching the spline curves.
            If DEFINI.AspSplineMode = 1 Then
                strText = VB6.Format(ymax1, "0.000E+00")
                strText = VB6.Format(strText, "@@@@@@@@@")
                strText = "補間最大値=" & strText
                FontSize = g.MeasureString(strText, fnt)
                ws = FontSize.Width
                hs = FontSize.Height
                wf = AspP.Width - ws - hs
                hf = hs * 0.1 + hs * 3
                g.DrawString(strText, fnt, Brushes.Blue, wf, hf)
                strText = VB6.Format(ymin1, "0.000E+00")
                strText = VB6.Format(strText, "@@@@@@@@@")
                strText = "補間最小値=" & strText
                FontSize = g.MeasureString(strText, fnt)
                ws = FontSize.Width
                hs = FontSize.Height
                wf = AspP.Width - ws - hs
                hf = hs * 0.1 + hs * 4
                g.DrawString(strText, fnt, Brushes.Blue, wf, hf)
            End If
        End If

        ' For each of The case of AspSplineMode=0:Normal function =1:Interpolation surface=2:Spline

        ' ソフトウェアFrameバッファにある画像を表示
        g.Dispose()
        ' The Graphics, font, brush and dashed pen are all released here, after the last drawing
        ' call that uses them.
        fnt.Dispose()
        sb.Dispose()
        myPen_black.Dispose()

        ' Invalidateは，"無効にする"という意味
        ' 呼ぶことで再描画が行われる
        AspP.Invalidate()
        '---------------------------------------For Aspheric Surface End----------------

    End Sub

End Class
