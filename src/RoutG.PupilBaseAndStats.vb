' Draws spot-diagram output for the RoutG form: the ray dots of one wavelength, the RMS spot
' statistics with an optional Airy circle, and the header text panel beside the pupil base. The
' dot and Airy-circle code map data to pixels with the shared DEFINI mapping (as_xzero, as_yzero,
' as_xsca, as_ysca), and PlotPupilBase_Form writes that origin and the data limits, so calling it
' moves what the other routines draw afterwards. FormOrPicFlag sends PlotPupilBase and PlotSPDbase
' to either the Form or the PictureBox variant. The shared iWave field picks the wavelength to
' plot and is also used as a loop counter in the header code.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Drawing.Drawing2D
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class RoutG
    Inherits System.Windows.Forms.Form

    Private Sub PlotSPDdata_PicBox()
        '-----------------------------------------------------------------------------
        'Plot a dot of Spot Diagram on the PictureBox
        'CAUTION: 2002/8/22 From Rita-MIVIRO-Win ver.4.00
        '-----------------------------------------------------------------------------
        'Turn on Data output switch of OutP
        Dim g2 As Graphics = DEFINI.AutoRedraw(OutP)
        Dim n As Integer 'Loop counter
        Dim F1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim iBrush As New SolidBrush(Color.Black)
        Dim FontSiz As New SizeF
        'Color switch of dot R,G,B,C,M
        If (iWave = 1) Then
            iBrush.Color = Color.DarkGreen
        ElseIf (iWave = 2) Then
            iBrush.Color = Color.Blue
        ElseIf (iWave = 3) Then
            iBrush.Color = Color.Red
        ElseIf (iWave = 4) Then
            iBrush.Color = Color.Cyan
        ElseIf (iWave = 5) Then
            iBrush.Color = Color.Magenta
        End If
        Dim tx, ty As Single
        Dim F2 As New Font("ＭＳ 明朝", 5, FontStyle.Regular)
        Dim iw, iSPD As Integer, Width, Height As Double, cWaveNbr As String
        ' Only the pass where iw equals iWave draws anything, so an iWave outside 1..Nwave draws
        ' nothing.
        For iw = 1 To DEFINI.Nwave
            If (iw = iWave) Then
                iSPD = NSPDsave(iWave)
                For n = 1 To iSPD
                    ' Only entries whose SPDtran is zero are plotted; any other value skips that
                    ' ray.
                    If (SPDtran(n, iWave) = 0) Then
                        cWaveNbr = iWave.ToString("0")
                        FontSiz = g2.MeasureString(cWaveNbr, F2)
                        Width = FontSiz.Width
                        Height = FontSiz.Height
                        tx = DEFINI.as_xzero + SPDXsave(n, iWave) * DEFINI.as_xsca - Width * 0.5
                        ty = DEFINI.as_yzero - SPDYsave(n, iWave) * DEFINI.as_ysca - Height * 0.5
                        g2.DrawString(cWaveNbr, F2, iBrush, tx, ty)

                        tx = DEFINI.as_xzero - SPDXsave(n, iWave) * DEFINI.as_xsca - Width * 0.5
                        ty = DEFINI.as_yzero - SPDYsave(n, iWave) * DEFINI.as_ysca - Height * 0.5
                        g2.DrawString(cWaveNbr, F2, iBrush, tx, ty)
                    End If
                Next n
            End If
        Next iw
        g2.Dispose()
        F1.Dispose()
        F2.Dispose()
        iBrush.Dispose()
        'Plot the text on the Stock Form
        OutP.Invalidate()
        Exit Sub
    End Sub

    Private Sub PlotStatSpd_PicBox()
        'Plot Statistical point of Spot diagram on the PictureBox -Plot2.Form
        'Calculated by  RMSspdMeasure   1999/10/26
        Dim g1 As Graphics = DEFINI.AutoRedraw(OutP)
        Dim F1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim iBrush As New SolidBrush(Color.Black)
        Dim FontSiz As New SizeF
        'Centroid mebrel on the screen
        Dim cx, t1 As Double, cx1, cy1 As String
        Dim Width, Height, ix, iy As Double
        cx = SPDR(0)
        ' Number rule used for each value here: zero prints as 0.00000; |x| of 1000 or more, or
        ' under 0.001, prints as 0.000E+00; anything else prints fixed. Example: 0.00042 gives
        ' 4.200E-04, and 0.0123 gives 0.01230.
        If System.Math.Abs(cx) = 0.0# Then
            cx1 = cx.ToString("0.00000")
        Else
            If System.Math.Abs(cx) >= 1000.0# Or System.Math.Abs(cx) < 1.0E-03 Then
                cx1 = cx.ToString("0.000E+00")
            Else
                cx1 = cx.ToString("0.00000")
            End If
        End If
        If (Language = "ENG") Then
            cy1 = "RMS Spot Radius R=" + cx1 + " Ry="
        Else
            cy1 = "RMSスポット半径 R=" + cx1 + " Ry="
        End If
        cx = SPDY(0)
        If System.Math.Abs(cx) = 0.0# Then
            cx1 = cx.ToString("0.00000")
        Else
            If System.Math.Abs(cx) >= 1000.0# Or System.Math.Abs(cx) < 1.0E-03 Then
                cx1 = cx.ToString("0.000E+00")
            Else
                cx1 = cx.ToString("0.00000")
            End If
        End If
        cy1 = cy1 + cx1 + " Rx="
        cx = SPDX(0)
        If System.Math.Abs(cx) = 0.0# Then
            cx1 = cx.ToString("0.00000")
        Else
            If System.Math.Abs(cx) >= 1000.0# Or System.Math.Abs(cx) < 1.0E-03 Then
                cx1 = cx.ToString("0.000E+00")
            Else
                cx1 = cx.ToString("0.00000")
            End If
        End If
        cy1 = cy1 + cx1

        FontSiz = g1.MeasureString(cy1, F1)
        Width = FontSiz.Width
        Height = FontSiz.Height
        ' The left margin is one text height, and the rows sit at OutP.Height minus 3, 2 and 1
        ' text heights.
        ix = Height
        iy = OutP.Height - Height * 3.0#
        iBrush.Color = Color.Black
        g1.DrawString(cy1, F1, iBrush, ix, iy)
        'Put Centroid of spot
        t1 = SPDYcent(0) - DEFINI.ChiefMemory(1)
        cx1 = t1.ToString("0.00000")
        If (Language = "ENG") Then
            cy1 = "Spot Centroid(DY,DX)=(" + cx1 + ",0.00000) "
        Else
            cy1 = "スポット重心 (DY,DX)=(" + cx1 + ",0.00000) "
        End If
        ix = Height
        iy = OutP.Height - Height * 2.0#
        g1.DrawString(cy1, F1, iBrush, ix, iy)

        'Put Airy Disk radious
        cx = DiffLimit(1)
        'Diffraction limitation
        If System.Math.Abs(cx) = 0.0# Then
            cx1 = cx.ToString("0.00000")
        Else
            If System.Math.Abs(cx) >= 1000.0# Or System.Math.Abs(cx) < 1.0E-03 Then
                cx1 = cx.ToString("0.000E+00")
            Else
                cx1 = cx.ToString("0.00000")
            End If
        End If
        If (Language = "ENG") Then
            cy1 = "Airy Disc Radius = " + cx1
        Else
            cy1 = "エアリーディスク半径 = " + cx1
        End If
        ' The height for the last row comes from measuring the number string alone, not the full
        ' label.
        FontSiz = g1.MeasureString(cx1, F1)
        Width = FontSiz.Width
        Height = FontSiz.Height
        'Airy Disk
        iBrush.Color = Color.Black
        ix = Height
        iy = OutP.Height - Height
        g1.DrawString(cy1, F1, iBrush, ix, iy)
        iBrush.Color = Color.Black
        ' The bounding box starts one radius left of and above the origin and is two radii wide,
        ' each scaled to pixels. Example: cx = 0.002 and as_xsca = 10000 give a box 20 px left of
        ' the origin and 40 px wide.
        If (IAiryDisk = 1) Then
            Dim xs1, ys1, xs2, ys2 As Single
            xs1 = DEFINI.as_xzero - cx * DEFINI.as_xsca
            ys1 = DEFINI.as_yzero - cx * DEFINI.as_ysca
            xs2 = cx * 2 * DEFINI.as_xsca
            ys2 = cx * 2 * DEFINI.as_ysca
            g1.DrawEllipse(Pens.Red, xs1, ys1, xs2, ys2)
        End If
        g1.Dispose()
        F1.Dispose()
        iBrush.Dispose()
        'Plot the text on the Stock Form
        OutP.Invalidate()
        Exit Sub
    End Sub

    ''' <summary>
    ''' FormOrPicFlag 0 picks the Form variant and any other value picks the picture box. The scales
    ''' are passed ByRef so the chosen variant can return them.
    ''' </summary>
    Private Sub PlotPupilBase(ByRef outq_ysca As Object, ByRef outq_xsca As Object)
        '-----------------------------------------------------------------------------
        'Draws pupil base of spot diagram on the screen
        'CAUation!!!   1999/10/23

        '-----------------------------------------------------------------------------
        'Here, DEFINI.as_xzero, DEFINI.as_yzero, is origin of the graphic panel.
        'CAUation:   2000 7/3 From Rita-MIVIRO-Win ver.2.11
        '------------------------------------------------------------------------------
        If (FormOrPicFlag = 0) Then
            PlotPupilBase_Form(outq_ysca, outq_xsca)
        Else
            PlotPupilBase_PicBox(outq_ysca, outq_xsca)
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Sets the origin, data limits and a common scale for the pupil plot, then writes the header
    ''' rows down the right half of the form. Each row starts at x = i1 + h/2 and is one text height
    ''' below the previous row. The legend is written at the bottom.
    ''' </summary>
    Private Sub PlotPupilBase_Form(ByRef outq_ysca As Object, ByRef outq_xsca As Object)
        'Draws pupil base of spot diagram on the Form
        '          with pupil mebrel on the Form
        ' Calculated by  RMSspdMeasure   1999/10/26
        Dim i As Short 'loop counter
        'Turn on Data output switch of OutQ
        Dim g1 As Drawing.Graphics = Me.CreateGraphics()
        Dim F1 As New Font("ＭＳ 明朝", 9, FontStyle.Regular)
        Dim iBrush As New SolidBrush(System.Drawing.Color.Black)
        Dim FontSiz As New SizeF

        'Data and Screen parameter
        'Temporary data in meter order
        Dim xc, ty As Double, wt As Double
        Dim i1, j1 As Single
        Dim tx1, tx2, tx3, tx4 As Double
        Dim LensName, tx7, h6, xc2 As String
        wt = DEFINI.Clap(1)
        ' i1 is half the client width and j1 is the height below a 34-pixel top band. The origin
        ' goes three-quarters of the way across and 60% of the way down that band.
        i1 = (Me.ClientRectangle.Width) * 0.5#
        j1 = Me.ClientRectangle.Height - 34
        i = 0
        DEFINI.as_xzero = i1 * 0.5 * 3.0#
        DEFINI.as_yzero = j1 * 0.6 + 34
        DEFINI.as_xdmin = -PupilRadius
        DEFINI.as_xdmax = PupilRadius
        DEFINI.as_ydmin = -PupilRadius
        DEFINI.as_ydmax = PupilRadius
        ' Pupil scale is 60% of half the width, or 50% of j1, over the pupil diameter, and the
        ' smaller one is used for both axes so a circle stays round. Example: an 800 x 634 client
        ' with PupilRadius 10 gives i1 = 400, j1 = 600, x scale 240/20 = 12 and y scale 300/20 =
        ' 15, so both become 12.
        outq_xsca = (i1 * 0.6) / (DEFINI.as_xdmax - DEFINI.as_xdmin)
        outq_ysca = (j1 * 0.5) / (DEFINI.as_ydmax - DEFINI.as_ydmin)
        If (outq_ysca >= outq_xsca) Then
            outq_ysca = outq_xsca
        Else
            outq_xsca = outq_ysca
        End If
        tx1 = (i1 * 0.1) / outq_xsca
        tx3 = DEFINI.as_yzero - DEFINI.as_ydmin * outq_ysca
        tx4 = DEFINI.as_yzero - DEFINI.as_ydmax * outq_ysca
        tx2 = DEFINI.as_xzero + DEFINI.as_xdmin * outq_xsca
        xc = DEFINI.as_xzero + DEFINI.as_xdmax * outq_xsca

        'Put Lens name
        Dim s4, w, h As Double, wx, wy As Single
        ' Only the first 60 characters of the lens header are shown.
        Dim h1 As String = Mid(DEFINI.LensHeadder, 1, 60)
        FontSiz = g1.MeasureString(h1, F1)
        w = FontSiz.Width
        h = FontSiz.Height
        wx = h * 0.5 + i1
        wy = h * 0.5 + 34
        g1.DrawString(h1, F1, System.Drawing.Brushes.Black, wx, wy)

        'Change from Me.Print into using g2.DrawString method
        If (Language = "ENG") Then
            h1 = "  ***** Spot Diagram generation data *****"
        Else
            h1 = "  ***** スポットダイヤグラム生成データ *****"
        End If
        FontSiz = g1.MeasureString(h1, F1)
        w = FontSiz.Width
        h = FontSiz.Height
        wy = wy + h
        wx = h * 0.5 + i1
        g1.DrawString(h1, F1, System.Drawing.Brushes.Black, wx, wy)

        ' Here the scientific-notation test uses <= 0.001, so exactly 0.001 prints as 1.000E-03.
        ' The picture box statistics print that value fixed.
        ty = DEFINI.RayObjYV
        If ty = 0 Then
            h6 = VB6.Format(ty, "0.000")
        Else
            If (Abs(ty) >= 1000#) Or (Abs(ty) <= 0.001) Then
                h6 = VB6.Format(ty, "0.000E+00")
            Else
                h6 = VB6.Format(ty, "0.000")
            End If
        End If
        ' Only the height is used here, to step down to the next row.
        FontSiz = g1.MeasureString(h1, F1)
        s4 = FontSiz.Width
        h = FontSiz.Height
        wy = wy + h
        wx = h * 0.5 + i1
        ' A |Th(0)| of 1E8 or more switches the field label from mm to degrees. With RayAiming 1
        ' in that case the angle is simply FANG times the fraction.
        If ((RayAiming = 1) And (Abs(DEFINI.Th(0)) >= 100000000.0#)) Then
            If (Language = "ENG") Then
                h6 = "Frac field angle =" & h6 & "(" & VB6.Format(FANG * ty, "0.000") & "deg)"
            Else
                h6 = "半画角比率＝" & h6 & "(" & VB6.Format(FANG * ty, "0.000") & "度)"
            End If
        Else
            ' For a finite object the height is SCY0 times the fraction, in mm. Otherwise the
            ' angle is atan(fraction * tan FANG) in degrees. Example: FANG 20 and fraction 0.5
            ' give atan(0.18199), about 10.31 deg, not 10.
            xc = SCY0 * DEFINI.RayObjYV
            If Abs(DEFINI.Th(0)) >= 100000000.0# Then
                'Equal Image Ht. Angular diameter
                xc = Atan(DEFINI.RayObjYV * Tan(FANG / 180 * Pi()))
                xc = xc * 180.0# / Pi()
            End If
            If xc = 0.0# Then
                xc2 = VB6.Format(xc, "0.000")
            Else
                If (Abs(xc) >= 1000.0#) Or (Abs(xc) <= 0.001) Then
                    xc2 = VB6.Format(xc, "0.000E+00")
                Else
                    xc2 = VB6.Format(xc, "0.000")
                End If
            End If
            If (Language = "ENG") Then
                If Abs(DEFINI.Th(0)) < 100000000.0# Then
                    h6 = "Frac Obj Ht = " & h6 & "(" & xc2 & "mm) "
                Else
                    h6 = "Frac Obj Ht = " & h6 & "(" & xc2 & "deg) "
                End If
            Else
                If Abs(DEFINI.Th(0)) < 100000000.0# Then
                    h6 = "物体高比率＝" & h6 & "(" & xc2 & "mm) "
                Else
                    h6 = "物体高比率＝" & h6 & "(" & xc2 & "度) "
                End If
            End If
        End If
        'Change from Me.Print into using g2.DrawString method
        xc = DEFINI.ChiefMemory(1)
        If xc = 0 Then
            h1 = VB6.Format(xc, "0.000")
        Else
            If (Abs(xc) >= 1000.0#) Or (Abs(xc) <= 0.001) Then
                h1 = VB6.Format(xc, "0.000E+00")
            Else
                h1 = VB6.Format(xc, "0.000")
            End If
        End If
        FontSiz = g1.MeasureString(h1, F1)
        s4 = FontSiz.Width
        h = FontSiz.Height
        If (Language = "ENG") Then
            h1 = h6 & "Chief Ray Hight =" & h1
        Else
            h1 = h6 & "  主光線像高＝" & h1
        End If
        'Change from Me.Print into using g1.DrawString method
        g1.DrawString(h1, F1, System.Drawing.Brushes.Black, wx, wy)
        'Enterance Pupil -output on the Form
        If ASTOP > 0 Then
            PupilPosition = EntPupil
            xc = PupilPosition
            If xc = 0 Then
                LensName = VB6.Format(xc, "0.000")
            Else
                If Abs(xc) < 0.001 Or Abs(xc) >= 1000 Then
                    LensName = VB6.Format(xc, "0.000E+00")
                Else
                    LensName = VB6.Format(xc, "0.0000")
                End If
            End If
            PupilShift = PlaneYeCt1
            xc = PupilShift
            If xc = 0 Then
                tx7 = VB6.Format(xc, "0.000")
            Else
                If Abs(xc) < 0.001 Or Abs(xc) >= 1000 Then
                    tx7 = VB6.Format(xc, "0.000E+00")
                Else
                    tx7 = VB6.Format(xc, "0.0000")
                End If
            End If
            If (Language = "ENG") Then
                h1 = "Ent Pupil：Srf.1 to " & LensName & ", Y-shift " & tx7
            Else
                h1 = "入射瞳位置：第1面より" & LensName & "、Y方向シフト " & tx7
            End If
        Else
            If (Language = "ENG") Then
                h1 = "Invalid STOP surface"
            Else
                h1 = "参照面は第1面"
            End If
        End If
        'Change from Me.Print into using g1.DrawString method
        wy = wy + h
        wx = h * 0.5 + i1
        g1.DrawString(h1, F1, System.Drawing.Brushes.Black, wx, wy)
        If (Language = "ENG") Then
            h1 = "   Wavelength"
        Else
            h1 = "       波  長"
        End If
        FontSiz = g1.MeasureString(h1, F1)
        s4 = FontSiz.Width
        h = FontSiz.Height
        ' Using the shared iWave as the loop counter leaves it at Nwave + 1 when this method
        ' returns. Code that relies on iWave, such as the dot plot's colour and wavelength choice,
        ' needs it set again.
        For iWave = 1 To DEFINI.Nwave
            h6 = VB6.Format(WaveLen(iWave), "0.00000")
            ' Each wavelength column is right-aligned in 8 characters, so the rows below line up
            ' under it.
            h1 = h1 & h6.PadLeft(8)
        Next iWave
        wy = wy + h
        g1.DrawString(h1, F1, System.Drawing.Brushes.Black, wx, wy)
        wy = wy + h
        wx = h * 0.5 + i1
        If (Language = "ENG") Then
            h1 = "       Weight"
        Else
            h1 = "     波長荷重"
        End If
        For iWave = 1 To DEFINI.Nwave
            h6 = VB6.Format(WaveWgt(iWave), "0.00000")
            h1 = h1 & h6.PadLeft(8)
        Next iWave
        g1.DrawString(h1, F1, System.Drawing.Brushes.Black, wx, wy)
        Dim n As Integer, nn As Integer
        If (Language = "ENG") Then
            h1 = "Incident rays"
        Else
            h1 = " 入射光線本数"
        End If
        wy = wy + h
        wx = h * 0.5 + i1
        For iWave = 1 To DEFINI.Nwave
            ' Counts are doubled to match the mirrored half-pupil plot. When SPDwaveNbr is
            ' nonzero, only that wavelength shows a count and the others show 0.
            n = Npupili(iWave) * 2
            If (SPDwaveNbr <> 0) And (iWave <> SPDwaveNbr) Then
                n = 0
            End If
            h6 = VB6.Format(n, "####0")
            h1 = h1 & h6.PadLeft(8)
        Next iWave
        g1.DrawString(h1, F1, System.Drawing.Brushes.Black, wx, wy)
        If (Language = "ENG") Then
            h1 = "  Trans. rays"
        Else
            h1 = " 全系透過本数"
        End If
        wy = wy + h
        wx = h * 0.5 + i1
        For iWave = 1 To DEFINI.Nwave
            n = Npupilii(iWave) * 2
            If (SPDwaveNbr <> 0) And (iWave <> SPDwaveNbr) Then
                n = 0
            End If
            h6 = VB6.Format(n, "####0")
            h1 = h1 & h6.PadLeft(8)
        Next iWave
        g1.DrawString(h1, F1, System.Drawing.Brushes.Black, wx, wy)

        If (Language = "ENG") Then
            h1 = "  Trans. rate"
        Else
            h1 = " 全系透過比率"
        End If
        wy = wy + h
        wx = h * 0.5 + i1
        For iWave = 1 To DEFINI.Nwave
            xc = 0.0#
            nn = Npupili(iWave)
            If (SPDwaveNbr <> 0) And (iWave <> SPDwaveNbr) Then
                nn = 0
            End If
            ' The ratio uses the undoubled counts, so the factor of two cancels. nn of zero leaves
            ' the rate at 0 instead of dividing. Example: 180 transmitted of 200 gives 0.900.
            If nn <> 0 Then xc = Npupilii(iWave) / nn
            If xc = 0 Then
                h6 = VB6.Format(xc, "0.000")
            Else
                If (Abs(xc) >= 1000.0#) Or (Abs(xc) <= 0.001) Then
                    h6 = VB6.Format(xc, "0.000E+00")
                Else
                    h6 = VB6.Format(xc, "0.000")
                End If
            End If
            h1 = h1 & h6.PadLeft(8)
        Next iWave
        g1.DrawString(h1, F1, System.Drawing.Brushes.Black, wx, wy)
        '暫定
        Dim h2, h3, h4, h5 As String 'Treat Japanese characters
        If (Language = "ENG") Then
            h3 = "  X  Blocked before STOP"
            h4 = "  +  Blocked after STOP"
            h2 = "O Transmitted"
            h5 = "  ＋ Blocked"
        Else
            h3 = "  × 絞り面前に不透過"
            h4 = "  ＋ 絞り面以後に不透過"
            h2 = "０ 全系透過"
            h5 = "  ＋ 途中面で不透過"
        End If
        ' The legend sits one text height above j1. Without a stop, it shows transmitted and
        ' blocked. With a stop, it shows blocked-after-stop in magenta and blocked-before-stop in
        ' red, each placed after the measured width of the previous item.
        If (ASTOP = 0) Then
            'Change from Me.Print into using g2.DrawString method
            wy = j1 - h
            wx = h * 0.5 + i1
            g1.DrawString(h2, F1, System.Drawing.Brushes.DarkGreen, wx, wy)
            FontSiz = g1.MeasureString(h2, F1)
            w = FontSiz.Width
            h = FontSiz.Height
            wx = wx + w
            g1.DrawString(h5, F1, System.Drawing.Brushes.Magenta, wx, wy)
        Else
            'Change from Me.Print into using g2.DrawString method
            wy = j1 - h
            wx = h * 0.5 + i1
            g1.DrawString(h2, F1, System.Drawing.Brushes.DarkGreen, wx, wy)
            FontSiz = g1.MeasureString(h2, F1)
            w = FontSiz.Width
            h = FontSiz.Height
            wx = wx + w
            g1.DrawString(h4, F1, System.Drawing.Brushes.Magenta, wx, wy)
            FontSiz = g1.MeasureString(h4, F1)
            w = FontSiz.Width
            h = FontSiz.Height
            wx = wx + w
            g1.DrawString(h3, F1, System.Drawing.Brushes.Red, wx, wy)

        End If
        g1.Dispose() 'Generate Graphic images
        F1.Dispose()
        iBrush.Dispose()
        'Plot the text on the Stock Form
        OutQ.Invalidate()
        Exit Sub
    End Sub


    ''' <summary>
    ''' FormOrPicFlag 0 draws the pupil outline and mesh on the form; any other value draws them on
    ''' the picture box.
    ''' </summary>
    Private Sub PlotSPDbase()
        '-----------------------------------------------------------------------------
        'Sub routine for drawing pupil mebrel and pupil mesh
        ' Called  by subroutine spdMeasure
        '-----------------------------------------------------------------------------
        If (FormOrPicFlag = 0) Then
            PlotSPDbase_Form()
        Else
            PlotSPDbase_PicBox()
        End If
        Exit Sub
    End Sub
End Class
