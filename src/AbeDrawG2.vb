' Draws four aberration charts side by side on the form's client area, using a fresh Graphics from
' CreateGraphics: longitudinal spherical aberration, field sag with T and S curves, percent
' distortion, and lateral color. Each chart has a Plot…base method, which fixes the axis origin
' and scales in shared DEFINI fields, and a Plot…data method, which marks the valid points, packs
' them into Xpltemp and Ypltemp and passes the count to AkimaPlot2. The eight calls must run in
' the order used by Load, Resize and Paint. PlotLAYbase clears the surface and resets the origin,
' each later base moves DEFINI.as_xzero a quarter of the client width right, and PlotDISTbase
' reuses the plot size PlotASTbase left. The form can also copy its client area to the clipboard
' and a PNG file, open the scale dialog, and on closing record its offset from the MIVIRO window.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility

'------------------------------------------------------------------------------
Friend Class AbeDrawG2
    Inherits System.Windows.Forms.Form

    Const SRCCOPY As Integer = &HCC0020 '//// copy source image to destination rectangle
    ' BitBlt のインターフェースは ↓ の通り
    Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean

    ''' <summary>
    ''' Plot size in pixels, shared by the base methods: 17.5% of the client width (a quarter, times
    ''' 0.7) and 60% of its height. PlotLAYbase, PlotASTbase and PlotCOLbase set it; PlotDISTbase
    ''' only reads the values PlotASTbase left.
    ''' </summary>
    Private Pic_width, Pic_height As Double
#Region "screen capture functions"
    '====
    'コントロールのスクリーンイメージを取得する関数
    '----
    Public Function CaptureControl(ByVal ctrl As System.Windows.Forms.Control) As Bitmap
        ' Copies the control's on-screen client pixels, so anything covering that area at call
        ' time also lands in the bitmap; the caller owns the returned bitmap and must dispose it.
        With ctrl
            '描画先とするイメージを作成する
            Dim myGrp As Graphics = .CreateGraphics
            ' The bitmap matches the client rectangle and is made compatible with the control's
            ' Graphics, so the blit from (0,0) fills it exactly.
            Dim myBmp As New Bitmap(.ClientRectangle.Width, .ClientRectangle.Height, myGrp)
            '描画元(スクリーン)と描画先(Bitmap)のデバイスコンテキストを取得
            Dim g As Graphics = Graphics.FromImage(myBmp)
            'BitBltを使って、描画元から描画先へ転送
            Dim srcDC As IntPtr = myGrp.GetHdc()
            Dim destDC As IntPtr = g.GetHdc()
            ' The Boolean result of BitBlt is not checked, so a failed copy still returns the
            ' bitmap.
            Call BitBlt(destDC, 0, 0, myBmp.Width, myBmp.Height, srcDC, 0, 0, SRCCOPY)
            'デバイスコンテキストを解放
            myGrp.ReleaseHdc(srcDC)
            ' Each HDC is released before its Graphics is disposed, because GDI+ cannot use a
            ' Graphics while its HDC is held.
            g.ReleaseHdc(destDC)

            g.Dispose()
            myGrp.Dispose()
            'イメージを返す
            Return myBmp
        End With
    End Function
#End Region
    ''' <summary>
    ''' Draws the lateral color axes in the fourth quarter. It must follow PlotDISTbase, because it
    ''' adds a quarter of the client width to the origin that method left.
    ''' </summary>
    Private Sub PlotCOLbase()

        Dim S1x As Single
        Dim S1y As Single
        Dim S2x As Single
        Dim S2y As Single
        Dim text_ratio As Single
        Dim xi, yi As Single
        Dim text_width, text_height, ytop, ybottom, xleft, xright As Double
        Dim Annot As String
        Dim spacing As Double
        Dim ispacing As Short
        Dim istep, i, tcy As Short

        Dim g As Graphics = Me.CreateGraphics
        Dim font1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)

        'Black Pen and Brush
        Dim cbbrush As New SolidBrush(Color.Black)
        Dim NeedSize As New SizeF

        tcy = 0

        ' With an 800 x 500 client area this gives a 140 x 300 pixel plot.
        Pic_width = Me.ClientRectangle.Width * 0.25 * 0.7
        Pic_height = Me.ClientRectangle.Height * 0.6

        ' Moves the origin a quarter width right of the distortion chart; with a width of 800 the
        ' four chart centres fall at 90, 290, 490 and 690.
        DEFINI.as_xzero = Me.ClientRectangle.Width * 0.25 + DEFINI.as_xzero
        ' The baseline sits 24 px below 80% of the height, e.g. 424 for a height of 500; a Y value
        ' of 1 reaches 300 px above it.
        DEFINI.as_yzero = Me.ClientRectangle.Height * 0.8 + 12 * 2
        DEFINI.as_ydmin = 0
        DEFINI.as_ydmax = 1

        ' Unlike the other charts, any non-positive COLscaleV, not only zero, triggers the
        ' automatic range below.
        If COLscaleV > 0 Then GoTo Skip1

        If COLscaleV <= 0 Then
            DEFINI.as_xdmin = 0
            DEFINI.as_xdmax = 0
            'Make Y max
            For i = 2 To DEFINI.Nwave
                'Find XDMAX
                For istep = 1 To PLObjNbr
                    ' Only entries with chief-ray error code 0 count, and wave 1 is skipped as in
                    ' PlotCOLdata. Min and max start at 0, so the range always includes zero;
                    ' because min ≤ 0 ≤ max, the ElseIf never misses a value.
                    If PLChiefErCode(istep) = 0 Then
                        If PLColor(i, istep) < DEFINI.as_xdmin Then
                            DEFINI.as_xdmin = PLColor(i, istep)
                        ElseIf PLColor(i, istep) > DEFINI.as_xdmax Then
                            DEFINI.as_xdmax = PLColor(i, istep)
                        End If
                    End If
                Next istep
            Next i

            ' Normalize K=1 symmetric
            If Math.Abs(DEFINI.as_xdmin) >= Math.Abs(DEFINI.as_xdmax) Then
                ' The range becomes symmetric about the larger magnitude; e.g. min -0.03 and max
                ' 0.02 give -0.03 to 0.03.
                DEFINI.as_xdmax = Math.Abs(DEFINI.as_xdmin)
                DEFINI.as_xdmin = -Math.Abs(DEFINI.as_xdmin)
            Else
                DEFINI.as_xdmax = Math.Abs(DEFINI.as_xdmax)
                DEFINI.as_xdmin = -Math.Abs(DEFINI.as_xdmax)
            End If
            ' Storing the result lets later repaints reuse it instead of rescanning.
            COLscaleV = DEFINI.as_xdmax
        End If
Skip1:
        ' The 1e-5 floor keeps the division below finite when every value is 0.
        If Math.Abs(COLscaleV) < 0.00001 Then COLscaleV = 0.00001
        ' Maps ±COLscaleV to half the plot width either side of the origin; e.g. a 140 px plot
        ' with scale 0.03 gives about 2333 px per unit.
        DEFINI.as_xsca = Pic_width * 0.5 / COLscaleV
        ' Y data span 0 to 1, so as_ysca equals Pic_height.
        DEFINI.as_ysca = Pic_height / (DEFINI.as_ydmax - DEFINI.as_ydmin)

        ' ytop is the baseline at as_yzero; ybottom lies Pic_height above it on screen, because
        ' screen Y grows downward.
        ytop = DEFINI.as_yzero
        ybottom = DEFINI.as_yzero - Pic_height
        xleft = DEFINI.as_xzero - Pic_width * 0.5
        xright = DEFINI.as_xzero + Pic_width * 0.5

        'lower case for V bar
        S1x = DEFINI.as_xzero
        S1y = ytop
        S2x = DEFINI.as_xzero
        S2y = ybottom
        g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        ' The step is negative, so the ten ticks climb from the baseline up to ybottom, 10% of the
        ' height apart, each spanning 10% of the plot width.
        text_ratio = (ybottom - ytop) / 10
        xi = (xright - xleft) * 0.05
        S1x = DEFINI.as_xzero - xi
        S2x = DEFINI.as_xzero + xi
        For istep = 1 To 10
            S1y = ytop + text_ratio * istep
            S2y = S1y
            g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        Next istep

        'axis of ordinates 「X 軸」の水平線の描画
        S1x = xleft
        S1y = DEFINI.as_yzero
        S2x = xright
        S2y = DEFINI.as_yzero
        g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)

        ' text (LATERAL COLOR) 
        If ComAnalysis.Language = "ENG" Then
            Annot = "Lateral Color"
        Else
            Annot = "倍率色収差"
        End If
        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        xi = DEFINI.as_xzero - text_width * 0.5
        ' The title sits 2.3 text heights above the plot top and the field label 1.3 heights above
        ' it, both centred on the origin.
        yi = ybottom - text_height * 2.3
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        ' text (Field 1.000)
        If ComAnalysis.Language = "ENG" Then
            Annot = "Field 1.000"
        Else
            Annot = "物体高比 1.000"
        End If
        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        xi = DEFINI.as_xzero - text_width * 0.5
        yi = ybottom - text_height * 1.3
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        ' Three fixed decimals unless the magnitude is above 100 or below 0.01; e.g. 0.005 prints
        ' as 5.000E-03, 0.25 as 0.250, and 0 as 0.000E+00.
        Annot = VB6.Format(COLscaleV, "0.000")
        If (Math.Abs(COLscaleV) > 100 Or Math.Abs(COLscaleV) < 0.01) Then Annot = VB6.Format(COLscaleV, "0.000E+00")
        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        ' This chart moves its right-hand scale label further left (0.8 of its width) than the
        ' other charts do (0.5).
        xi = xright - text_width * 0.8
        yi = ytop + text_height * 0.3
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        ' Five ticks run inward from each end at 10% steps (0, 10, 20, 30 and 40% of the width);
        ' their length comes from the scale label's text height.
        spacing = Pic_width * 0.1
        For ispacing = 1 To 5
            S1x = xright - spacing * (ispacing - 1)
            S1y = ytop + text_height * 0.3
            S2x = xright - spacing * (ispacing - 1)
            S2y = ytop - text_height * 0.3
            g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        Next ispacing
        For ispacing = 1 To 5
            S1x = xleft + spacing * (ispacing - 1)
            S1y = ytop + text_height * 0.3
            S2x = xleft + spacing * (ispacing - 1)
            S2y = ytop - text_height * 0.3
            g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        Next ispacing
        g.Dispose() : font1.Dispose() : cbbrush.Dispose()
    End Sub
    ''' <summary>
    ''' Marks each valid lateral color value for waves 2 onward with its wave number and passes each
    ''' wave's points to AkimaPlot2; it relies on the origin and scales left by PlotCOLbase.
    ''' </summary>
    Private Sub PlotCOLdata()


        Dim GAO, GAx As Double
        Dim GAy As String
        Dim iwave As Short
        Dim i, ir, icfail As Short
        Dim ix, iy, text_width, text_height As Double
        Dim g As Graphics = Me.CreateGraphics
        Dim font1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        'Black Pen and Brush
        Dim cbbrush As New SolidBrush(Color.Black)
        Dim NeedSize As New SizeF
        Dim ixp, iyp As Single

        For iwave = 2 To DEFINI.Nwave

            icfail = 0
            For i = 1 To PLObjNbr

                ' Walks entries from last to first, so Xpltemp and Ypltemp hold the valid points
                ' in reverse index order, packed from index 1 with invalid entries left out.
                ir = PLObjNbr + 1 - i
                If PLChiefErCode(ir) = 0 Then
                    icfail = icfail + 1
                    Xpltemp(icfail) = PLColor(iwave, ir)
                    Ypltemp(icfail) = PLObjY(ir)

                    ' Screen X comes from the signed value around the origin; screen Y rises as
                    ' PLObjY grows toward 1.
                    GAO = DEFINI.as_xzero + PLColor(iwave, ir) * DEFINI.as_xsca
                    GAx = DEFINI.as_yzero - PLObjY(ir) * DEFINI.as_ysca

                    ' The wave index as text, e.g. 3 gives "3"; below, the marker is centred on
                    ' the point.
                    GAy = VB6.Format(VB6.Format(iwave, "#"), "@")
                    NeedSize = g.MeasureString(GAy, font1)

                    text_width = NeedSize.Width
                    text_height = NeedSize.Height

                    ix = GAO - text_width * 0.5
                    iy = GAx - text_height * 0.5

                    ixp = CSng(ix)
                    iyp = CSng(iy)

                    If iwave = 1 Then g.DrawString(GAy, font1, Brushes.DarkGreen, ixp, iyp)

                    ' One colour per wave index; waves above 5 get no marker but are still
                    ' gathered for the curve.
                    If iwave = 2 Then g.DrawString(GAy, font1, Brushes.Blue, ixp, iyp)
                    If iwave = 3 Then g.DrawString(GAy, font1, Brushes.Red, ixp, iyp)


                    If iwave = 4 Then g.DrawString(GAy, font1, Brushes.Cyan, ixp, iyp)
                    If iwave = 5 Then g.DrawString(GAy, font1, Brushes.Magenta, ixp, iyp)

                End If

            Next i
            ' Fewer than three valid points skips AkimaPlot2 for this wave. The next wave refills
            ' Xpltemp from index 1, so the call must come before that pass.
            If icfail < 3 Then GoTo SkipPlotCOL
            AkimaPlot2(iwave, Me, 1, icfail)
SkipPlotCOL:
        Next iwave
        g.Dispose() : font1.Dispose() : cbbrush.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the distortion axes in the third quarter; the automatic scale scans PLObjNbr entries
    ''' of PLDist.
    ''' </summary>
    Private Sub PlotDISTbase()

        Dim S1x As Single
        Dim S1y As Single
        Dim S2x As Single
        Dim S2y As Single
        Dim text_ratio As Single
        Dim xi, yi As Single
        Dim text_width, text_height, ytop, ybottom, xleft, xright As Double
        Dim Annot As String
        Dim spacing As Double
        Dim ispacing As Short
        Dim istep As Short

        Dim g As Graphics = Me.CreateGraphics
        Dim font1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)

        'Black Pen and Brush
        Dim cbbrush As New SolidBrush(Color.Black)
        Dim NeedSize As New SizeF

        Dim asxi As Short
        asxi = 0

        ' Moves the origin a quarter width right of the field sag chart. Pic_width and Pic_height
        ' are not recomputed here, so PlotASTbase must run first.
        DEFINI.as_xzero = Me.ClientRectangle.Width * 0.25 + DEFINI.as_xzero
        DEFINI.as_yzero = Me.ClientRectangle.Height * 0.8 + 12 * 2
        DEFINI.as_ydmin = 0
        DEFINI.as_ydmax = 1
        'MAX AND MIN for Y axis
        If DISscaleV = 0 Then
            ' The automatic range runs only when DISscaleV is exactly 0; any other value, negative
            ' included, is used as set.
            DEFINI.as_xdmin = 0
            DEFINI.as_xdmax = 0
            'Make Y max
            For istep = 1 To PLObjNbr
                If PLChiefErCode(istep) = 0 Then
                    If PLDist(istep) < DEFINI.as_xdmin Then
                        DEFINI.as_xdmin = PLDist(istep)
                    ElseIf PLDist(istep) > DEFINI.as_xdmax Then
                        DEFINI.as_xdmax = PLDist(istep)
                    End If
                End If
            Next istep

            ' Normalize K=1 symmetric
            If Math.Abs(DEFINI.as_xdmin) >= Math.Abs(DEFINI.as_xdmax) Then
                DEFINI.as_xdmax = Math.Abs(DEFINI.as_xdmin)
                DEFINI.as_xdmin = -Math.Abs(DEFINI.as_xdmin)
            Else
                DEFINI.as_xdmax = Math.Abs(DEFINI.as_xdmax)
                DEFINI.as_xdmin = -Math.Abs(DEFINI.as_xdmax)
            End If
            ' Stored so later repaints skip the scan.
            DISscaleV = DEFINI.as_xdmax
        End If

        ' Floor avoids division by zero when every distortion value is 0.
        If Math.Abs(DISscaleV) < 0.00001 Then DISscaleV = 0.00001
        DEFINI.as_xsca = Pic_width * 0.5 / DISscaleV
        DEFINI.as_ysca = Pic_height / (DEFINI.as_ydmax - DEFINI.as_ydmin)

        ytop = DEFINI.as_yzero
        ybottom = DEFINI.as_yzero - Pic_height
        xleft = DEFINI.as_xzero - Pic_width * 0.5
        xright = DEFINI.as_xzero + Pic_width * 0.5

        'lower case for V bar
        S1x = DEFINI.as_xzero
        S1y = ytop
        S2x = DEFINI.as_xzero
        S2y = ybottom
        g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        text_ratio = (ybottom - ytop) / 10
        xi = (xright - xleft) * 0.05
        S1x = DEFINI.as_xzero - xi
        S2x = DEFINI.as_xzero + xi
        For istep = 1 To 10
            S1y = ytop + text_ratio * istep
            S2y = S1y
            g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        Next istep

        'axis of ordinates 「X 軸」の水平線の描画
        S1x = xleft
        S1y = DEFINI.as_yzero
        S2x = xright
        S2y = DEFINI.as_yzero
        g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)

        ' text (% Dist)
        If ComAnalysis.Language = "ENG" Then
            Annot = "%Dist"
        Else
            Annot = "%歪曲収差"
        End If
        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        xi = DEFINI.as_xzero - text_width * 0.5
        yi = ybottom - text_height * 2.3
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        ' text (Field 1.000)
        If ComAnalysis.Language = "ENG" Then
            Annot = "Field 1.000"
        Else
            Annot = "物体高比 1.000"
        End If
        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        xi = DEFINI.as_xzero - text_width * 0.5
        yi = ybottom - text_height * 1.3
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        Annot = VB6.Format(DISscaleV, "0.000")
        If (Math.Abs(DISscaleV) > 100 Or Math.Abs(DISscaleV) < 0.01) Then Annot = VB6.Format(DISscaleV, "0.000E+00")
        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        ' The scale label is centred on the right end of the axis.
        xi = xright - text_width * 0.5
        yi = ytop + text_height * 0.3
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        spacing = Pic_width * 0.1
        For ispacing = 1 To 5
            S1x = xright - spacing * (ispacing - 1)
            S1y = ytop + text_height * 0.3
            S2x = xright - spacing * (ispacing - 1)
            S2y = ytop - text_height * 0.3
            g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        Next ispacing
        For ispacing = 1 To 5
            S1x = xleft + spacing * (ispacing - 1)
            S1y = ytop + text_height * 0.3
            S2x = xleft + spacing * (ispacing - 1)
            S2y = ytop - text_height * 0.3
            g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        Next ispacing
        g.Dispose() : font1.Dispose() : cbbrush.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the field sag axes in the second quarter. The automatic range covers both PLAstY and
    ''' PLAstX, so the T and S curves share one scale.
    ''' </summary>
    Private Sub PlotASTbase()

        Dim S1x As Single
        Dim S1y As Single
        Dim S2x As Single
        Dim S2y As Single
        Dim text_ratio As Single
        Dim xi, yi As Single
        Dim text_width, text_height, ytop, ybottom, xleft, xright As Double
        Dim Annot As String
        Dim spacing As Double
        Dim ispacing As Short
        Dim istep As Short

        Dim g As Graphics = Me.CreateGraphics
        Dim font1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)

        'Black Pen and Brush
        Dim cbbrush As New SolidBrush(Color.Black)
        Dim NeedSize As New SizeF

        Dim asxi As Short
        asxi = 0

        ' Sets the plot size that PlotDISTbase reuses.
        Pic_width = Me.ClientRectangle.Width * 0.25 * 0.7
        Pic_height = Me.ClientRectangle.Height * 0.6

        ' Moves the origin a quarter width right of the spherical aberration chart, e.g. from 90
        ' to 290 for a width of 800.
        DEFINI.as_xzero = Me.ClientRectangle.Width * 0.25 + DEFINI.as_xzero
        DEFINI.as_yzero = Me.ClientRectangle.Height * 0.8 + 12 * 2
        DEFINI.as_ydmin = 0
        DEFINI.as_ydmax = 1
        'MAX AND MIN for Y axis
        If ASTscaleV = 0 Then
            DEFINI.as_xdmin = 0
            DEFINI.as_xdmax = 0
            'Make Y max
            For istep = 1 To PLObjNbr
                If PLChiefErCode(istep) = 0 Then
                    If PLAstY(istep) < DEFINI.as_xdmin Then
                        DEFINI.as_xdmin = PLAstY(istep)
                    ElseIf PLAstY(istep) > DEFINI.as_xdmax Then
                        DEFINI.as_xdmax = PLAstY(istep)
                    End If
                End If
                ' The sagittal values update the same min and max, so the symmetric range fits
                ' whichever curve swings wider; e.g. T up to 0.04 and S down to -0.06 give ±0.06.
                If PLChiefErCode(istep) = 0 Then
                    If PLAstX(istep) < DEFINI.as_xdmin Then
                        DEFINI.as_xdmin = PLAstX(istep)
                    ElseIf PLAstX(istep) > DEFINI.as_xdmax Then
                        DEFINI.as_xdmax = PLAstX(istep)
                    End If
                End If
            Next istep

            ' Normalize K=1 symmetric
            If Math.Abs(DEFINI.as_xdmin) >= Math.Abs(DEFINI.as_xdmax) Then
                DEFINI.as_xdmax = Math.Abs(DEFINI.as_xdmin)
                DEFINI.as_xdmin = -Math.Abs(DEFINI.as_xdmin)
            Else
                DEFINI.as_xdmax = Math.Abs(DEFINI.as_xdmax)
                DEFINI.as_xdmin = -Math.Abs(DEFINI.as_xdmax)
            End If
            ' Kept for later repaints, which then skip the scan.
            ASTscaleV = DEFINI.as_xdmax

        End If
        If Math.Abs(ASTscaleV) < 0.00001 Then ASTscaleV = 0.00001
        DEFINI.as_xsca = Pic_width * 0.5 / ASTscaleV
        DEFINI.as_ysca = Pic_height / (DEFINI.as_ydmax - DEFINI.as_ydmin)

        ytop = DEFINI.as_yzero
        ybottom = DEFINI.as_yzero - Pic_height
        xleft = DEFINI.as_xzero - Pic_width * 0.5
        xright = DEFINI.as_xzero + Pic_width * 0.5

        'lower case for V bar
        S1x = DEFINI.as_xzero
        S1y = ytop
        S2x = DEFINI.as_xzero
        S2y = ybottom
        g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        text_ratio = (ybottom - ytop) / 10
        xi = (xright - xleft) * 0.05
        S1x = DEFINI.as_xzero - xi
        S2x = DEFINI.as_xzero + xi
        For istep = 1 To 10
            S1y = ytop + text_ratio * istep
            S2y = S1y
            g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        Next istep

        'axis of ordinates 「X 軸」の水平線の描画
        S1x = xleft
        S1y = DEFINI.as_yzero
        S2x = xright
        S2y = DEFINI.as_yzero
        g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)

        ' text (Field Sag)
        If ComAnalysis.Language = "ENG" Then
            Annot = "Field Sag"
        Else
            Annot = "非点収差"
        End If
        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        xi = DEFINI.as_xzero - text_width * 0.5
        yi = ybottom - text_height * 2.3
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        ' text (Field 1.000)
        If ComAnalysis.Language = "ENG" Then
            Annot = "Field 1.000"
        Else
            Annot = "物体高比 1.000"
        End If
        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        xi = DEFINI.as_xzero - text_width * 0.5
        yi = ybottom - text_height * 1.3
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        Annot = VB6.Format(ASTscaleV, "0.000")
        If (Math.Abs(ASTscaleV) > 100 Or Math.Abs(ASTscaleV) < 0.01) Then Annot = VB6.Format(ASTscaleV, "0.000E+00")
        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        xi = xright - text_width * 0.5
        yi = ytop + text_height * 0.3
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        spacing = Pic_width * 0.1
        For ispacing = 1 To 5
            S1x = xright - spacing * (ispacing - 1)
            S1y = ytop + text_height * 0.3
            S2x = xright - spacing * (ispacing - 1)
            S2y = ytop - text_height * 0.3
            g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        Next ispacing
        For ispacing = 1 To 5
            S1x = xleft + spacing * (ispacing - 1)
            S1y = ytop + text_height * 0.3
            S2x = xleft + spacing * (ispacing - 1)
            S2y = ytop - text_height * 0.3
            g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        Next ispacing
        g.Dispose() : font1.Dispose() : cbbrush.Dispose()
    End Sub
    ''' <summary>
    ''' Marks each valid distortion value with a black x and passes the points to AkimaPlot2 with
    ''' index 1; PlotDISTbase must run first to set the origin and scales.
    ''' </summary>
    Private Sub PlotDISTdata()

        Dim GAO, GAx As Double
        Dim GAy As String
        Dim i, ir, icfail As Short
        Dim ix, iy, text_width, text_height As Double
        Dim g As Graphics = Me.CreateGraphics
        Dim font1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        'Black Pen and Brush
        Dim cbbrush As New SolidBrush(Color.Black)
        Dim NeedSize As New SizeF

        icfail = 0
        For i = 1 To PLObjNbr

            ' Reverse walk, so the packed buffers list points from the last valid entry down to
            ' the first.
            ir = PLObjNbr + 1 - i
            If PLChiefErCode(ir) = 0 Then
                icfail = icfail + 1
                Xpltemp(icfail) = PLDist(ir)
                Ypltemp(icfail) = PLObjY(ir)

                GAO = DEFINI.as_xzero + PLDist(ir) * DEFINI.as_xsca
                GAx = DEFINI.as_yzero - PLObjY(ir) * DEFINI.as_ysca

                GAy = "x"
                NeedSize = g.MeasureString(GAy, font1)

                text_width = NeedSize.Width
                text_height = NeedSize.Height

                ix = GAO - text_width * 0.5
                iy = GAx - text_height * 0.5

                g.DrawString(GAy, font1, Brushes.Black, ix, iy)

            End If

        Next i

        ' Fewer than three valid points draws markers only.
        If icfail < 3 Then GoTo SkipPlotDIST
        AkimaPlot2(1, Me, 1, icfail)
SkipPlotDIST:
        g.Dispose() : font1.Dispose() : cbbrush.Dispose()
    End Sub
    ''' <summary>
    ''' Draws two series on the field sag axes: PLAstY marked T in dark green and PLAstX marked S in
    ''' magenta. Each is packed into Xpltemp and Ypltemp and passed to AkimaPlot2 with 1 or 5, the
    ''' indices whose markers use those same colours in PlotLAYdata.
    ''' </summary>
    Private Sub PlotASTdata()

        Dim GAO, GAx As Double
        Dim GAy As String
        Dim i, ir, icfail As Short
        Dim ix, iy, text_width, text_height As Double
        Dim g As Graphics = Me.CreateGraphics
        Dim font1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        'Black Pen and Brush
        Dim cbbrush As New SolidBrush(Color.Black)
        Dim NeedSize As New SizeF

        icfail = 0
        For i = 1 To PLObjNbr

            ' Reverse walk over the entries, keeping only those with chief-ray error code 0.
            ir = PLObjNbr + 1 - i
            If PLChiefErCode(ir) = 0 Then
                icfail = icfail + 1
                Xpltemp(icfail) = PLAstY(ir)
                Ypltemp(icfail) = PLObjY(ir)

                GAO = DEFINI.as_xzero + PLAstY(ir) * DEFINI.as_xsca
                GAx = DEFINI.as_yzero - PLObjY(ir) * DEFINI.as_ysca

                GAy = "T"
                NeedSize = g.MeasureString(GAy, font1)

                text_width = NeedSize.Width
                text_height = NeedSize.Height

                ix = GAO - text_width * 0.5
                iy = GAx - text_height * 0.5

                g.DrawString(GAy, font1, Brushes.DarkGreen, ix, iy)

            End If

        Next i

        ' Fewer than three valid T points skips only the T curve; the S pass still runs.
        If icfail < 3 Then GoTo SkipPlotASTX
        AkimaPlot2(1, Me, 1, icfail)
SkipPlotASTX:
        ' The counter and buffers restart for the second series and overwrite the first, which
        ' AkimaPlot2 has already received.
        icfail = 0
        For i = 1 To PLObjNbr

            ir = PLObjNbr + 1 - i
            If PLChiefErCode(ir) = 0 Then
                icfail = icfail + 1
                Xpltemp(icfail) = PLAstX(ir)
                Ypltemp(icfail) = PLObjY(ir)

                GAO = DEFINI.as_xzero + PLAstX(ir) * DEFINI.as_xsca
                GAx = DEFINI.as_yzero - PLObjY(ir) * DEFINI.as_ysca

                GAy = "S"
                NeedSize = g.MeasureString(GAy, font1)

                text_width = NeedSize.Width
                text_height = NeedSize.Height

                ix = GAO - text_width * 0.5
                iy = GAx - text_height * 0.5

                g.DrawString(GAy, font1, Brushes.Magenta, ix, iy)

            End If

        Next i

        If icfail < 3 Then GoTo SkipPlotASTS
        AkimaPlot2(5, Me, 1, icfail)
SkipPlotASTS:
        g.Dispose() : font1.Dispose() : cbbrush.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the first chart and the page text. It clears the surface to white, so it must run
    ''' before every other plot method, and it resets the origin that the later base methods move
    ''' right.
    ''' </summary>
    Private Sub PlotLAYbase()

        Dim S1x As Single
        Dim S1y As Single
        Dim S2x As Single
        Dim S2y As Single
        Dim text_ratio As Single
        Dim xi, yi As Single
        Dim text_width, text_height, ytop, ybottom, xleft, xright As Double
        Dim wdf, wsa, wsd As Double
        Dim Annot As String
        Dim Annot2 As String
        Dim spacing As Double
        Dim ispacing As Short
        Dim istep, i, tr, Nwave As Short

        Dim g As Graphics = Me.CreateGraphics
        Dim font1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)

        'Black Pen and Brush
        Dim cbbrush As New SolidBrush(Color.Black)
        Dim NeedSize As New SizeF


        i = 0
        tr = 0
        DEFINI.as_xzero = 0
        DEFINI.as_yzero = 0
        g.Clear(Color.White)

        Pic_width = Me.ClientRectangle.Width * 0.25 * 0.7
        Pic_height = Me.ClientRectangle.Height * 0.6

        ' Origin = 2.5% of the width plus half the plot width, e.g. 20 + 70 = 90 for a width of
        ' 800, which places the plot from 20 to 160.
        DEFINI.as_xzero = Me.ClientRectangle.Width * 0.25 * 0.1 + Pic_width * 0.5

        DEFINI.as_yzero = Me.ClientRectangle.Height * 0.8 + 12 * 2
        DEFINI.as_ydmin = 0
        DEFINI.as_ydmax = 1

        ' The automatic range runs only when SAscaleV is 0. It scans every wave, wave 1 included,
        ' over PLAxRayNbr rays, skipping any ray whose PLFanYErCode for that wave is nonzero.
        If SAscaleV = 0 Then
            DEFINI.as_xdmin = 0
            DEFINI.as_xdmax = 0
            Nwave = DEFINI.Nwave
            'Make Y max
            For i = 1 To Nwave
                'Find XDMAX
                For istep = 1 To PLAxRayNbr
                    If PLFanYErCode(i, istep) = 0 Then
                        If PLFanLAY(i, istep) < DEFINI.as_xdmin Then
                            DEFINI.as_xdmin = PLFanLAY(i, istep)
                        ElseIf PLFanLAY(i, istep) > DEFINI.as_xdmax Then
                            DEFINI.as_xdmax = PLFanLAY(i, istep)
                        End If
                    End If
                Next istep
            Next i

            ' Normalize K=1 symmetric
            If Math.Abs(DEFINI.as_xdmin) >= Math.Abs(DEFINI.as_xdmax) Then
                DEFINI.as_xdmax = Math.Abs(DEFINI.as_xdmin)
                DEFINI.as_xdmin = -Math.Abs(DEFINI.as_xdmin)
            Else
                DEFINI.as_xdmax = Math.Abs(DEFINI.as_xdmax)
                DEFINI.as_xdmin = -Math.Abs(DEFINI.as_xdmax)
            End If
            ' Stored so later repaints keep the same scale.
            SAscaleV = DEFINI.as_xdmax
        End If

        If Math.Abs(SAscaleV) < 0.00001 Then SAscaleV = 0.00001
        DEFINI.as_xsca = Pic_width * 0.5 / SAscaleV

        DEFINI.as_ysca = Pic_height / (DEFINI.as_ydmax - DEFINI.as_ydmin)
        g.Clear(Color.White)

        ytop = DEFINI.as_yzero
        ybottom = DEFINI.as_yzero - Pic_height
        xleft = DEFINI.as_xzero - Pic_width * 0.5
        xright = DEFINI.as_xzero + Pic_width * 0.5

        g.Clear(Color.White)
        ' At most 60 characters of the header, drawn at the top left, 24 px plus half a text
        ' height down.
        Annot = Mid$(DEFINI.LensHeadder, 1, 60)
        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        xi = text_height * 0.5
        yi = text_height * 0.5 + 12 * 2
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        ' The image position text appears only when one of these two flags is 1; otherwise the
        ' line starts empty and holds only the focus shift.
        If ComAnalysis.DevelopMode = 1 Or ComAnalysis.DispBfPos = 1 Then

            If ComAnalysis.Language = "ENG" Then
                Annot = "Image Position: "
            Else
                Annot = "基準像面位置："
            End If
            ' When Th(Msurf) is negative, no + or spaces are inserted, because its formatted minus
            ' sign reads as the operator; e.g. Msurf 5 with 10.000 and -0.250 gives
            ' TH(4)+TH(5)=10.000-0.250.
            If DEFINI.Th(DEFINI.Msurf) >= 0 Then Annot = Annot & "TH(" & (DEFINI.Msurf - 1) & ")+TH(" & DEFINI.Msurf & ") = " & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & "+" & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000") Else Annot = Annot & "TH(" & (DEFINI.Msurf - 1) & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000")

        Else
            Annot = ""

        End If

        wdf = DefocusZ
        Annot2 = VB6.Format(wdf, "0.000")
        ' Same fixed-or-exponent formatting as the scale labels.
        If (Math.Abs(wdf) > 100 Or Math.Abs(wdf) < 0.01) Then Annot2 = VB6.Format(wdf, "0.000E+00")
        If ComAnalysis.Language = "ENG" Then
            Annot = Annot & "    " & "Focus Shift= " & Annot2
        Else
            Annot = Annot & "  " & "デフォーカス量=" & Annot2
        End If

        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        xi = text_height * 0.5
        ' The second line sits 1.05 text heights below the header.
        yi = yi + text_height * 1.05
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        ' sys apt
        If SysApertureSpec = 1 Then
            '入射ビーム
            wsa = SAY1
            ' Each aperture case formats its own value the same way and adds a language-specific
            ' caption.
            Annot = VB6.Format(wsa, "0.000")
            If (Math.Abs(wsa) > 100 Or Math.Abs(wsa) < 0.01) Then Annot = VB6.Format(wsa, "0.000E+00")
            If ComAnalysis.Language = "ENG" Then
                Annot = "Ent Beam Rad " & Annot
            Else
                Annot = "入射光束半径 " & Annot
            End If
        ElseIf SysApertureSpec = 2 Then
            '物体側開口数

            wsa = ObjNA
            Annot = VB6.Format(wsa, "0.000")
            If (Math.Abs(wsa) > 100 Or Math.Abs(wsa) < 0.01) Then Annot = VB6.Format(wsa, "0.000E+00")
            If ComAnalysis.Language = "ENG" Then
                Annot = "Obj N.A " & Annot
            Else
                Annot = "物体側N.A " & Annot
            End If
        ElseIf SysApertureSpec = 3 Then
            '像側開口数

            wsa = ImgNA
            Annot = VB6.Format(ImgNA, "0.000")
            If (Math.Abs(wsa) > 100 Or Math.Abs(wsa) < 0.01) Then Annot = VB6.Format(wsa, "0.000E+00")
            If ComAnalysis.Language = "ENG" Then
                Annot = "Image N.A " & Annot
            Else
                Annot = "像側N.A " & Annot
            End If
        ElseIf SysApertureSpec = 4 Then
            'FNO
            wsa = FNBY
            Annot = VB6.Format(wsa, "0.000")
            If (Math.Abs(wsa) > 100 Or Math.Abs(wsa) < 0.01) Then Annot = VB6.Format(wsa, "0.000E+00")

            ' The F-number label uses one text for both languages.
            Annot = "F＃ " & Annot
        End If

        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        xi = DEFINI.as_xzero - Pic_width * 0.5
        ' The aperture label aligns with the plot's left edge, 1.5 text heights above the client
        ' bottom.
        yi = Me.ClientRectangle.Height - text_height * 1.5
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        ' sys field
        If SysFieldSpec = 1 Then
            '視野（半画角）
            wsd = FANG
            Annot = VB6.Format(wsd, "0.000")
            If (Math.Abs(wsd) > 100 Or Math.Abs(wsd) < 0.01) Then Annot = VB6.Format(wsd, "0.000E+00")
            If ComAnalysis.Language = "ENG" Then
                Annot = "Semi Field Angle " & Annot & "deg"
            Else
                Annot = "視野（半画角）" & Annot & "°"
            End If
        ElseIf SysFieldSpec = 2 Then
            '視野（物体高）
            wsd = SCY0
            Annot = VB6.Format(wsd, "0.000")
            If (Math.Abs(wsd) > 100 Or Math.Abs(wsd) < 0.01) Then Annot = VB6.Format(wsd, "0.000E+00")
            If ComAnalysis.Language = "ENG" Then
                Annot = "Objct Height " & Annot
            Else
                Annot = "視野（物体高）" & Annot
            End If
        ElseIf SysFieldSpec = 3 Then
            '視野（像高）
            wsd = ImgHT
            Annot = VB6.Format(wsd, "0.000")
            If (Math.Abs(wsd) > 100 Or Math.Abs(wsd) < 0.01) Then Annot = VB6.Format(wsd, "0.000E+00")
            If ComAnalysis.Language = "ENG" Then
                Annot = "Gauss Img Height " & Annot
            Else
                Annot = "ガウス像高 " & Annot
            End If
        End If

        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        ' The field label is centred 3.4 plot widths right of the origin, e.g. 90 + 476 = 566 for
        ' a width of 800, and sits on the same bottom line.
        xi = DEFINI.as_xzero + Pic_width * 3.4 - text_width * 0.5
        yi = Me.ClientRectangle.Height - text_height * 1.5
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        'lower case for V bar
        S1x = DEFINI.as_xzero
        S1y = ytop
        S2x = DEFINI.as_xzero
        S2y = ybottom
        g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        text_ratio = (ybottom - ytop) / 10
        xi = (xright - xleft) * 0.05
        S1x = DEFINI.as_xzero - xi
        S2x = DEFINI.as_xzero + xi
        For istep = 1 To 10
            S1y = ytop + text_ratio * istep
            S2y = S1y
            g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        Next istep

        'axis of ordinates 「X 軸」の水平線の描画
        S1x = xleft
        S1y = DEFINI.as_yzero
        S2x = xright
        S2y = DEFINI.as_yzero
        g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)

        'make "longitudinal sphere aberration text"
        If ComAnalysis.Language = "ENG" Then
            Annot = "Londitudinal SA"
        Else
            Annot = "球面収差"
        End If
        NeedSize = g.MeasureString(Annot, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        xi = DEFINI.as_xzero - text_width * 0.5
        yi = ybottom - text_height * 2.3
        g.DrawString(Annot, font1, Brushes.Black, xi, yi)

        ' as_ydmax is always 1 here, so this label reads 1.000.
        wdf = DEFINI.as_ydmax
        Annot = VB6.Format(wdf, "0.000")
        If (Math.Abs(wdf) > 100 Or Math.Abs(wdf) < 0.01) Then Annot = VB6.Format(wdf, "0.000E+00")
        If ComAnalysis.Language = "ENG" Then
            Annot2 = "Aperture " & Annot
        Else
            Annot2 = "開口比 " & Annot
        End If
        NeedSize = g.MeasureString(Annot2, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        xi = DEFINI.as_xzero - text_width * 0.5
        yi = ybottom - text_height * 1.3
        g.DrawString(Annot2, font1, Brushes.Black, xi, yi)

        wdf = SAscaleV
        Annot2 = VB6.Format(wdf, "0.000")
        If (Math.Abs(wdf) > 100 Or Math.Abs(wdf) < 0.01) Then Annot2 = VB6.Format(wdf, "0.000E+00")

        NeedSize = g.MeasureString(Annot2, font1)
        text_width = NeedSize.Width
        text_height = NeedSize.Height

        ' The scale label is centred on the right end of the axis, just below the baseline.
        xi = xright - text_width * 0.5
        yi = ytop + text_height * 0.3
        g.DrawString(Annot2, font1, Brushes.Black, xi, yi)

        spacing = Pic_width * 0.1
        For ispacing = 1 To 5
            S1x = xright - spacing * (ispacing - 1)
            S1y = ytop + text_height * 0.3
            S2x = xright - spacing * (ispacing - 1)
            S2y = ytop - text_height * 0.3
            g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        Next ispacing
        For ispacing = 1 To 5
            S1x = xleft + spacing * (ispacing - 1)
            S1y = ytop + text_height * 0.3
            S2x = xleft + spacing * (ispacing - 1)
            S2y = ytop - text_height * 0.3
            g.DrawLine(Pens.Black, S1x, S1y, S2x, S2y)
        Next ispacing
        g.Dispose() : font1.Dispose() : cbbrush.Dispose()
    End Sub
    ''' <summary>
    ''' For each wavelength, marks the valid longitudinal values against PLAxialY with the wave
    ''' number in its colour and passes them to AkimaPlot2; unlike PlotCOLdata, it starts at wave 1.
    ''' </summary>
    Private Sub PlotLAYdata()

        Dim GAO, GAx As Double
        Dim GAy As String
        Dim iwave As Short
        Dim i, ir, icfail As Short
        Dim ix, iy, text_width, text_height As Double
        Dim g As Graphics = Me.CreateGraphics
        Dim font1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        'Black Pen and Brush
        Dim cbbrush As New SolidBrush(Color.Black)
        Dim NeedSize As New SizeF
        Dim ixp, iyp As Single

        For iwave = 1 To DEFINI.Nwave

            icfail = 0
            For i = 1 To PLAxRayNbr

                ' Reverse walk over the rays, packing only rays whose error code for this wave is
                ' 0.
                ir = PLAxRayNbr + 1 - i
                If PLFanYErCode(iwave, ir) = 0 Then
                    icfail = icfail + 1
                    Xpltemp(icfail) = PLFanLAY(iwave, ir)
                    Ypltemp(icfail) = PLAxialY(ir)

                    GAO = DEFINI.as_xzero + PLFanLAY(iwave, ir) * DEFINI.as_xsca
                    GAx = DEFINI.as_yzero - PLAxialY(ir) * DEFINI.as_ysca

                    GAy = VB6.Format(VB6.Format(iwave, "#"), "@")
                    NeedSize = g.MeasureString(GAy, font1)

                    text_width = NeedSize.Width
                    text_height = NeedSize.Height

                    ix = GAO - text_width * 0.5
                    iy = GAx - text_height * 0.5

                    ixp = CSng(ix)
                    iyp = CSng(iy)

                    If iwave = 1 Then g.DrawString(GAy, font1, Brushes.DarkGreen, ixp, iyp)

                    If iwave = 2 Then g.DrawString(GAy, font1, Brushes.Blue, ixp, iyp)
                    If iwave = 3 Then g.DrawString(GAy, font1, Brushes.Red, ixp, iyp)


                    If iwave = 4 Then g.DrawString(GAy, font1, Brushes.Cyan, ixp, iyp)
                    If iwave = 5 Then g.DrawString(GAy, font1, Brushes.Magenta, ixp, iyp)

                End If

            Next i
            ' A wave with fewer than three valid rays keeps its markers but gets no curve.
            If icfail < 3 Then GoTo SkipPlotLAY
            AkimaPlot2(iwave, Me, 1, icfail)
SkipPlotLAY:
        Next iwave
        g.Dispose() : font1.Dispose() : cbbrush.Dispose()
    End Sub

    ''' <summary>
    ''' Copies the current charts to the clipboard and saves them as LAY&amp;Field.png under
    ''' DEFINI.SavePath, replacing any earlier file of that name. A TrialFlag of 1 shows a message
    ''' and stops before anything is touched.
    ''' </summary>
    Public Sub CopyGraph_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CopyGraph.Click
        If DEFINI.TrialFlag = 1 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Not available for Unregistered uer.", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("未登録版ではコピーできません。", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
            Exit Sub
        End If

        'クリップボードの内容を消去する
        Clipboard.Clear()


        ' Hiding the menu and refreshing repaints the charts without it, so the screen capture
        ' shows the client area without the menu; the menu is shown again right after.
        MainMenu1.Visible = False
        Me.Refresh()
        '上記で作成したメソッドを呼び出してイメージを作成する
        Dim myBmp As Bitmap = CaptureControl(Me)
        Clipboard.SetImage(myBmp)
        MainMenu1.Visible = True

        Dim Fname As String
        Fname = DEFINI.SavePath & "\LAY&Field.png"
        ' The save comes after the clipboard call and before disposal; if it throws, the exception
        ' leaves the method and no message appears.
        myBmp.Save(Fname, System.Drawing.Imaging.ImageFormat.Png)

        myBmp.Dispose()
        If ComAnalysis.Language = "ENG" Then
            MsgBox("Copied to clipboard.", MsgBoxStyle.OkOnly, DEFINI.AppName)
        Else
            MsgBox("クリップボードに図をコピーしました", MsgBoxStyle.OkOnly, DEFINI.AppName)
        End If
    End Sub
    ''' <summary>
    ''' Sets AbeDrawG2Flag, localises the captions, limits the window to between 600x500 and
    ''' 1024x600, and draws the charts once in the required order.
    ''' </summary>
    Private Sub AbeDrawG2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        AbeDrawG2Flag = 1
        If ComAnalysis.Language = "ENG" Then
            Me.Text = "Field Analysys and Londitudinal Spherical Aberrations"
            MnuClose.Text = "Close"
            CopyGraph.Text = "Copy"
            GraphScale.Text = "Scale"
        Else
            Me.Text = "縦収差・主光線収差"
            MnuClose.Text = "閉じる"
            CopyGraph.Text = "コピー"
            GraphScale.Text = "表示スケール"
        End If
        Me.MinimumSize = New System.Drawing.Size(600, 500)
        Me.MaximumSize = New System.Drawing.Size(1024, 600)
        Me.MaximizeBox = False
        Me.MinimizeBox = False

        PlotLAYbase()
        PlotLAYdata()
        PlotASTbase()
        PlotASTdata()
        PlotDISTbase()
        PlotDISTdata()
        PlotCOLbase()
        PlotCOLdata()
        ' Focus starts on the scale command.
        GraphScale.Select()
        GraphScale.Enabled = True

        ' The MIVIRO window, and LensDrawG when LensDrawnFlag is 1, are disabled while this chart is
        ' open; TopMost keeps the chart above them.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
        Me.TopMost = True
    End Sub

    ''' <summary>
    ''' Redraws everything on each size change, because the layout derives from the client size and
    ''' drawings made through CreateGraphics are not kept.
    ''' </summary>
    Private Sub AbeDrawG2_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        PlotLAYbase()
        PlotLAYdata()
        PlotASTbase()
        PlotASTdata()
        PlotDISTbase()
        PlotDISTdata()
        PlotCOLbase()
        PlotCOLdata()
    End Sub
    Private Sub AbeDrawG2_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Me.WindowState = FormWindowState.Normal Then
            ' The position is saved as an offset from the MIVIRO window, and only when the window is
            ' neither minimised nor maximised. The checks test this window's absolute position:
            ' near the top or left screen edge, or past 85% of the primary screen, the offset
            ' falls back to 50 down and 30 right.
            OutGY = Me.Top - MIVIRO.Top : OutGX = Me.Left - MIVIRO.Left
            ' E.g. a top edge at 40 px stores 50 whatever MIVIRO's position; on a 1080-pixel-high
            ' primary screen the lower cutoff is 918.
            If Me.Top <= 50 Then OutGY = 50
            If Me.Top >= Screen.PrimaryScreen.Bounds.Height * 0.85 Then OutGY = 50
            If Me.Left <= 30 Then OutGX = 30
            If Me.Left >= Screen.PrimaryScreen.Bounds.Width * 0.85 Then OutGX = 30
        End If
        ' RayEval3 is made visible and focused whether or not the position was saved.
        RayEval3.Visible = True
        RayEval3.Focus()
    End Sub

    ''' <summary>
    ''' Opens AbeDrawOption 50 px down and right of this window, owned by it and kept on top, and
    ''' disables this form. The four globals are set first, so they are in place when the dialog
    ''' appears.
    ''' </summary>
    Public Sub GraphScale_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GraphScale.Click

        AbeDrawG1Flag = 0
        AbeDrawG2Flag = 1
        GraphReportFlag = 0
        GraphInterface = 0

        Me.Enabled = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        AbeDrawOption.Top = Me.Top + 50
        AbeDrawOption.Left = Me.Left + 50
        ' The dialog is shown modelessly, so this handler returns at once while this form stays
        ' disabled.
        AbeDrawOption.Show()

        AbeDrawOption.Owner = Me
        AbeDrawOption.TopMost = True

    End Sub

    ''' <summary>
    ''' Close raises FormClosed, which saves the offset and returns focus to RayEval3.
    ''' </summary>
    Public Sub MnuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same sequence as Load and Resize: PlotLAYbase clears first, and each base call precedes its
    ''' data call because the data methods read the origin and scales it leaves in DEFINI.
    ''' </summary>
    Private Sub AbeDrawG2_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        PlotLAYbase()
        PlotLAYdata()
        PlotASTbase()
        PlotASTdata()
        PlotDISTbase()
        PlotDISTdata()
        PlotCOLbase()
        PlotCOLdata()
    End Sub
End Class
