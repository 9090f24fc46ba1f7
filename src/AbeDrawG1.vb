' Draws aberration plots into the bitmap behind DrawP in one of two modes, chosen by
' MultiComaSpot: ray-intercept curves, or a grid of spot diagrams across seven defocus steps.
' Load, Activated and Resize each run a fixed sequence. For curves it is PlotDYbase, PlotDYdata,
' PlotDXbase, PlotDXdata; for spots it is MultiSPDbase, then MultiSPDdata. Each base method sets
' Pic_width, Pic_height and the shared module-level scale and origin variables (as_xsca, as_xzero
' and the rest), which the following data method reads, so the pairs must run in that order. Curve
' points reach AkimaPlot through the shared Xpltemp and Ypltemp arrays. The menu handlers copy the
' form image, open a scale dialog or close the form, which then records its offset and shows
' RayEval2G again.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' Form that shows the plots. It keeps only the two panel sizes itself; everything else it draws
''' from or updates, such as NFanField, Nwave, COMscaleV, SpdPlotScale and the as_* scale variables,
''' lives at module level.
''' </summary>
Friend Class AbeDrawG1
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Win32 block transfer used by CaptureControl to copy pixels from the form's device context
	''' into a bitmap.
	''' </summary>
	Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
	'--- Copy Control dwRop ---
	Private Const SRCCOPY As Integer = &HCC0020 'コピー元の色をコピー（普通のコピー）
	
	''' <summary>
	''' Width in pixels of one plot panel. MultiSPDbase, PlotDXbase and PlotDYbase set it from the
	''' current client size, and the matching data methods read it. A data method run without its
	''' base method uses the last width computed.
	''' </summary>
	Private Pic_width As Double
	''' <summary>
	''' Height in pixels of one panel row: the client height minus a fixed header band, divided by
	''' the row count (MSPDobj or NFanField).
	''' </summary>
	Private Pic_height As Double
	
	''' <summary>
	''' Copies the pixels of ctrl's client area into a new bitmap of the same size and returns it.
	''' The caller owns the returned bitmap and must dispose it, as CopyGraph_Click does after
	''' saving.
	''' </summary>
	Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
		'スクリーン上のコントロールの Graphics オブジェクトを取得
		Dim ctrlGraphics As Graphics = ctrl.CreateGraphics()
		'スクリーン上の Image を作成する
		Dim ctrlImage As New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, ctrlGraphics)
		'Image に対する Graphics オブジェクトを取得
		Dim imageGraphics As Graphics = Graphics.FromImage(ctrlImage)
		'Image に描画する
		Dim dcSrc As IntPtr = ctrlGraphics.GetHdc()
		' Both device contexts are taken only after all Graphics work is done, because a Graphics
		' object cannot draw while its HDC is held.
		Dim dcDest As IntPtr = imageGraphics.GetHdc()
		' Copies the full bitmap size from the source's top-left corner to the destination's
		' top-left corner.
		BitBlt(dcDest, 0, 0, ctrlImage.Width, ctrlImage.Height, dcSrc, 0, 0, SRCCOPY)
		' Each GetHdc is paired with a ReleaseHdc before the Graphics objects are disposed.
		ctrlGraphics.ReleaseHdc(dcSrc)
		imageGraphics.ReleaseHdc(dcDest)
		'後始末
		imageGraphics.Dispose()
		ctrlGraphics.Dispose()
		CaptureControl = ctrlImage
	End Function
	
	''' <summary>
	''' Draws one smooth curve through points 1 to StepEV of the shared Xpltemp/Ypltemp arrays;
	''' StepSV is 1 at both call sites. The colour is picked by wavelength number iwave (1 to 5);
	''' any other number computes the curve but draws nothing. The points go to
	''' CuSpline.BuildAkimaSpline, the table h it fills is sampled at evenly spaced x, and the
	''' samples are joined by straight segments through the caller's as_* mapping.
	''' </summary>
	Private Sub AkimaPlot(ByRef iwave As Short, ByRef StepSV As Object, ByRef StepEV As Object)
		' iwave : 波長番号
		Dim j, k, iok, Nst As Short
		Dim i0, r, s, p, d, c, p0, yi0, yi1, yi, pre_p, pre_yi, sd As Double
		Dim x As Double
		Dim ppx, ppy, ppx1, ppy1 As Single
		' The bitmap is made at the client size of the first call; PlotDYbase and MultiSPDbase
		' make it again when the client size has changed.
		If DrawP.Image Is Nothing Then
			DrawP.Image = New Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
		End If
		Dim g As Graphics
        g = Graphics.FromImage(DrawP.Image)
        Dim textfont As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim forebrush As New SolidBrush(Color.Black)
        Dim textsize As SizeF
        textsize = New SizeF
        '------------------------
        Dim Nfirst As Short = StepSV
        Dim Nend As Short = StepEV
        ' j is the point count: StepSV 1 and StepEV 5 give j = 5.
        j = Nend - Nfirst + 1
        ' Last index of the spline table, equal to 5j − 2: j = 5 gives Nst = 23, so h has 24
        ' elements (0 to 23).
        Nst = 3 + j + (j - 1) * 4 - 1
        Dim Xpl(j - 1) As Double, Ypl(j - 1) As Double
        Dim h(Nst) As Double
        ' Copies the shared 1-based points into 0-based local arrays.
        For i As Short = 1 To j
            Xpl(i - 1) = Xpltemp(Nfirst + i - 1)
            Ypl(i - 1) = Ypltemp(Nfirst + i - 1)
        Next i
        ' BuildAkimaSpline fills h from the j points, and each SplineDifferentiation call below
        ' reads h.
        CuSpline.BuildAkimaSpline(Xpl, Ypl, j, h)
        ' Uses at least 101 samples, or one per data point when there are more points than that.
        k = 101
        If k < j Then k = j
        Dim x1(k) As Double, y1(k) As Double
        ' Sample step across the full x span: x from −1 to 1 with k = 101 gives d = 0.02. If the
        ' first and last x are equal, d is 0 and every sample falls at one x.
        d = (Xpl(j - 1) - Xpl(0)) / (k - 1)
        For i As Short = 0 To k - 1
            x1(i) = Xpl(0) + d * i
        Next i
        For i As Short = 0 To k - 1
            ' Only the first output p, the curve value at x1(i), is kept; s and sd are discarded.
            CuSpline.SplineDifferentiation(h, x1(i), p, s, sd)
            y1(i) = p
        Next i
        ' Maps data to pixels. x is offset by as_xdmin, scaled and shifted. y is negated because
        ' pixel rows grow downward. PlotDYdata stored x minus as_xdmax (1) and y minus as_ydmax.
        ' With as_xdmin = −1 and as_ydmin = −as_ydmax these offsets cancel: x = 0.5 becomes (0.5 −
        ' 1 + 1)·as_xsca + as_xzero, the same pixel as its marker.
        ppx = (x1(0) - as_xdmin) * as_xsca + as_xzero
        ppy = -(y1(0) - as_ydmin) * as_ysca + as_yzero
        Dim lineW As Short = 1
        Dim DarkGreen As New Pen(Color.DarkGreen, lineW)
        Dim Blue As New Pen(Color.Blue, lineW)
        Dim Red As New Pen(Color.Red, lineW)
        Dim Cyan As New Pen(Color.Cyan, lineW)
        Dim Magenta As New Pen(Color.Magenta, lineW)
        ' Each segment runs from the previous sample's pixel to the current one.
        For i As Short = 1 To k - 1
            ppx1 = (x1(i) - as_xdmin) * as_xsca + as_xzero
            ppy1 = -(y1(i) - as_ydmin) * as_ysca + as_yzero
            ppx = CSng(ppx) : ppy = CSng(ppy) : ppx1 = CSng(ppx1) : ppy1 = CSng(ppy1)
            If iwave = 1 Then g.DrawLine(DarkGreen, ppx, ppy, ppx1, ppy1)
            If iwave = 2 Then g.DrawLine(Blue, ppx, ppy, ppx1, ppy1)
            If iwave = 3 Then g.DrawLine(Red, ppx, ppy, ppx1, ppy1)
            If iwave = 4 Then g.DrawLine(Cyan, ppx, ppy, ppx1, ppy1)
            If iwave = 5 Then g.DrawLine(Magenta, ppx, ppy, ppx1, ppy1)
            ppx = ppx1
            ppy = ppy1
        Next i
        ' Pens, font and brush are created on each call, so they are disposed here.
        DarkGreen.Dispose() : Blue.Dispose() : Red.Dispose() : Cyan.Dispose() : Magenta.Dispose()
        textfont.Dispose() : forebrush.Dispose()
        g.Dispose()
        ' Invalidate makes DrawP repaint with the updated Image.
        DrawP.Invalidate()
	End Sub
	
	''' <summary>
	''' Clears the bitmap and draws the frame of the spot-diagram grid. The frame holds the lens
	''' header, an optional image-position line and a scale bar. It also holds seven defocus column
	''' headings and, for each of the MSPDobj rows, the field and chief-ray labels plus a cross in
	''' each cell. It fixes Pic_width, Pic_height, as_xsca and as_ysca, which MultiSPDdata then uses
	''' to place the spots.
	''' </summary>
	Private Sub MultiSPDbase()
		Dim c(10) As Double
		Dim j, i, iok, iend, r, k, Nj As Short
		Dim s, t, u, v, ppx As Double
		Dim p, pp, y, os, os1, at1, ox, at As Double
		Dim PosObj As String
		Dim os0, os10 As Single
		' The bitmap is rebuilt whenever its size differs from the client area, and the old one is
		' disposed. This matters because Resize calls this method at each new size.
		If DrawP.Image Is Nothing OrElse DrawP.Image.Width <> DrawP.ClientRectangle.Width OrElse DrawP.Image.Height <> DrawP.ClientRectangle.Height Then
			Dim oldImage As Image = DrawP.Image
			DrawP.Image = New Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
			If oldImage IsNot Nothing Then oldImage.Dispose()
		End If
		Dim g As Graphics
        g = Graphics.FromImage(DrawP.Image)
        Dim textfont As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim forebrush As New SolidBrush(Color.Black)
        Dim textsize As SizeF
        textsize = New SizeF
        '------------------------
        '=====================================================================
        ' PLOT SPOT DIAGRAM OF 1ST LINE DATA
        j = 0
        ' A 160-px left margin holds the labels, and the rest of the width is split into seven
        ' columns: a 1000-px client gives 120 px per column.
        Pic_width = (DrawP.ClientRectangle.Width - 160) / 7
        ' A 1000 × 720 client with MSPDobj = 3 gives (720 − 120)/3 = 200 px per row.
        Pic_height = (DrawP.ClientRectangle.Height - 120) / MSPDobj
        r = MSPDobj
        On Error GoTo L0
        Cursor.Current = Cursors.WaitCursor
        ' Scans every row, wavelength and saved ray (NiSave of them) for the largest |x| and the
        ' largest |y − chief-ray y|. Only the maxima matter, because after the loop each minimum
        ' is replaced by the negative of its maximum.
        as_xdmin = 0
        as_xdmax = 0
        as_ydmin = 0
        as_ydmax = 0
        For iend = 1 To MSPDobj
            For i = 1 To Nwave
                For k = 1 To NiSave(iend, i)
                    y = Math.Abs(SaveSPDX(iend, i, k))
                    If as_xdmax < y Then
                        as_xdmax = y
                    Else
                        If as_xdmin > y Then as_xdmin = y
                    End If
                    y = Math.Abs(SaveSPDY(iend, i, k) - SaveSPDchiefY(iend))
                    If as_ydmax < y Then
                        as_ydmax = y
                    Else
                        If as_ydmin > y Then as_ydmin = y
                    End If
                Next k
            Next i
        Next iend
        as_xdmin = -as_xdmax
        as_ydmin = -as_ydmax
        ' When SpdPlotScale is 0 it is set once, to the larger of the two maxima, and kept for
        ' later redraws; a nonzero value is used as it stands. SpdPlotScale maps to 0.35 of a
        ' column width: 120-px columns with SpdPlotScale 0.02 give 42 px, or 2100 px per unit. x
        ' and y share one scale, so spots keep their shape.
        If SpdPlotScale = 0 Then
            SpdPlotScale = as_xdmax
            If as_ydmax >= as_xdmax Then SpdPlotScale = as_ydmax
            as_xsca = Pic_width * 0.35 / SpdPlotScale
            as_ysca = as_xsca
        Else
            as_xsca = Pic_width * 0.35 / SpdPlotScale
            as_ysca = as_xsca
        End If
        os = as_yzero - as_ydmin * as_ysca
        os1 = as_yzero - as_ydmax * as_ysca
        at1 = as_xzero + as_xdmin * as_xsca
        at = as_xzero + as_xdmax * as_xsca
        ' Each spot redraw starts here with a white clear; MultiSPDdata draws on top without
        ' clearing.
        g.Clear(Color.White)
        ' 文字列出力の初期処理
        Dim str As String = Mid(LensHeadder, 1, 60)
        textsize = g.MeasureString(str, textfont)
        ox = textsize.Width
        at = textsize.Height
        Dim ppx1, ppy1 As Single
        ppx1 = 10
        ppy1 = 10
        g.DrawString(str, textfont, Brushes.Black, ppx1, ppy1)
        '-----
        as_xzero = 160 + Pic_width * 3 + Pic_width * 0.5
        as_yzero = 10 + (at) + (at) * 0.5
        ppx = as_xzero
        os0 = as_yzero - (at) * 0.2
        os10 = as_yzero + (at) * 0.2
        g.DrawLine(Pens.Black, CSng(ppx), os0, CSng(ppx), os10)
        ppx = as_xzero + SpdPlotScale * as_xsca
        os0 = as_yzero - (at) * 0.2
        os10 = as_yzero + (at) * 0.2
        g.DrawLine(Pens.Black, CSng(ppx), os0, CSng(ppx), os10)
        ppx = as_xzero
        os0 = as_yzero
        ppx1 = as_xzero + SpdPlotScale * as_xsca
        os10 = as_yzero
        g.DrawLine(Pens.Black, CSng(ppx), os0, ppx1, os10)
        ' The bar's label is the scale value in scientific form, placed just right of the bar's
        ' end and centred on it vertically.
        str = VB6.Format(Math.Abs(SpdPlotScale), "0.000E+00")
        ' 文字列出力の初期処理
        textsize = g.MeasureString(str, textfont)
        ox = textsize.Width
        at = textsize.Height
        ppx1 = ppx1 + (at) * 0.2
        ppy1 = os10 - (at) * 0.5
        g.DrawString(str, textfont, Brushes.Black, ppx1, ppy1)
        '-----
        If DevelopMode = 1 Or DispBfPos = 1 Then
            ' 文字列出力の初期処理
            If Language = "ENG" Then
                PosObj = "Image position："
            Else
                PosObj = "基準像面位置："
            End If
            ' A negative Th(Msurf) prints its own minus sign, so the "+" is left out: values 10
            ' and −0.5 give "10.000-0.500".
            If Th(Msurf) >= 0 Then
                PosObj = PosObj +
                    "TH(" & (Msurf - 1).ToString & ")+TH(" & (Msurf).ToString & ") = " +
                    VB6.Format(Th(Msurf - 1), "0.000") + "+" + VB6.Format(Th(Msurf), "0.000") + vbCrLf
            Else
                PosObj = PosObj +
                    "TH(" & (Msurf - 1).ToString & ")+TH(" & (Msurf).ToString & ")=" +
                    VB6.Format(Th(Msurf - 1), "0.000") + (VB6.Format(Th(Msurf), "0.000")) + vbCrLf
            End If
            textsize = g.MeasureString(PosObj, textfont)
            pp = textsize.Width
            at = textsize.Height
            ppx1 = 10
            ppy1 = 10 + (at) * 2
            g.DrawString(PosObj, textfont, Brushes.Black, ppx1, ppy1)
        End If
        '-----
        If Language = "ENG" Then
            str = "Focus Shift"
        Else
            str = "デフォーカス量"
        End If
        textsize = g.MeasureString(str, textfont)
        ox = textsize.Width
        at = textsize.Height
        ppx1 = 10
        ppy1 = 10 + (at) * 3
        g.DrawString(str, textfont, Brushes.Black, ppx1, ppy1)
        ' DefocusZ表示
        For i = 1 To 7
            ppx = SPDstepV * (i - 4)
            ' Zero prints as 0.000. A magnitude of 1000 or more, or of 0.001 or less, uses
            ' scientific form, so 0.0005 becomes 5.000E-04; other values get three decimals. The
            ' number labels below follow the same rule.
            If ppx = 0 Then
                PosObj = VB6.Format(ppx, "0.000")
            Else
                If Math.Abs(ppx) >= 1000 Or Math.Abs(ppx) <= 0.001 Then
                    PosObj = VB6.Format(ppx, "0.000E+00")
                Else
                    PosObj = VB6.Format(ppx, "0.000")
                End If
            End If
            textsize = g.MeasureString(PosObj, textfont)
            pp = textsize.Width
            at = textsize.Height
            ' Each heading is centred over its column by subtracting half its measured width.
            ppx1 = 160 + Pic_width * (i - 1) + Pic_width * 0.5 - CSng(pp) * 0.5
            ppy1 = 10 + CSng(at) * 3
            g.DrawString(PosObj, textfont, Brushes.Black, ppx1, ppy1)
        Next i
        ' OBJECT Y , CHIEF IMG Y
        For Nj = 1 To MSPDobj
            ppx = SPDobjYV(Nj)
            If ppx = 0 Then
                PosObj = VB6.Format(ppx, "0.000")
            Else
                If Math.Abs(ppx) >= 1000 Or Math.Abs(ppx) <= 0.001 Then
                    PosObj = VB6.Format(ppx, "0.000E+00")
                Else
                    PosObj = VB6.Format(ppx, "0.000")
                End If
            End If
            textsize = g.MeasureString(PosObj, textfont)
            pp = textsize.Width
            at = textsize.Height
            ppx1 = 10
            ' The labels start two text heights above the row centre, which lies at 100 + (Nj −
            ' 1)·Pic_height + Pic_height/2.
            ppy1 = 100 + (Nj - 1) * Pic_height + Pic_height * 0.5 - CSng(at) * 2
            ' With RayAiming 1 and |Th(0)| of 1.0E+08 or more, the second line is the fraction
            ' times FANG in degrees. This is a linear scaling, unlike the tangent-based angle in
            ' the other branch.
            If RayAiming = 1 And Math.Abs(Th(0)) >= 1.0E+08 Then
                If Language = "ENG" Then
                    PosObj = "FracField=" + PosObj
                Else
                    PosObj = "半画角比率=" + PosObj
                End If
                g.DrawString(PosObj, textfont, Brushes.Black, ppx1, ppy1)
                ppx1 = 10
                ppy1 = ppy1 + at
                ppx = SPDobjYV(Nj) * FANG
                If ppx = 0 Then
                    PosObj = VB6.Format(ppx, "0.000")
                Else
                    If Math.Abs(ppx) >= 1000 Or Math.Abs(ppx) <= 0.001 Then
                        PosObj = VB6.Format(ppx, "0.000E+00")
                    Else
                        PosObj = VB6.Format(ppx, "0.000")
                    End If
                End If
                If Language = "ENG" Then
                    PosObj = "　(" + PosObj + "deg)"
                Else
                    PosObj = "　(" + PosObj + "度)"
                End If
                g.DrawString(PosObj, textfont, Brushes.Black, ppx1, ppy1)
            Else
                If Language = "ENG" Then
                    PosObj = "FracField=" + PosObj
                Else
                    PosObj = "物体高比率=" + PosObj
                End If
                g.DrawString(PosObj, textfont, Brushes.Black, ppx1, ppy1)
                ppx1 = 10
                ppy1 = ppy1 + at
                ppx = SPDobjYV(Nj) * SCY0
                ' Otherwise, with |Th(0)| of 1.0E+08 or more, the angle follows the tangent:
                ' fraction 0.5 and FANG 20 give atan(0.5·tan 20°) ≈ 10.31 deg. Below that, the
                ' label is the fraction times SCY0, shown in mm.
                If Math.Abs(Th(0)) >= 1.0E+08 Then
                    ppx = Math.Atan(SPDobjYV(Nj) * Math.Tan(FANG / 180 * Pi))
                    ppx = ppx * 180 / Pi
                End If
                If ppx = 0 Then
                    PosObj = VB6.Format(ppx, "0.000")
                Else
                    If Math.Abs(ppx) >= 1000 Or Math.Abs(ppx) <= 0.001 Then
                        PosObj = VB6.Format(ppx, "0.000E+00")
                    Else
                        PosObj = VB6.Format(ppx, "0.000")
                    End If
                End If
                If Math.Abs(Th(0)) < 1.0E+08 Then
                    PosObj = "　(" + PosObj + "mm)"
                Else
                    If Language = "ENG" Then
                        PosObj = "　(" + PosObj + "deg)"
                    Else
                        PosObj = "　(" + PosObj + "度)"
                    End If
                End If
                g.DrawString(PosObj, textfont, Brushes.Black, ppx1, ppy1)
            End If
            ' The third line holds the chief-ray image height saved for this row.
            ppx = SaveSPDchiefY(Nj)
            If ppx = 0 Then
                PosObj = VB6.Format(ppx, "0.000")
            Else
                If Math.Abs(ppx) >= 1000 Or Math.Abs(ppx) <= 0.001 Then
                    PosObj = VB6.Format(ppx, "0.000E+00")
                Else
                    PosObj = VB6.Format(ppx, "0.000")
                End If
            End If
            textsize = g.MeasureString(PosObj, textfont)
            pp = textsize.Width
            at = textsize.Height
            ppx1 = 10
            ppy1 = ppy1 + (at)
            If Language = "ENG" Then
                PosObj = "ChiefImHt=" + PosObj
            Else
                PosObj = "主光線像高=" + PosObj
            End If
            g.DrawString(PosObj, textfont, Brushes.Black, ppx1, ppy1)
            ' Draws a cross in each of the seven cells, with arms SpdPlotScale·as_xsca long on
            ' each side of the centre, which is 0.35 of the column width. as_xzero and as_yzero
            ' are left at the last cell, but MultiSPDdata sets its own centres.
            For i = 1 To 7
                ' CENTER POSITION
                as_xzero = 160 + Pic_width * (i - 1) + Pic_width * 0.5
                as_yzero = 100 + (Nj - 1) * Pic_height + Pic_height * 0.5
                ' VERTICAL CENTER LINE
                ppx = as_xzero
                os0 = as_yzero - SpdPlotScale * as_ysca
                os10 = as_yzero + SpdPlotScale * as_ysca
                g.DrawLine(Pens.Black, CSng(ppx), os0, CSng(ppx), os10)
                ' CENTER HORIZONTAL LINE
                ppx = as_xzero - SpdPlotScale * as_xsca
                os0 = as_yzero
                ppx1 = as_xzero + SpdPlotScale * as_xsca
                os10 = as_yzero
                g.DrawLine(Pens.Black, CSng(ppx), os0, ppx1, os10)
            Next i
        Next Nj
        ' 描写終了
        Cursor.Current = Cursors.Default
        g.Dispose()
        DrawP.Invalidate()
        Exit Sub
        '
L0:
        '
        Cursor.Current = Cursors.Default
        ' The error path only restores the cursor and reports the failure; whatever was already
        ' drawn stays on the bitmap.
        If Language = "ENG" Then
            MsgBox("Unexpected Error--AbeDrawG1.MultiSPDbase-" & j, , AppName)
        Else
            MsgBox("予期しないエラーが発生しました--AbeDrawG1.MultiSPDbase-" & j, , AppName)
        End If
	End Sub
	
	''' <summary>
	''' Plots every saved ray's spot in every grid cell, using the panel sizes and scales
	''' MultiSPDbase set in the same redraw. For each row, column and wavelength, it moves the spot
	''' to that column's defocus. The spot's marker is the wavelength number drawn as a small
	''' coloured glyph centred on it.
	''' </summary>
	Private Sub MultiSPDdata()
		Dim str As String
		Dim i, Nj, Nw, Ndz, Nk As Short
		Dim s, p, d, e, f, g, d0, e0, f0, ddd0, ppx, ppy As Double
		Dim forebrush As New SolidBrush(Color.Black)
		Dim textsize As SizeF
        textsize = New SizeF
		If DrawP.Image Is Nothing Then
			DrawP.Image = New Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
		End If
		Dim graph As Graphics
        graph = Graphics.FromImage(DrawP.Image)
        ' A 3-point font keeps each number glyph about dot-sized.
        Dim textfont As New Font("ＭＳ 明朝", 3, FontStyle.Regular)
		On Error GoTo L0
		Cursor.Current = Cursors.WaitCursor
		' DefocusZ is shared and the loop overwrites it with each column's defocus. It is saved
		' here and restored on both the normal exit and the error exit.
		ddd0 = DefocusZ
        For Nj = 1 To MSPDobj
            ' These cell centres use the same formulas as MultiSPDbase, so the spots land on its
            ' crosses.
            as_yzero = 100 + (Nj - 1) * Pic_height + Pic_height * 0.5
            For Ndz = 1 To 7
                as_xzero = 160 + Pic_width * (Ndz - 1) + Pic_width * 0.5
                DefocusZ = SPDstepV * (Ndz - 4)
                For Nw = 1 To Nwave
                    For Nk = 1 To NiSave(Nj, Nw)
                        ' A defocus shift moves each ray along its direction: y moves by
                        ' (L/M)·DefocusZ and x by (K/M)·DefocusZ. With L/M = 0.1 and DefocusZ =
                        ' 0.2, the y offset grows by 0.02. y is measured from the row's chief-ray
                        ' height, so each spot centres on its cross.
                        f = SaveSPDL(Nj, Nw, Nk) / SaveSPDM(Nj, Nw, Nk) ' spot center image shift
                        g = SaveSPDK(Nj, Nw, Nk) / SaveSPDM(Nj, Nw, Nk) ' spot center image shift
                        d = SaveSPDY(Nj, Nw, Nk) - SaveSPDchiefY(Nj) + f * DefocusZ ' without sign change
                        e = SaveSPDX(Nj, Nw, Nk) + g * DefocusZ ' without sign change
                        '-----
                        str = VB6.Format(Nw, "@")
                        textsize = graph.MeasureString(str, textfont)
                        d0 = textsize.Width
                        e0 = textsize.Height
                        ' Each point is drawn twice, at +e and mirrored at −e, so every spot is
                        ' symmetric about its cell's vertical line. The glyph is centred by
                        ' subtracting half its measured size.
                        ppx = as_xzero + e * as_xsca - (d0) * 0.5
                        ppy = as_yzero - d * as_ysca - (e0) * 0.5
                        ' The colours match AkimaPlot; wavelength numbers above 5 are skipped.
                        If Nw = 1 Then graph.DrawString(str, textfont, Brushes.DarkGreen, ppx, ppy)
                        If Nw = 2 Then graph.DrawString(str, textfont, Brushes.Blue, ppx, ppy)
                        If Nw = 3 Then graph.DrawString(str, textfont, Brushes.Red, ppx, ppy)
                        If Nw = 4 Then graph.DrawString(str, textfont, Brushes.Cyan, ppx, ppy)
                        If Nw = 5 Then graph.DrawString(str, textfont, Brushes.Magenta, ppx, ppy)
                        ppx = as_xzero - e * as_xsca - (d0) * 0.5
                        ppy = as_yzero - d * as_ysca - (e0) * 0.5
                        If Nw = 1 Then graph.DrawString(str, textfont, Brushes.DarkGreen, ppx, ppy)
                        If Nw = 2 Then graph.DrawString(str, textfont, Brushes.Blue, ppx, ppy)
                        If Nw = 3 Then graph.DrawString(str, textfont, Brushes.Red, ppx, ppy)
                        If Nw = 4 Then graph.DrawString(str, textfont, Brushes.Cyan, ppx, ppy)
                        If Nw = 5 Then graph.DrawString(str, textfont, Brushes.Magenta, ppx, ppy)
                    Next Nk
                Next Nw
            Next Ndz
        Next Nj
        ' 描写終了
        DefocusZ = ddd0
        Cursor.Current = Cursors.Default
        graph.Dispose()
        DrawP.Invalidate()
        Exit Sub
        '
L0:
        DefocusZ = ddd0
        Cursor.Current = Cursors.Default
        If Language = "ENG" Then
            MsgBox("Unexpected Error--AbeDrawG1.MultiSPDdata-" & Nj, , AppName)
        Else
            MsgBox("予期しないエラーが発生しました--AbeDrawG1.MultiSPDdata-" & Nj, , AppName)
        End If
	End Sub
	
	''' <summary>
	''' Draws the axes of the right-hand column of ray-intercept panels, one row per field up to
	''' NFanField. It does not clear the bitmap, so it must follow PlotDYbase, which clears it and
	''' fixes COMscaleV. It leaves as_ydmin, as_ydmax, as_xsca and as_ysca for PlotDXdata.
	''' </summary>
	Private Sub PlotDXbase()
        Dim Ni, iw, k, i As Short
        Dim d, s, p, dx, sx, sy As Double
		Dim pr As Double
		Dim ux, uy As Single, at As Double
		Dim at1, os0, os1 As Double
		Dim t As String
		Dim b, h As Double
		Dim ox As Double
		Dim os2, ox1, oy1 As Single
        Dim g As Graphics
        If DrawP.Image Is Nothing Then
            DrawP.Image = New Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
        End If
        g = Graphics.FromImage(DrawP.Image)
        Dim textfont As New Font("ＭＳ 明朝", 9, FontStyle.Regular)
        Dim forebrush As New SolidBrush(Color.Black)
        Dim textsize As SizeF
        textsize = New SizeF
        '------------
        k = 0
        ' The width is two-thirds of 85 % of the width left after a 150-px margin: a 1050-px
        ' client gives 900·0.85·2/3 = 510 px. PlotDYbase uses the same formula, so both panels
        ' share Pic_width.
        Pic_width = (DrawP.ClientRectangle.Width - 150) * 0.85 * 2 / 3
        Pic_height = (DrawP.ClientRectangle.Height - 130) / NFanField
        ' With as_xdmin at 0, x values map directly: relative x 1 lands at as_xzero + Pic_width/2.
        as_xdmin = 0
        as_xdmax = 1
        as_ydmin = 0
        as_ydmax = 0
        ' Finds the extreme DX among rays whose FanYErCode is 0.
        For Ni = 1 To NFanField
            For iw = 1 To Nwave
                For i = 1 To RayXNbrV
                    If FanYErCode(Ni, iw, i) = 0 Then
                        If XFanDX(Ni, iw, i) < as_ydmin Then
                            as_ydmin = XFanDX(Ni, iw, i)
                        ElseIf XFanDX(Ni, iw, i) > as_ydmax Then
                            as_ydmax = XFanDX(Ni, iw, i)
                        End If
                    End If
                Next i
            Next iw
        Next Ni
        ' Makes the range symmetric: −0.3 and 0.1 become −0.3 to 0.3. This range only offsets the
        ' stored points in PlotDXdata; the scale comes from COMscaleV.
        If Math.Abs(as_ydmin) >= Math.Abs(as_ydmax) Then
            as_ydmax = Math.Abs(as_ydmin)
            as_ydmin = -Math.Abs(as_ydmin)
        Else
            as_ydmax = Math.Abs(as_ydmax)
            as_ydmin = -Math.Abs(as_ydmax)
        End If
        ' Relative x 0 to 1 fills half a panel width. COMscaleV fills 0.38 of the row height on
        ' each side of the axis, so a 200-px row with COMscaleV 0.05 gives 1520 px per unit.
        as_xsca = Pic_width * 0.5 / 1
        as_ysca = Pic_height * 0.38 / COMscaleV
        For Ni = 1 To NFanField
            ' This panel starts 50 px right of the DY panel, whose right edge is at 150 +
            ' Pic_width.
            as_xzero = 150 + Pic_width + 50
            as_yzero = 100 + (Ni - 1) * Pic_height + Pic_height * 0.5
            ' Y CENTER LINE
            d = as_yzero + Pic_height * 0.38
            s = as_yzero - Pic_height * 0.38
            dx = as_xzero
            sx = as_xzero + Pic_width * 0.5
            '-- y vertical bar --
            ux = CSng(as_xzero)
            uy = CSng(d)
            ox1 = CSng(as_xzero)
            oy1 = CSng(s)
            g.DrawLine(Pens.Black, ux, uy, ox1, oy1)
            '-- y small hatch --
            Dim scaY As Single = (s - d) / 10
            Dim scaX As Single = (sx - dx) * 0.02
            ux = CSng(as_xzero - scaX)
            ox1 = CSng(as_xzero + scaX)
            For iw = 1 To 11
                ' 11 sets of Y small hatch
                uy = d + scaY * (iw - 1)
                oy1 = uy
                g.DrawLine(Pens.Black, ux, uy, ox1, oy1)
            Next
            '-- x horizontal bar --
            ux = CSng(dx)
            uy = CSng(as_yzero)
            ox1 = CSng(sx)
            oy1 = CSng(as_yzero)
            g.DrawLine(Pens.Black, ux, uy, ox1, oy1)
            '-- x small hatch --
            scaX = (sx - dx) / 5
            scaY = (s - d) * 0.05
            uy = CSng(as_yzero - scaY)
            oy1 = CSng(as_yzero + scaY)
            For iw = 1 To 6
                ' 6 sets of X small hatch
                ux = CSng(dx + scaX * (iw - 1))
                ox1 = ux
                g.DrawLine(Pens.Black, ux, uy, ox1, oy1)
            Next iw
            ' 納める最大スケール表示
            t = "DX=" + VB6.Format(COMscaleV, "0.00000")
            ' 文字列出力の初期処理
            textsize = g.MeasureString(t, textfont)
            ox = textsize.Width
            at = textsize.Height
            ' The DX label is centred on the axis, just above its top end.
            ux = CSng(as_xzero - ox * 0.5)
            uy = CSng(s - at)
            g.DrawString(t, textfont, Brushes.Black, ux, uy)
        Next Ni
        g.Dispose()
        DrawP.Invalidate()
	End Sub
	
	' PLOT Y BASE
	Private Sub PlotDYbase()
        ' Starts every curve redraw: resizes and clears the bitmap, writes the header lines and
        ' draws the axes of the left column of panels, one per field. When COMscaleV is 0 it also
        ' sets COMscaleV, the y scale that PlotDXbase reuses.
        Dim r1, p, Wy, Wy1 As Double
        Dim i, ns, k, iw As Short
        Dim d, s, dy, sy, dy1, sy1 As Double
		Dim ux, uy As Single, at As Double
		Dim at1, os0 As Double
		Dim t, u As String
		Dim b, h As Double
        Dim ox, oy As Single
        Dim d1, d2 As Single
        Dim g As Graphics
		' The bitmap is rebuilt at the new client size whenever the size changes, and the old one
		' is disposed.
		If DrawP.Image Is Nothing OrElse DrawP.Image.Width <> DrawP.ClientRectangle.Width OrElse DrawP.Image.Height <> DrawP.ClientRectangle.Height Then
			Dim oldImage As Image = DrawP.Image
			DrawP.Image = New Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
			If oldImage IsNot Nothing Then oldImage.Dispose()
		End If
        g = Graphics.FromImage(DrawP.Image)
        Dim Textfont As New Font("ＭＳ 明朝", 9, FontStyle.Regular)
        Dim forebrush As New SolidBrush(Color.Black)
        Dim textsize As SizeF
        textsize = New SizeF
        '----------------------------------------------------------------
        '
        k = 0
        Pic_width = (DrawP.ClientRectangle.Width - 150) * 0.85 * 2 / 3
        Pic_height = (DrawP.ClientRectangle.Height - 130) / NFanField
        ' An x range of −1 to 1 lets relative ray coordinates fill the whole panel width.
        ' AkimaPlot undoes PlotDYdata's subtraction of as_xdmax through as_xdmin.
        as_xdmin = -1
        as_xdmax = 1
        ' COMscaleV = 0 asks for an automatic scale. The ±1E+15 starting values are replaced by
        ' the first valid DY, and the result is the largest |DY|. If no ray has error code 0, the
        ' starting values remain and COMscaleV becomes 1E+15.
        If COMscaleV = 0 Then
            as_ydmin = 10 ^ 15
            as_ydmax = -(10 ^ 15)
            For i = 1 To NFanField
                For iw = 1 To Nwave
                    For ns = 1 To RayYNbrV
                        If FanYErCode(i, iw, ns) = 0 Then
                            If YFanDY(i, iw, ns) < as_ydmin Then
                                as_ydmin = YFanDY(i, iw, ns)
                            End If
                            If YFanDY(i, iw, ns) > as_ydmax Then
                                as_ydmax = YFanDY(i, iw, ns)
                            End If
                        End If
                    Next ns
                Next iw
            Next i
            If Math.Abs(as_ydmin) >= Math.Abs(as_ydmax) Then
                as_ydmax = Math.Abs(as_ydmin)
                as_ydmin = -Math.Abs(as_ydmin)
            Else
                as_ydmax = Math.Abs(as_ydmax)
                as_ydmin = -Math.Abs(as_ydmax)
            End If
            COMscaleV = as_ydmax
        End If
        ' When every DY is zero, 0.1 is used so that as_ysca below has a nonzero divisor.
        If Math.Abs(COMscaleV) = 0 Then COMscaleV = 0.1
        as_xsca = (Pic_width * 0.5 / 1)
        as_ysca = (Pic_height * 0.38 / COMscaleV)
        ' This is the only clear in the curve sequence; the three methods that follow draw over
        ' it.
        g.Clear(Color.White)
        ' 文字列出力の初期処理
        Dim str As String = Mid(LensHeadder, 1, 60)
        textsize = g.MeasureString(str, Textfont)
        ox = textsize.Width
        at = textsize.Height
        Dim ux1, uy1 As Single
        ux1 = at * 0.5
        uy1 = at * 0.5 + 10
        g.DrawString(str, Textfont, Brushes.Black, ux1, uy1)
        '-----
        If DevelopMode = 1 Or DispBfPos = 1 Then
            ' 文字列出力の初期処理
            If Language = "ENG" Then
                str = "Image Position: "
            Else
                str = "基準像面位置："
            End If
            ' Same sign rule as in MultiSPDbase: a negative Th(Msurf) is printed without the "+".
            If Th(Msurf) >= 0 Then
                str = str +
                    "TH(" & (Msurf - 1).ToString & ")+TH(" & (Msurf).ToString & ") = " +
                    VB6.Format(Th(Msurf - 1), "0.000") + "+" + VB6.Format(Th(Msurf), "0.000") + vbCrLf
            Else
                str = str +
                    "TH(" & (Msurf - 1).ToString & ")+TH(" & (Msurf).ToString & ")=" +
                    VB6.Format(Th(Msurf - 1), "0.000") + (VB6.Format(Th(Msurf), "0.000")) + vbCrLf
            End If
            textsize = g.MeasureString(str, Textfont)
            ux1 = at * 0.5
            uy1 = uy1 + at
            g.DrawString(str, Textfont, Brushes.Black, ux1, uy1)
        End If
        '-----
        Wy = DefocusZ
        ' Defocus here gets four decimals, where the spot header uses three.
        If Wy = 0 Then
            str = VB6.Format(Wy, "0.0000")
        ElseIf Math.Abs(Wy) >= 1000 Or Math.Abs(Wy) <= 0.001 Then
            str = VB6.Format(Wy, "0.000E+00")
        Else
            str = VB6.Format(Wy, "0.0000")
        End If
        If Language = "ENG" Then
            str = "Focus shift= " + str
        Else
            str = "デフォーカス量＝" + str
        End If
        textsize = g.MeasureString(str, Textfont)
        ux1 = at * 0.5
        uy1 = uy1 + at
        g.DrawString(str, Textfont, Brushes.Black, ux1, uy1)
        For i = 1 To NFanField
            ' The DY panel centre sits at 150 + Pic_width/2, and the panel spans ±Pic_width/2
            ' around it.
            as_xzero = 150 + Pic_width * 0.5
            as_yzero = 100 + (i - 1) * Pic_height + Pic_height * 0.5
            '---------------------------------------------
            ' Y CENTER LINE
            d = as_yzero + Pic_height * 0.38
            d1 = d
            s = as_yzero - Pic_height * 0.38
            dy = as_xzero - Pic_width * 0.5
            sy = as_xzero + Pic_width * 0.5
            '-- y vertical bar --
            ux = CSng(as_xzero)
            uy = d1
            ox = CSng(as_xzero)
            oy = CSng(s)
            g.DrawLine(Pens.Black, ux, uy, ox, oy)
            '-- y small hatch --
            Dim scaY As Single = (s - d) / 10
            Dim scaX As Single = (sy - dy) * 0.02
            ux = CSng(as_xzero - scaX)
            ox = CSng(as_xzero + scaX)
            For iw = 1 To 11
                uy = d + scaY * (iw - 1)
                oy = uy
                g.DrawLine(Pens.Black, ux, uy, ox, oy)
            Next iw
            '-- x horizontal bar --
            ux = CSng(dy)
            uy = CSng(as_yzero)
            ox = CSng(sy)
            oy = CSng(as_yzero)
            g.DrawLine(Pens.Black, ux, uy, ox, oy)
            '-- x small hatch --
            scaX = (sy - dy) / 10
            scaY = (s - d) * 0.05
            uy = CSng(as_yzero - scaY)
            oy = CSng(as_yzero + scaY)
            For iw = 1 To 11
                ux = CSng(dy + scaX * (iw - 1))
                ox = ux
                g.DrawLine(Pens.Black, ux, uy, ox, oy)
            Next
            ' The field label switches to scientific form when |RayObjYV|, not this row's own
            ' value, is 100000 or more.
            str = VB6.Format(FanObjYV(i), "0.000")
            If Math.Abs(RayObjYV) >= 100000 Then
                str = VB6.Format(FanObjYV(i), "0.000E+00")
            End If
            p = FanChiefYheight(i)
            t = VB6.Format(p, "0.000")
            ' The chief-ray height switches to scientific form at 1000 or more.
            If Math.Abs(p) >= 1000 Then
                t = VB6.Format(p, "0.000E+00")
            End If
            ux1 = 10
            ' Each field's labels start two text heights above its row centre.
            uy1 = as_yzero - 2 * (at)
            ' 主光線像高表示
            If RayAiming = 1 And Math.Abs(Th(0)) >= 1.0E+08 Then
                If Language = "ENG" Then
                    str = "Field= " + str
                Else
                    str = "半画角比=" + str
                End If
                g.DrawString(str, Textfont, Brushes.Black, ux1, uy1)
                ux1 = 10
                uy1 = uy1 + at
                Wy = FanObjYV(i) * FANG
                If Wy = 0 Then
                    u = VB6.Format(Wy, "0.000")
                ElseIf Math.Abs(Wy) >= 1000 Or Math.Abs(Wy) <= 0.001 Then
                    u = VB6.Format(Wy, "0.000E+00")
                Else
                    u = VB6.Format(Wy, "0.000")
                End If
                If Language = "ENG" Then
                    u = "(" + u + "deg)"
                Else
                    u = "(" + u + "度)"
                End If
                g.DrawString(u, Textfont, Brushes.Black, ux1, uy1)
            Else
                If Language = "ENG" Then
                    str = "Field= " + str
                Else
                    str = "物体高比＝" + str
                End If
                g.DrawString(str, Textfont, Brushes.Black, ux1, uy1)
                ux1 = 10
                uy1 = uy1 + at
                Wy = FanObjYV(i) * SCY0
                If Math.Abs(Th(0)) >= 1.0E+08 Then
                    Wy = Math.Atan(FanObjYV(i) * Math.Tan(FANG / 180 * Pi))
                    Wy = Wy * 180 / Pi
                End If
                If Wy = 0 Then
                    u = VB6.Format(Wy, "0.000")
                ElseIf Math.Abs(Wy) >= 1000 Or Math.Abs(Wy) <= 0.001 Then
                    u = VB6.Format(Wy, "0.000E+00")
                Else
                    u = VB6.Format(Wy, "0.000")
                End If
                If Math.Abs(Th(0)) < 1.0E+08 Then
                    u = "(" + u + "mm)"
                Else
                    If Language = "ENG" Then
                        u = "(" + u + "deg)"
                    Else
                        u = "(" + u + "度)"
                    End If
                End If
                g.DrawString(u, Textfont, Brushes.Black, ux1, uy1)
            End If
            ' Y' Height Display
            If Language = "ENG" Then
                str = "Im Ht= " + t + "mm"
            Else
                str = "像高=" + t + "mm"
            End If
            ' The image-height line goes one text height below the field lines.
            textsize = g.MeasureString(str, Textfont)
            ox = textsize.Width
            at = textsize.Height
            ux1 = 10
            uy1 = uy1 + at
            g.DrawString(str, Textfont, Brushes.Black, ux1, uy1)
            '
            t = "DY=" + VB6.Format(COMscaleV, "0.00000")
            ' 文字列出力の初期処理
            textsize = g.MeasureString(t, Textfont)
            ox = textsize.Width
            at = textsize.Height
            ' The DY label is centred on the vertical axis, just above its top end.
            ux1 = CSng(as_xzero - ox * 0.5)
            uy1 = CSng(s - at)
            g.DrawString(t, Textfont, Brushes.Black, ux1, uy1)
        Next i
        g.Dispose()
        DrawP.Invalidate()
	End Sub
	
	' Description: 収差曲線の実データを描く処理 (2006/03/27)
	Private Sub PlotDXdata()
        ' Plots the X-fan ray data for every field and wavelength into the panels PlotDXbase laid
        ' out. Each valid ray gets a coloured wavelength-number marker. When at least three rays
        ' are valid, the same points are also joined by AkimaPlot.
        Dim ns, iw, i As Short
		Dim d, ux, uy, at As Double
        Dim ni As Short
		Dim t As String
		Dim uxp, oxp As Double
		Dim ux1, uy1, ox1, oy1 As Single
        Dim g As Graphics
		If DrawP.Image Is Nothing Then
			DrawP.Image = New Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
		End If
        g = Graphics.FromImage(DrawP.Image)
        Dim textfont As New Font("ＭＳ 明朝", 8, FontStyle.Regular)
        Dim forebrush As New SolidBrush(Color.Black)
        Dim textsize As SizeF
        textsize = New SizeF
        '
        For i = 1 To NFanField
            as_xzero = 150 + Pic_width + 50
            as_yzero = 100 + (i - 1) * Pic_height + Pic_height * 0.5
            For iw = 1 To Nwave
                ni = 0
                For ns = 1 To RayXNbrV
                    ' Rays are visited from index RayXNbrV down to 1, so Xpltemp(1) holds the last
                    ' ray. Only rays with FanXErCode 0 are kept, and ni counts them.
                    If FanXErCode(i, iw, RayXNbrV - ns + 1) = 0 Then ' Convert Order.
                        ' BUILD ARRAY DATA ESTABLISHING Y TO CONTINUED VALUE
                        ni = ni + 1
                        Xpltemp(ni) = XFanXreL(RayXNbrV - ns + 1)
                        ' y is stored minus as_ydmax, and AkimaPlot adds it back through as_ydmin
                        ' = −as_ydmax. x needs no offset because as_xdmin is 0 here.
                        Ypltemp(ni) = (XFanDX(i, iw, RayXNbrV - ns + 1) - as_ydmax)
                        '
                        uxp = as_xzero + XFanXreL(RayXNbrV - ns + 1) * as_xsca
                        oxp = as_yzero - XFanDX(i, iw, RayXNbrV - ns + 1) * as_ysca
                        t = iw.ToString("0")
                        textsize = g.MeasureString(t, textfont)
                        ux = textsize.Width
                        uy = textsize.Height
                        ' 文字列出力の初期処理
                        ux1 = uxp - ux * 0.5
                        uy1 = oxp - uy * 0.5
                        If iw = 1 Then g.DrawString(t, textfont, Brushes.DarkGreen, ux1, uy1)
                        If iw = 2 Then g.DrawString(t, textfont, Brushes.Blue, ux1, uy1)
                        If iw = 3 Then g.DrawString(t, textfont, Brushes.Red, ux1, uy1)
                        If iw = 4 Then g.DrawString(t, textfont, Brushes.Cyan, ux1, uy1)
                        If iw = 5 Then g.DrawString(t, textfont, Brushes.Magenta, ux1, uy1)
                    End If
                Next ns
                ' With fewer than three valid rays, only the markers are drawn.
                If ni >= 3 Then
                    AkimaPlot(iw, 1, ni)
                End If
            Next iw
        Next i
        g.Dispose()
        DrawP.Invalidate()
	End Sub
	
	' Description: 収差曲線の実データを描く処理 (2006/03/27)
	Private Sub PlotDYdata()
        ' Plots the Y-fan ray data into the left panels. It mirrors PlotDXdata, but its panel
        ' centre and stored offsets follow PlotDYbase's −1 to 1 x range.
        Dim ns, iw, i As Short
		Dim at As Short
        Dim d, ux, uy As Double
        Dim ni As Short
		Dim t As String
		Dim uxp, oxp As Double
		Dim ux1, uy1, ox1, oy1 As Single
        Dim g As Graphics
        If DrawP.Image Is Nothing Then
            DrawP.Image = New Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
        End If
        g = Graphics.FromImage(DrawP.Image)
        Dim textfont As New Font("ＭＳ 明朝", 8, FontStyle.Regular)
        Dim forebrush As New SolidBrush(Color.Black)
        Dim textsize As SizeF
        textsize = New SizeF
        '
        For i = 1 To NFanField
            as_xzero = 150 + Pic_width * 0.5
            as_yzero = 100 + (i - 1) * Pic_height + Pic_height * 0.5
            For iw = 1 To Nwave
                ni = 0
                For ns = 1 To RayYNbrV
                    If FanYErCode(i, iw, RayYNbrV - ns + 1) = 0 Then ' Convert Order.
                        ' BUILD ARRAY DATA ESTABLISHING Y TO CONTINUED VALUE
                        ni = ni + 1
                        ' x is stored minus as_xdmax (1), which AkimaPlot undoes with as_xdmin =
                        ' −1.
                        Xpltemp(ni) = YFanYreL(RayYNbrV - ns + 1) - as_xdmax
                        Ypltemp(ni) = (YFanDY(i, iw, RayYNbrV - ns + 1) - as_ydmax)
                        '
                        uxp = as_xzero + YFanYreL(RayYNbrV - ns + 1) * as_xsca
                        oxp = as_yzero - YFanDY(i, iw, RayYNbrV - ns + 1) * as_ysca
                        ' The marker text is just the wavelength digit.
                        t = VB6.Format(VB6.Format(iw, "#"), "@")
                        textsize = g.MeasureString(t, textfont)
                        ux = textsize.Width
                        uy = textsize.Height
                        ' 文字列出力の初期処理
                        ux1 = uxp - ux * 0.5
                        uy1 = oxp - uy * 0.5
                        If iw = 1 Then g.DrawString(t, textfont, Brushes.DarkGreen, ux1, uy1)
                        If iw = 2 Then g.DrawString(t, textfont, Brushes.Blue, ux1, uy1)
                        If iw = 3 Then g.DrawString(t, textfont, Brushes.Red, ux1, uy1)
                        If iw = 4 Then g.DrawString(t, textfont, Brushes.Cyan, ux1, uy1)
                        If iw = 5 Then g.DrawString(t, textfont, Brushes.Magenta, ux1, uy1)
                    End If
                Next ns
                '
                If ni >= 3 Then
                    ' Xpltemp(1..ni) becomes the curve for this wavelength.
                    AkimaPlot(iw, 1, ni)
                End If
            Next iw
        Next i
        g.Dispose()
        DrawP.Invalidate()
	End Sub
	
	''' <summary>
	''' Puts an image of the whole form on the clipboard. For RayInterFace 11 or 2 it also saves the
	''' image as a PNG under SavePath. It does nothing but show a message when TrialFlag is 1.
	''' </summary>
	Public Sub CopyGraph_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CopyGraph.Click
        Dim screenImg As Bitmap
        If TrialFlag = 1 Then
            If Language = "ENG" Then
                MsgBox("Not available for Unregistered uer.", , AppName)
            Else
                MsgBox("未登録版ではコピーできません。", , AppName)
            End If
            Exit Sub
        End If
        Dim FileName As String
        Clipboard.Clear()
        ' The menu is hidden and the form refreshed so the menu is gone before capture; it is
        ' shown again afterwards.
        MainMenu1.Visible = False
        Me.Refresh()
        screenImg = CaptureControl(Me)
        Clipboard.SetImage(screenImg)
        MainMenu1.Visible = True
        If RayInterFace = 11 Then
            FileName = SavePath & "\Coma.png"
        ElseIf RayInterFace = 2 Then
            FileName = SavePath & "\MultiSpot.png"
        End If
        ' For any other RayInterFace, FileName stays Nothing, so the image goes only to the
        ' clipboard.
        If FileName IsNot Nothing Then screenImg.Save(FileName, System.Drawing.Imaging.ImageFormat.Png)
        screenImg.Dispose()
        If Language = "ENG" Then
            MsgBox("Copied to clipboard.", , AppName)
        Else
            MsgBox("クリップボードに図をコピーしました", , AppName)
        End If
	End Sub
	
	''' <summary>
	''' Each activation places DrawP below a 34-px strip, fills the rest of the client area with it
	''' and redraws the whole plot.
	''' </summary>
	Private Sub AbeDrawG1_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        Dim iw As Short
        DrawP.Top = 34
        DrawP.Left = 0
        DrawP.Width = Me.ClientRectangle.Width
        DrawP.Height = Me.ClientRectangle.Height - 34
        MnuClose.Enabled = True
        CopyGraph.Enabled = True
        GraphScale.Enabled = True
        AbeDrawG1Flag = 1
        If MultiComaSpot = 0 Then
            iw = 1
            ' This order is required: PlotDYbase clears the bitmap and fixes COMscaleV, and each
            ' data method reads the scales its base method just set.
            PlotDYbase()
            PlotDYdata()
            PlotDXbase()
            PlotDXdata()
        Else
            MultiSPDbase()
            MultiSPDdata()
        End If
	End Sub
	
	''' <summary>
	''' Sets the window limits and the texts for the current mode and language, then draws once. Any
	''' error falls through to the message at L0.
	''' </summary>
	Private Sub AbeDrawG1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim iw As Short
		'
		On Error GoTo L0
		Me.TopMost = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		' The minimum height grows by 115 px per field row: NFanField 3 gives 600 × 465. It is
		' computed before the check below may change NFanField.
		Me.MinimumSize = New System.Drawing.Size(600, (120 + 115 * (NFanField)))
		Me.MaximumSize = New System.Drawing.Size(1024, 800)
        ' A lens header starting with "CASSEGR" forces a single field row and sets RayInterFace
        ' according to the language.
        If VB.Left(LensHeadder, 7) = "CASSEGR" Then
            NFanField = 1
            If VB.Left(Language, 3) = "ENG" Then
                RayInterFace = 7
            Else
                RayInterFace = 8
            End If
            iw = 1
        End If
		'
		If MultiComaSpot = 0 Then
            If Language = "ENG" Then
                Me.Text = "Ray-Intercept Curves"
                MnuClose.Text = "Close"
                CopyGraph.Text = "Copy"
                GraphScale.Text = "Scale"
            Else
                Me.Text = "収差図表示-横収差"
                MnuClose.Text = "閉じる"
                CopyGraph.Text = "コピー"
                GraphScale.Text = "表示スケール"
            End If
            iw = 1
        Else
            ' A MultiComaSpot value other than 0 or 1 keeps the existing texts but still takes the
            ' spot-diagram path below.
            If MultiComaSpot = 1 Then
                If Language = "ENG" Then
                    Me.Text = "Multiple Spot Diagram"
                    MnuClose.Text = "Close"
                    CopyGraph.Text = "Copy"
                    GraphScale.Text = "Scale"
                Else
                    Me.Text = "複数スポットダイアグラム"
                    MnuClose.Text = "閉じる"
                    CopyGraph.Text = "コピー"
                    GraphScale.Text = "表示スケール"
                End If
            End If
        End If
		AbeDrawG1Flag = 1
        ' Load draws once here, and Activated redraws again when the form becomes active.
        If MultiComaSpot = 0 Then
            iw = 1
            PlotDYbase()
            PlotDYdata()
            PlotDXbase()
            PlotDXdata()
        Else
            MultiSPDbase()
            MultiSPDdata()
        End If
		Cursor.Current = Windows.Forms.Cursors.Default
		Exit Sub
		'
L0:
		Cursor.Current = Windows.Forms.Cursors.Default
        ' A message is shown only when Err.Number is nonzero.
        If Err.Number Then
            If Language = "ENG" Then
                MsgBox("Unexpected Error（AbeDrawG1_Load)", , AppName)
            Else
                MsgBox("予期しないエラーが起こりました（AbeDrawG1_Load)", , AppName)
            End If
        End If
	End Sub
	
    ''' <summary>
    ''' When the window is in its normal state, stores its position as an offset from the main form,
    ''' then shows RayEval2G again on top.
    ''' </summary>
    Private Sub AbeDrawG1_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If WindowState = FormWindowState.Normal Then
            ' The position is stored as an offset from the main MIVIRO form.
            OutGY = Top - My.Forms.MIVIRO.Top
            OutGX = Left - My.Forms.MIVIRO.Left
            ' The offset is replaced by a fixed 50 or 30 when the form's own top or left lies near
            ' a screen edge. On a 1080-px-high screen the lower limit is 0.85·1080 = 918 px.
            If Top <= 50 Then OutGY = 50
            If Top >= Screen.PrimaryScreen.Bounds.Height * 0.85 Then OutGY = 50
            If Left <= 30 Then OutGX = 30
            If Left >= Screen.PrimaryScreen.Bounds.Width * 0.85 Then OutGX = 30
        End If
        ' RayEval2G is shown in every window state, not just Normal.
        RayEval2G.Show()
        RayEval2G.TopMost = True
    End Sub
	
	''' <summary>
	''' Opens a scale dialog 50 px down and to the right of this form. RayInterFace 11 opens
	''' AbeDrawOption after setting the graph flags, and 2 opens EntryDialog with iEntryDialog 21;
	''' other values do nothing.
	''' </summary>
	Public Sub GraphScale_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GraphScale.Click
		If RayInterFace = 11 Then
			AbeDrawG1Flag = 1
			AbeDrawG2Flag = 0
			GraphReportFlag = 0
			GraphInterface = 0
			' The form is disabled while the dialog is open, and nothing in this class enables it
			' again.
			Me.Enabled = False
			Me.StartPosition = Windows.Forms.FormStartPosition.Manual
			AbeDrawOption.Top = (Me.Top + 50)
			AbeDrawOption.Left = (Me.Left + 50)
			AbeDrawOption.Show()
			AbeDrawOption.TopMost = True
		ElseIf RayInterFace = 2 Then 
			Me.Enabled = False
			iEntryDialog = 21
			Me.StartPosition = Windows.Forms.FormStartPosition.Manual
			EntryDialog.Top = (Me.Top + 50)
			EntryDialog.Left = (Me.Left + 100)
			EntryDialog.Show()
			EntryDialog.TopMost = True
		End If
	End Sub
	
	Public Sub MnuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuClose.Click
		Me.Close()
	End Sub

    Private Sub AbeDrawG1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim iw As Short
    End Sub

    ''' <summary>
    ''' Resizing reruns the same layout and full redraw as Activated. PlotDYbase and MultiSPDbase
    ''' rebuild the bitmap at the new size before drawing.
    ''' </summary>
    Private Sub AbeDrawG1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim iw As Short
        DrawP.Top = 34
        DrawP.Left = 0
        DrawP.Width = Me.ClientRectangle.Width
        DrawP.Height = Me.ClientRectangle.Height - 34
        MnuClose.Enabled = True
        CopyGraph.Enabled = True
        GraphScale.Enabled = True
        If MultiComaSpot = 0 Then
            iw = 1
            PlotDYbase()
            PlotDYdata()
            PlotDXbase()
            PlotDXdata()
        Else
            MultiSPDbase()
            MultiSPDdata()
        End If

    End Sub
	
End Class
