' Draws a through-focus spot diagram for several fields: one row per field (MSPDobj rows) and
' seven columns, one for each defocus of SPDstepV times -3 through +3. MultiSPDbase_DrawT clears
' the DrawT bitmap, derives a common plot scale from the saved ray data, and draws the header, the
' labels and an axis cross in each cell. MultiSPDdata_DrawT then draws the ray hits over that same
' bitmap, and MultiSPDdata_DrawU draws the same hits on DrawU. The data routines read Pic_width,
' Pic_height, as_xsca and as_ysca without setting them, so they depend on the values a prior
' MultiSPDbase_DrawT call leaves behind. Ray data come from the shared SaveSPD arrays, indexed by
' field, wavelength and ray, with NiSave giving the ray count for each field and wavelength.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form


#Region "MultiSPDbase_DrawT"
	''' <summary>
	''' Clears DrawT and draws the frame that the spot data is plotted into: the scale bar, the
	''' image-position and defocus headings, the field labels for each row, and an axis cross in
	''' each of the seven cells per row.
	''' </summary>
	Private Sub MultiSPDbase_DrawT()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Name:MultiSPDbase_DrawT()
        'Content:多色スポットダイアグラム表示
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        If DrawT.Image Is Nothing Then
            ' The bitmap is created only when none exists, at the current client size, so a later
            ' resize keeps drawing into the old bitmap.
            DrawT.Image = New Bitmap(DrawT.ClientRectangle.Width, DrawT.ClientRectangle.Height)
        End If

        Dim i, j, m, n As Short
        Dim xo_movex As Double
        Dim xpos, ypos, xpos2, ypos2 As Single
        Dim as_yupper, as_ylower, as_xdleft, as_xdright As Double
        Dim xiv As Double
        Dim x_txt, y_txt As Single
        Dim xiq As Double
        Dim Nn1 As Short
        Dim NcharX As Double
        Dim NcharY As Double
        Dim ItemName As String
        Dim LimitX As String
        Dim g As System.Drawing.Graphics
        g = System.Drawing.Graphics.FromImage(DrawT.Image)

        Dim font As New System.Drawing.Font("ＭＳ 明朝", 9.0F, System.Drawing.FontStyle.Regular)
        Dim brush As New System.Drawing.SolidBrush(Color.Black)
        Dim sizef As New System.Drawing.SizeF

        Nn1 = 0

        ' The 160 px left margin holds the field labels, and the rest of the width is split into
        ' seven defocus columns; the height less 80 px is split into one row per field, e.g. 860 x
        ' 680 with 4 fields gives 100 x 150 px cells.
        Pic_width = (DrawT.ClientRectangle.Width - 160) * 1 / 7
        Pic_height = (DrawT.ClientRectangle.Height - 80) / NMinterface.MSPDobj

        ' Any run-time error from here on jumps to the handler, which restores the cursor,
        ' releases the drawing objects and shows a message.
        On Error GoTo DrawMultiSPD_Error

        Cursor.Current = Cursors.WaitCursor

        as_xdmin = 0
        as_xdmax = 0
        as_ydmin = 0
        as_ydmax = 0


        ' Scans every stored ray of every field and wavelength for the largest |X| and the largest
        ' |Y - chief Y|, which give the half-extent of the widest spot.
        For j = 1 To MSPDobj
            For i = 1 To Nwave
                For n = 1 To NiSave(j, i)
                    xo_movex = (Math.Abs(SaveSPDX(j, i, n)))
                    If as_xdmax < xo_movex Then
                        as_xdmax = xo_movex
                    Else
                        If as_xdmin > xo_movex Then
                            as_xdmin = xo_movex
                        End If
                    End If
                    xo_movex = (Math.Abs(SaveSPDY(j, i, n) - SaveSPDchiefY(j)))
                    If as_ydmax < xo_movex Then
                        as_ydmax = xo_movex
                    Else
                        If as_ydmin > xo_movex Then
                            as_ydmin = xo_movex
                        End If
                    End If
                Next n
            Next i
        Next j

        ' The lower bounds are set to the negatives of the upper ones, so the plotting range is
        ' symmetric about the chief ray.
        as_xdmin = -as_xdmax
        as_ydmin = -as_ydmax
        ' A zero SpdPlotScale means auto-scale: take the larger half-extent and map it to 35% of a
        ' column width, so the axes span 70% of a cell; e.g. an extent of 0.02 with Pic_width 100
        ' gives 35 / 0.02 = 1750 px per unit. The result is stored in SpdPlotScale, so later calls
        ' reuse it until it is set back to 0.
        If 0 = SpdPlotScale Then  '+++++5/2004 
            SpdPlotScale = as_xdmax
            If as_ydmax >= as_xdmax Then
                SpdPlotScale = as_ydmax
            End If
            If 0 < SpdPlotScale Then
                as_xsca = (Pic_width * 0.35) / SpdPlotScale
            Else
                ' When every spot lies exactly on its chief ray, the extent is 0; the scale is
                ' then forced to 0 instead of dividing by zero, and every axis and point collapses
                ' onto its cell centre.
                as_xsca = 0
            End If
            ' Using the same scale on both axes keeps the spot shapes undistorted.
            as_ysca = as_xsca
        Else
            ' A nonzero SpdPlotScale is a fixed scale and is used as given.
            as_xsca = (Pic_width * 0.35) / SpdPlotScale
            as_ysca = as_xsca
        End If

        'Setup y minimum and maximum & x minimum and maximum
        as_yupper = as_yzero - (as_ydmin * as_ysca)
        as_ylower = as_yzero - (as_ydmax * as_ysca)
        as_xdleft = as_xzero + (as_xdmin * as_xsca)
        as_xdright = as_xzero + (as_xdmax * as_xsca)

        ' Wipes the whole bitmap, so MultiSPDdata_DrawT must be drawn after this call or its
        ' points are erased.
        g.Clear(Color.White)

        ItemName = Mid(LensHeadder, 1, 60)

        ' The header text is only measured here, and its height sets the vertical position of the
        ' scale bar.
        sizef = g.MeasureString(ItemName, font)
        NcharX = sizef.Width
        NcharY = sizef.Height
        x_txt = 10
        y_txt = 10

        ' Puts the scale bar's origin at the centre of the fourth column (zero defocus), one text
        ' line down from the top.
        as_xzero = 160 + (Pic_width * 3) + (Pic_width * 0.5) 'half of the image area
        as_yzero = NcharY   'bottom of text

        xpos = as_xzero
        ypos = as_yzero - (NcharY * 0.2)
        xpos2 = as_xzero
        ypos2 = as_yzero + (NcharY * 0.2)
        g.DrawLine(Pens.Black, xpos, ypos, xpos2, ypos2)

        ' The end tick sits SpdPlotScale units from the origin, so the bar has the same length as
        ' each half of a cell's axis cross.
        xpos = as_xzero + (SpdPlotScale * as_xsca)
        ypos = as_yzero - (NcharY * 0.2)
        xpos2 = as_xzero + (SpdPlotScale * as_xsca)
        ypos2 = as_yzero + (NcharY * 0.2)
        g.DrawLine(Pens.Black, xpos, ypos, xpos2, ypos2)

        xpos = as_xzero
        ypos = as_yzero
        xpos2 = (as_xzero + SpdPlotScale * as_xsca)
        ypos2 = as_yzero
        g.DrawLine(Pens.Black, xpos, ypos, xpos2, ypos2)
        ' The label gives the bar's length in exponent form and is placed just right of the bar,
        ' centred vertically on it.
        ItemName = VB6.Format(System.Math.Abs(SpdPlotScale), "0.000E+00")
        sizef = g.MeasureString(ItemName, font)
        NcharX = sizef.Width
        NcharY = sizef.Height
        x_txt = xpos2 + (NcharY * 0.2)
        y_txt = ypos2 - (NcharY * 0.5)
        g.DrawString(ItemName, font, Brushes.Black, x_txt, y_txt)

        If "ENG" = Language Then
            LimitX = "Image position："
        Else
            LimitX = "像面評価基準位置："
        End If

        ' When Th(Msurf) is negative, its formatted value already starts with a minus sign, so the
        ' plus is left out; e.g. 10.000 and -0.050 show as "10.000-0.050".
        If 0 <= Th(Msurf) Then
            LimitX = LimitX & "TH(" & Msurf - 1 & ")+TH(" & Msurf & ")" & " = " & VB6.Format(Th(Msurf - 1), "0.000") & "+" & VB6.Format(Th(Msurf), "0.000")
        Else
            LimitX = LimitX & "TH(" & Msurf - 1 & ")+TH(" & Msurf & ")" & "=" & VB6.Format(Th(Msurf - 1), "0.000") & VB6.Format(Th(Msurf), "0.000")
        End If
        sizef = g.MeasureString(LimitX, font)
        NcharX = sizef.Width
        NcharY = sizef.Height
        x_txt = 10.0
        ' y_txt still holds the scale label's row, so this text shares the line with the scale
        ' bar.
        g.DrawString(LimitX, font, Brushes.Black, x_txt, y_txt)

        If "ENG" = Language Then
            ItemName = "Focus Shift"
        Else
            ItemName = "デフォーカス量"
        End If
        sizef = g.MeasureString(ItemName, font)
        NcharX = sizef.Width
        NcharY = sizef.Height
        x_txt = 10.0
        ' Moves down one text line; the defocus column headings below stay on this same row.
        y_txt = y_txt + NcharY
        g.DrawString(ItemName, font, Brushes.Black, x_txt, y_txt)

        ' Column m shows the defocus SPDstepV*(m-4), i.e. -3 to +3 steps, centred over its column;
        ' e.g. SPDstepV 0.05 gives -0.15, -0.10 ... 0.15.
        For m = 1 To 7
            xiq = SPDstepV * (m - 4)
            If 0 = xiq Then
                LimitX = VB6.Format(xiq, "0.00")
            Else
                ' Values of 100 or more, or 0.01 or less in magnitude, use exponent form, e.g.
                ' 0.005 shows as "5.0E-03"; the limits are inclusive, so 0.01 itself is shown in
                ' exponent form too.
                If Math.Abs(xiq) >= 100 Or Math.Abs(xiq) <= 0.01 Then
                    LimitX = VB6.Format(xiq, "0.0E+00")
                Else
                    LimitX = VB6.Format(xiq, "0.00")
                End If
            End If

            sizef = g.MeasureString(LimitX, font)
            NcharX = sizef.Width
            NcharY = sizef.Height
            x_txt = 160 + Pic_width * (m - 1) + (Pic_width * 0.5) - (NcharX * 0.5)
            y_txt = y_txt

            g.DrawString(LimitX, font, Brushes.Black, x_txt, y_txt)

        Next m

        ' Labels each field row with its field fraction, its object height or angle, and its
        ' chief-ray image height.
        For j = 1 To MSPDobj
            xiv = SPDobjYV(j)

            If 0 = xiv Then
                LimitX = VB6.Format(xiv, "0.000")
            Else
                If Math.Abs(xiv) >= 1000 Or Math.Abs(xiv) <= 0.001 Then
                    LimitX = VB6.Format(xiv, "0.000E+00")
                Else
                    LimitX = VB6.Format(xiv, "0.000")
                End If
            End If
            sizef = g.MeasureString(LimitX, font)
            NcharX = sizef.Width
            NcharY = sizef.Height
            x_txt = 10.0

            ' The labels start two text lines above the row centre, which is the same 60 +
            ' (j-1)*Pic_height + Pic_height/2 used for the axis crosses below.
            y_txt = (60 + (j - 1) * Pic_height) + (Pic_height * 0.5) - (NcharY * 2)

            ' With RayAiming 1 and |Th(0)| of 1e8 or more, the field is taken as a fraction of the
            ' angle FANG and scaled linearly, e.g. 0.5 with FANG 20 gives 10 degrees.
            If 1 = RayAiming And 1.0E+08 <= Math.Abs(Th(0)) Then
                If "ENG" = Language Then
                    LimitX = "FracField=" & LimitX
                Else
                    LimitX = "半画角比率=" & LimitX
                End If
                g.DrawString(LimitX, font, Brushes.Black, x_txt, y_txt)
                x_txt = 10.0
                y_txt = y_txt + NcharY

                xiv = SPDobjYV(j) * FANG
                If 0 = xiv Then
                    LimitX = VB6.Format(xiv, "0.000")
                Else
                    If Math.Abs(xiv) >= 1000 Or Math.Abs(xiv) <= 0.001 Then
                        LimitX = VB6.Format(xiv, "0.000E+00")
                    Else
                        LimitX = VB6.Format(xiv, "0.000")
                    End If
                End If

                If "ENG" = Language Then
                    LimitX = "　(" & LimitX & "deg)"
                Else
                    LimitX = "　(" & LimitX & "度)"
                End If
                g.DrawString(LimitX, font, Brushes.Black, x_txt, y_txt)
            Else
                If "ENG" = Language Then
                    LimitX = "FracField=" & LimitX
                Else
                    LimitX = "物体高比率=" & LimitX
                End If
                g.DrawString(LimitX, font, Brushes.Black, x_txt, y_txt)

                x_txt = 10.0
                y_txt = y_txt + (NcharY * 0.8)

                ' Otherwise the fraction times SCY0 gives an object height in mm, unless the
                ' object distance reaches the 1e8 threshold.
                xiv = SPDobjYV(j) * SCY0
                If 1.0E+08 <= Math.Abs(Th(0)) Then
                    ' For such distant objects, the fraction scales the tangent instead: 0.5 with
                    ' FANG 20 gives atan(0.5*tan 20°) = atan(0.182), about 10.3 degrees, rather
                    ' than 10.
                    xiv = Math.Atan(SPDobjYV(j) * Math.Tan(FANG / 180 * Pi))
                    xiv = xiv * 180 / Pi
                End If

                If 0 = xiv Then
                    LimitX = VB6.Format(xiv, "0.000")
                Else
                    If Math.Abs(xiv) >= 1000 Or Math.Abs(xiv) <= 0.001 Then
                        LimitX = VB6.Format(xiv, "0.000E+00")
                    Else
                        LimitX = VB6.Format(xiv, "0.000")
                    End If
                End If

                ' The unit follows the same 1e8 threshold as the value: mm for a finite object,
                ' degrees otherwise.
                If Math.Abs(Th(0)) < 1.0E+08 Then
                    LimitX = "　(" & LimitX & "mm)"
                Else
                    If "ENG" = Language Then
                        LimitX = "　(" & LimitX & "deg)"
                    Else
                        LimitX = "　(" & LimitX & "度)"
                    End If
                End If

                g.DrawString(LimitX, font, Brushes.Black, x_txt, y_txt)
            End If

            ' The chief-ray image height is the reference from which every spot's Y offset in this
            ' row is measured.
            xiv = SaveSPDchiefY(j)
            If 0 = xiv Then
                LimitX = VB6.Format(xiv, "0.000")
            Else
                If Math.Abs(xiv) >= 1000 Or Math.Abs(xiv) <= 0.001 Then
                    LimitX = VB6.Format(xiv, "0.000E+00")
                Else
                    LimitX = VB6.Format(xiv, "0.000")
                End If
            End If

            sizef = g.MeasureString(LimitX, font)
            NcharX = sizef.Width
            NcharY = sizef.Height
            x_txt = 10
            y_txt = y_txt + (NcharY * 0.8)

            If "ENG" = Language Then
                LimitX = "ChiefImHt=" & LimitX
            Else
                LimitX = "主光線像高=" & LimitX
            End If
            g.DrawString(LimitX, font, Brushes.Black, x_txt, y_txt)

            ' Draws an axis cross in each of the seven cells, reaching SpdPlotScale units each way
            ' from the cell centre.
            For m = 1 To 7
                as_xzero = 160 + (Pic_width * (m - 1)) + (Pic_width * 0.5)    'half of the targeting image area
                as_yzero = 60 + ((j - 1) * Pic_height) + (Pic_height * 0.5)

                xpos = as_xzero
                ypos = as_yzero - (SpdPlotScale * as_ysca)
                xpos2 = as_xzero
                ypos2 = as_yzero + (SpdPlotScale * as_ysca)
                g.DrawLine(Pens.Black, xpos, ypos, xpos2, ypos2)

                xpos = as_xzero - (SpdPlotScale * as_xsca)
                ypos = as_yzero
                xpos2 = (as_xzero + SpdPlotScale * as_xsca)
                ypos2 = as_yzero
                g.DrawLine(Pens.Black, xpos, ypos, xpos2, ypos2)

            Next m
        Next j

        ' On the normal path the drawing objects are released and the control is invalidated so it
        ' repaints with the new bitmap.
        Cursor.Current = Cursors.Default

        g.Dispose()
        font.Dispose()
        brush.Dispose()

        DrawT.Invalidate()

        Exit Sub

' Reports the value of the field counter j when the error happened: 0 before the label loop, or
' one past the last field after the data scan.
DrawMultiSPD_Error:

        Cursor.Current = Cursors.Default

        g.Dispose()
        font.Dispose()
        brush.Dispose()

        If "ENG" = Language Then
            MsgBox("Unexpected Error--GraphReport.MultiSPDbase-" & j, MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました--GraphReport.MultiSPDbase-" & j, MsgBoxStyle.OkOnly, AppName)
        End If

        Exit Sub

    End Sub
#End Region

#Region "SPD DATA  2DGraph Line Plot(all spot dis) MultiSPDdata_DrawU"
	''' <summary>
	''' Plots every stored ray hit of every field and defocus column on DrawU. Each hit is drawn as
	''' a tiny wavelength digit in that wavelength's colour, and also at its mirror image. This is
	''' the same plot as MultiSPDdata_DrawT, but with rows 10 px higher.
	''' </summary>
	Private Sub MultiSPDdata_DrawU()
        If DrawU.Image Is Nothing Then
            DrawU.Image = New Bitmap(DrawU.ClientRectangle.Width, DrawU.ClientRectangle.Height)
        End If

        'Declare the variables and their types
        Dim zztemp As String
        Dim llen_txt As Double
        Dim lheight_txt As Double
        Dim m, j5, i As Short
        Dim j As Integer
        Dim xo_movey As Double
        Dim xo_movex As Double
        Dim FrameFilm As Double
        Dim unitscale As Double
        Dim DefocusZTemp As Object
        Dim x_txt As Single
        Dim y_txt As Single
        Dim g As System.Drawing.Graphics
        g = System.Drawing.Graphics.FromImage(DrawU.Image)

        Dim font As New System.Drawing.Font("ＭＳ 明朝", 3, System.Drawing.FontStyle.Regular)
        Dim brush As New System.Drawing.SolidBrush(Color.Black)
        Dim sizef As New System.Drawing.SizeF

        On Error GoTo err_proc

        Cursor.Current = Cursors.WaitCursor

        ' DefocusZ is a shared value that the loop overwrites for each column, so it is saved here
        ' and put back on both the normal and the error path.
        DefocusZTemp = DefocusZ

        For m = 1 To MSPDobj  'field angle 1 to field number MSPDobj
            ' Row centres start at 50 here, against 60 in MultiSPDbase_DrawT.
            as_yzero = 50 + (m - 1) * Pic_height + (Pic_height * 0.5)
            For j5 = 1 To 7
                '■スポットダイアグラムの表示開始座標を設定
                as_xzero = 160 + (Pic_width * (j5 - 1)) + (Pic_width * 0.5)
                ' Each column's defocus is the same SPDstepV*(j5-4) shown in the column headings.
                DefocusZ = SPDstepV * (j5 - 4)  'for each stepV normalized image scale

                For i = 1 To Nwave
                    ' NiSave(m, i) is the number of rays stored for this field and wavelength; a
                    ' count of 0 draws nothing.
                    For j = 1 To (NiSave(m, i))
                        ' Moves each hit along its ray by an axial distance DefocusZ, using the
                        ' slopes K/M and L/M; e.g. X=0.010, K/M=0.1, DefocusZ=-0.15 gives 0.010 -
                        ' 0.015 = -0.005.
                        FrameFilm = SaveSPDL(m, i, j) / SaveSPDM(m, i, j)
                        unitscale = SaveSPDK(m, i, j) / SaveSPDM(m, i, j)
                        ' Y is taken relative to the chief ray, so each spot is centred on its
                        ' cell.
                        xo_movey = SaveSPDY(m, i, j) - SaveSPDchiefY(m) + (FrameFilm * DefocusZ)
                        xo_movex = SaveSPDX(m, i, j) + (unitscale * DefocusZ)

                        ' The marker is the wavelength index itself, drawn as one character.
                        zztemp = VB6.Format(i, "@")
                        sizef = g.MeasureString(zztemp, font)
                        llen_txt = sizef.Width
                        lheight_txt = sizef.Height

                        'text position x,y
                        x_txt = as_xzero + (xo_movex * as_xsca) - (llen_txt * 0.5)
                        y_txt = as_yzero - (xo_movey * as_ysca) - (lheight_txt * 0.5)

                        ' The marker is centred on the point by subtracting half its measured
                        ' size. Wavelengths 1 to 5 each get a colour; a higher index matches no
                        ' branch and is not drawn.
                        If 1 = i Then
                            g.DrawString(zztemp, font, Brushes.DarkGreen, x_txt, y_txt)
                        End If
                        If 2 = i Then
                            g.DrawString(zztemp, font, Brushes.Blue, x_txt, y_txt)
                        End If
                        If 3 = i Then
                            g.DrawString(zztemp, font, Brushes.Red, x_txt, y_txt)
                        End If
                        If 4 = i Then
                            g.DrawString(zztemp, font, Brushes.Cyan, x_txt, y_txt)
                        End If
                        If 5 = i Then
                            g.DrawString(zztemp, font, Brushes.Magenta, x_txt, y_txt)
                        End If

                        'text position x,y
                        x_txt = as_xzero - (xo_movex * as_xsca) - (llen_txt * 0.5)
                        y_txt = as_yzero - (xo_movey * as_ysca) - (lheight_txt * 0.5)
                        ' Draws the mirror of the point across the cell's vertical axis (x
                        ' negated, y kept), so each stored ray appears at both +X and -X.
                        If 1 = i Then
                            g.DrawString(zztemp, font, Brushes.DarkGreen, x_txt, y_txt)
                        End If
                        If 2 = i Then
                            g.DrawString(zztemp, font, Brushes.Blue, x_txt, y_txt)
                        End If
                        If 3 = i Then
                            g.DrawString(zztemp, font, Brushes.Red, x_txt, y_txt)
                        End If
                        If 4 = i Then
                            g.DrawString(zztemp, font, Brushes.Cyan, x_txt, y_txt)
                        End If
                        If 5 = i Then
                            g.DrawString(zztemp, font, Brushes.Magenta, x_txt, y_txt)
                        End If

                    Next j
                Next i

            Next j5

        Next m

        ' Restores the caller's defocus value after all columns have been drawn.
        DefocusZ = DefocusZTemp

        Cursor.Current = Cursors.Default

        g.Dispose()
        font.Dispose()
        brush.Dispose()
        DrawU.Invalidate()

        Exit Sub
' Restores DefocusZ before anything else, then reports the field counter m at which drawing
' stopped.
err_proc:

        DefocusZ = DefocusZTemp

        Cursor.Current = Cursors.Default

        g.Dispose()
        font.Dispose()
        brush.Dispose()

        If "ENG" = Language Then
            MsgBox("Unexpected Error--GraphReport.MultiSPDdata_DrawU-" & m, MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました--GraphReport.MultiSPDdata_DrawU-" & m, MsgBoxStyle.OkOnly, AppName)
        End If

        Exit Sub
    End Sub
#End Region

#Region "SPD DATA 2DGraph Line Plot(halo  dis) MultiSPDdata_DrawT"
	''' <summary>
	''' Draws the same through-focus spots as MultiSPDdata_DrawU, but onto DrawT, with row centres
	''' at 60 to match the axis crosses from MultiSPDbase_DrawT. It does not clear the bitmap, so it
	''' draws over the frame that routine made.
	''' </summary>
	Private Sub MultiSPDdata_DrawT()
        If DrawT.Image Is Nothing Then
            DrawT.Image = New Bitmap(DrawT.ClientRectangle.Width, DrawT.ClientRectangle.Height)
        End If

        'Declare the variables and their types
        Dim zztemp As String
        Dim llen_txt As Double
        Dim lheight_txt As Double
        Dim m, j5, i As Short
        Dim j As Integer
        Dim xo_movey As Double
        Dim xo_movex As Double
        Dim FrameFilm As Double
        Dim unitscale As Double
        Dim DefocusZTemp As Object
        Dim x_txt As Single
        Dim y_txt As Single
        Dim g As System.Drawing.Graphics
        g = System.Drawing.Graphics.FromImage(DrawT.Image)

        Dim font As New System.Drawing.Font("ＭＳ 明朝", 3, System.Drawing.FontStyle.Regular)
        Dim brush As New System.Drawing.SolidBrush(Color.Black)
        Dim sizef As New System.Drawing.SizeF

        On Error GoTo err_proc

        Cursor.Current = Cursors.WaitCursor

        ' The shared defocus value is saved so it can be restored after the seven per-column
        ' values have been applied.
        DefocusZTemp = DefocusZ
        For m = 1 To MSPDobj  'field angle 1 to field number MSPDobj
            ' Row centre uses the same 60 px offset as MultiSPDbase_DrawT, so each spot lands on
            ' its cell's axis cross.
            as_yzero = 60 + (m - 1) * Pic_height + (Pic_height * 0.5)
            For j5 = 1 To 7
                '■スポットダイアグラムの表示開始座標を設定
                as_xzero = 160 + (Pic_width * (j5 - 1)) + (Pic_width * 0.5)
                ' Column j5 uses the defocus shown in its heading, from -3 to +3 steps of
                ' SPDstepV.
                DefocusZ = SPDstepV * (j5 - 4)

                For i = 1 To Nwave
                    For j = 1 To (NiSave(m, i))
                        ' Moves the hit along its ray by DefocusZ using the slopes K/M and L/M,
                        ' measured from the chief-ray height.
                        FrameFilm = SaveSPDL(m, i, j) / SaveSPDM(m, i, j)
                        unitscale = SaveSPDK(m, i, j) / SaveSPDM(m, i, j)
                        xo_movey = SaveSPDY(m, i, j) - SaveSPDchiefY(m) + (FrameFilm * DefocusZ)
                        xo_movex = SaveSPDX(m, i, j) + (unitscale * DefocusZ)

                        zztemp = VB6.Format(i, "@")
                        sizef = g.MeasureString(zztemp, font)
                        llen_txt = sizef.Width
                        lheight_txt = sizef.Height

                        'text position x,y
                        x_txt = as_xzero + (xo_movex * as_xsca) - (llen_txt * 0.5)
                        y_txt = as_yzero - (xo_movey * as_ysca) - (lheight_txt * 0.5)

                        If 1 = i Then
                            g.DrawString(zztemp, font, Brushes.DarkGreen, x_txt, y_txt)
                        End If
                        If 2 = i Then
                            g.DrawString(zztemp, font, Brushes.Blue, x_txt, y_txt)
                        End If
                        If 3 = i Then
                            g.DrawString(zztemp, font, Brushes.Red, x_txt, y_txt)
                        End If
                        If 4 = i Then
                            g.DrawString(zztemp, font, Brushes.Cyan, x_txt, y_txt)
                        End If
                        If 5 = i Then
                            g.DrawString(zztemp, font, Brushes.Magenta, x_txt, y_txt)
                        End If

                        'text position x,y
                        x_txt = as_xzero - (xo_movex * as_xsca) - (llen_txt * 0.5)
                        y_txt = as_yzero - (xo_movey * as_ysca) - (lheight_txt * 0.5)
                        ' Draws the mirrored copy of the point, with x negated about the cell
                        ' centre.
                        If 1 = i Then
                            g.DrawString(zztemp, font, Brushes.DarkGreen, x_txt, y_txt)
                        End If
                        If 2 = i Then
                            g.DrawString(zztemp, font, Brushes.Blue, x_txt, y_txt)
                        End If
                        If 3 = i Then
                            g.DrawString(zztemp, font, Brushes.Red, x_txt, y_txt)
                        End If
                        If 4 = i Then
                            g.DrawString(zztemp, font, Brushes.Cyan, x_txt, y_txt)
                        End If
                        If 5 = i Then
                            g.DrawString(zztemp, font, Brushes.Magenta, x_txt, y_txt)
                        End If

                    Next j
                Next i


            Next j5
        Next m
        ' Puts back the defocus value saved before the loop.
        DefocusZ = DefocusZTemp

        Cursor.Current = Cursors.Default

        g.Dispose()
        font.Dispose()
        brush.Dispose()
        DrawT.Invalidate()

        Exit Sub
' Restores DefocusZ, releases the drawing objects and reports the field counter m at which drawing
' stopped.
err_proc:

        DefocusZ = DefocusZTemp

        Cursor.Current = Cursors.Default

        g.Dispose()
        font.Dispose()
        brush.Dispose()

        If "ENG" = Language Then
            MsgBox("Unexpected Error--GraphReport.MultiSPDdata_DrawT-" & m, MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました--GraphReport.MultiSPDdata_DrawT-" & m, MsgBoxStyle.OkOnly, AppName)
        End If

        Exit Sub
    End Sub
#End Region

End Class
