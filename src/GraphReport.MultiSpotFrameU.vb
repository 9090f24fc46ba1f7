' Draws the empty frame for a grid of spot diagrams into the DrawU picture box's bitmap: a scale
' bar, header text, focus-shift column labels and, for each field row, its field labels and seven
' crosshairs. It first scans the saved ray offsets in SaveSPDX and SaveSPDY to pick a plotting
' scale when SpdPlotScale is zero. It then sets the shared as_xsca, as_ysca, as_xzero, as_yzero,
' Pic_width and Pic_height values. The layout is a 160-pixel left margin for labels followed by
' seven equal columns, with one row per field object (MSPDobj rows).
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Object

Partial Friend Class GraphReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid geometry comes from the form-level Pic_width and Pic_height, and the scale comes from
    ''' SpdPlotScale. On return, as_xzero and as_yzero hold the center of the last cell drawn
    ''' (column 7, row MSPDobj).
    ''' </summary>
    Private Sub MultiSPDbase_DrawU()
        'SPD図表示
        Dim mm As Double
        Dim tmm As Short
        Dim ii, i, j, k As Short
        Dim m, n As Short
        Dim x1, y1, x2, y2, mv, mh, l, lx, ly, DLx As Double
        Dim fx, fy, llx, lly, LenX, gy As Single
        Dim jj As Short
        Dim buf, DBuf As String
        Dim r66 As Double 'デフォーカス量用
        Dim RR As Object
        Dim rr11 As Double
        Dim gyy As Double

        ' The bitmap is created only once and then reused on later calls, so it keeps its first
        ' size even if the control is resized.
        If DrawU.Image Is Nothing Then
            DrawU.Image = New Bitmap(DrawU.ClientRectangle.Width, DrawU.ClientRectangle.Height)
        End If

        Dim g As Graphics = Graphics.FromImage(DrawU.Image)
        Dim DrawFont As New Font("ＭＳ 明朝", CShort(9), FontStyle.Regular)
        Dim DrawBrush As New SolidBrush(System.Drawing.Color.Black)
        Dim DrawSize As New SizeF()
        Dim ICOND As Short


        ICOND = 0
        ' The 160 pixels on the left hold the row labels, and the remaining width is split into
        ' seven focus-shift columns. The 80 pixels of height are left for the header, and the rest
        ' is split among the MSPDobj field rows.
        Pic_width = (DrawU.ClientRectangle.Width - 160) / 7 '2014/07/17
        Pic_height = (DrawU.ClientRectangle.Height - 80) / MSPDobj '2014/07/17


        ' Every error after this point goes to DAsk_err, which restores the cursor and disposes
        ' the drawing objects before showing a message.
        On Error GoTo DAsk_err
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        as_xdmin = 0
        as_xdmax = 0

        as_ydmin = 0
        as_ydmax = 0

        ' Finds the largest absolute ray offset over all objects, wavelengths and saved rays
        ' (NiSave of them). X is measured from zero, and Y is measured from that object's
        ' chief-ray height SaveSPDchiefY.
        For jj = 1 To MSPDobj
            For ii = 1 To Nwave
                For j = 1 To NiSave(jj, ii)
                    mm = Math.Abs(SaveSPDX(jj, ii, j))
                    If as_xdmax < mm Then
                        as_xdmax = mm
                    Else
                        If as_xdmin > mm Then
                            as_xdmin = mm
                        End If
                    End If

                    mm = Math.Abs(SaveSPDY(jj, ii, j) - SaveSPDchiefY(jj))
                    If as_ydmax < mm Then
                        as_ydmax = mm
                    Else
                        If as_ydmin > mm Then
                            as_ydmin = mm
                        End If
                    End If

                Next j
            Next ii
        Next jj


        ' The ranges are made symmetric about zero, so only the maxima from the scan matter.
        as_xdmin = -as_xdmax
        as_ydmin = -as_ydmax

        ' A zero SpdPlotScale means auto-scale to the larger of the X and Y maxima. X and Y share
        ' one scale, so spots are not distorted.
        If SpdPlotScale = 0 Then
            SpdPlotScale = as_xdmax
            If as_ydmax >= as_xdmax Then
                SpdPlotScale = as_ydmax
            End If
            If SpdPlotScale > 0 Then
                ' The scale length is mapped to 35% of a column width. For example, Pic_width 100
                ' and scale 0.05 give 700 pixels per unit, so a 0.05 offset spans 35 pixels.
                as_xsca = Pic_width * 0.35 / SpdPlotScale
            Else
                as_xsca = 0
            End If
            as_ysca = as_xsca
        Else
            as_xsca = Pic_width * 0.35 / SpdPlotScale
            as_ysca = as_xsca
        End If

        x1 = as_yzero - as_ydmin * as_ysca
        y1 = as_yzero - as_ydmax * as_ysca
        x2 = as_xzero + as_xdmin * as_xsca
        y2 = as_xzero + as_xdmax * as_xsca
        g.Clear(System.Drawing.Color.White)
        '最初にヘッダーを書き込む
        buf = Mid(LensHeadder, 1, 60) 'タイトル
        DrawSize = g.MeasureString(buf, DrawFont)
        lx = DrawSize.Width
        ly = DrawSize.Height
        fx = 10
        fy = 10
        ' Places the scale bar at the center of the fourth (middle) column. Its vertical position
        ' is the measured height of the title text.
        as_xzero = 160 + (Pic_width * 3) + (Pic_width * 0.5)
        as_yzero = ly

        '基準線を書込む
        llx = as_xzero
        lly = as_yzero - ly * 0.2
        LenX = as_xzero
        gy = as_yzero + ly * 0.2
        ' Draws a short tick at the bar's zero end, spanning 20% of a text height above and below.
        g.DrawLine(Pens.Black, llx, lly, LenX, gy)
        'X軸の値の入力（ΔX）  
        llx = as_xzero + (SpdPlotScale * as_xsca)
        lly = as_yzero - ly * 0.2
        LenX = as_xzero + (SpdPlotScale * as_xsca)
        gy = as_yzero + ly * 0.2
        g.DrawLine(Pens.Black, llx, lly, LenX, gy)

        '基準線を書込む

        llx = as_xzero
        lly = as_yzero '基準線
        LenX = as_xzero + (SpdPlotScale * as_xsca)
        gy = as_yzero
        g.DrawLine(Pens.Black, llx, lly, LenX, gy)

        ' The bar's length value is printed in exponent form just right of the bar and vertically
        ' centered on it.
        buf = VB6.Format(Math.Abs(SpdPlotScale), "0.000E+00") 'ΔX
        DrawSize = g.MeasureString(buf, DrawFont)
        lx = DrawSize.Width
        ly = DrawSize.Height
        fx = LenX + (ly * 0.2)
        fy = gy - (ly * 0.5)
        g.DrawString(buf, DrawFont, Brushes.Black, fx, fy)


        If Language = "ENG" Then
            DBuf = "Image position："

        Else
            DBuf = "像面評価基準位置："
        End If

        ' A negative Th(Msurf) prints its own minus sign, so the "+" is added only for
        ' non-negative values.
        If Th(Msurf) >= 0 Then
            DBuf = DBuf & "TH(" & Msurf - 1 & ")+TH(" & Msurf & ") = " & VB6.Format(Th(Msurf - 1), "0.000") & "+" & VB6.Format(Th(Msurf), "0.000")
        Else
            DBuf = DBuf & "TH(" & Msurf - 1 & ")+TH(" & Msurf & ")=" & VB6.Format(Th(Msurf - 1), "0.000") & VB6.Format(Th(Msurf), "0.000")
        End If

        DrawSize = g.MeasureString(DBuf, DrawFont)
        DLx = DrawSize.Width
        ly = DrawSize.Height
        fx = 10
        ' The image-position text shares its baseline with the scale-bar label, at the left
        ' margin.
        fy = fy
        g.DrawString(DBuf, DrawFont, Brushes.Black, fx, fy)


        If Language = "ENG" Then
            buf = "Focus Shift"

        Else
            buf = "デフォーカス量"            'グラフの横の目盛りを描く
        End If


        DrawSize = g.MeasureString(buf, DrawFont)
        lx = DrawSize.Width
        ly = DrawSize.Height
        fx = 10
        fy = fy + ly
        g.DrawString(buf, DrawFont, Brushes.Black, fx, fy)

        For m = 1 To 7
            ' Column m shows a defocus of (m-4) steps, so the fourth column is zero. For example,
            ' SPDstepV 0.05 gives -0.15, -0.10, and so on up to 0.15.
            gyy = SPDstepV * (m - 4) '2013/07/22
            If gyy = 0 Then
                DBuf = VB6.Format(gyy, "0.00")
            Else
                ' Values of 100 or more, or 0.01 or less in magnitude, switch to exponent format,
                ' while exact zero stays as 0.00.
                If Math.Abs(gyy) >= 100 Or Math.Abs(gyy) <= 0.01 Then
                    DBuf = VB6.Format(gyy, "0.0E+00")
                Else
                    DBuf = VB6.Format(gyy, "0.00")
                End If
            End If

            DrawSize = g.MeasureString(DBuf, DrawFont)
            DLx = DrawSize.Width
            ly = DrawSize.Height
            ' Centers each label horizontally over its column by subtracting half the measured
            ' text width.
            fx = 160 + (Pic_width * (m - 1)) + (Pic_width * 0.5) - DLx * 0.5
            fy = fy
            g.DrawString(DBuf, DrawFont, Brushes.Black, fx, fy)
        Next m

        'メリジョナル
        For jj = 1 To MSPDobj
            gyy = SPDobjYV(jj)
            If gyy = 0 Then
                DBuf = VB6.Format(gyy, "0.000")
            Else
                If Math.Abs(gyy) >= 1000 Or Math.Abs(gyy) <= 0.001 Then
                    DBuf = VB6.Format(gyy, "0.000E+00")
                Else
                    DBuf = VB6.Format(gyy, "0.000")
                End If
            End If
            DrawSize = g.MeasureString(DBuf, DrawFont)
            DLx = DrawSize.Width
            ly = DrawSize.Height
            fx = 10
            ' Row label text starts two text heights above the row's vertical center.
            fy = 50 + ((jj - 1) * (Pic_height)) + ((Pic_height * 0.5)) - ly * 2

            ' Th(0) at or above 1e8 in magnitude is treated as an object at infinity. With
            ' RayAiming 1, the fraction is shown as a field ratio together with the angle
            ' SPDobjYV*FANG in degrees.
            If RayAiming = 1 And Math.Abs(Th(0)) >= 100000000.0 Then
                If Language = "ENG" Then
                    DBuf = "FracField=" & DBuf
                Else
                    DBuf = "半画角比率=" & DBuf
                End If
                g.DrawString(DBuf, DrawFont, Brushes.Black, fx, fy)
                fx = 10
                fy = fy + ly

                gyy = SPDobjYV(jj) * FANG
                If gyy = 0 Then
                    DBuf = VB6.Format(gyy, "0.000")
                Else
                    If Math.Abs(gyy) >= 1000 Or Math.Abs(gyy) <= 0.001 Then
                        DBuf = VB6.Format(gyy, "0.000E+00")
                    Else
                        DBuf = VB6.Format(gyy, "0.000")
                    End If
                End If

                If Language = "ENG" Then
                    DBuf = "　(" & DBuf & "deg)"

                Else
                    DBuf = "　(" & DBuf & "度)"
                End If
            Else
                If Language = "ENG" Then
                    DBuf = "FracField=" & DBuf

                Else
                    DBuf = "物体高比率=" & DBuf
                End If

                g.DrawString(DBuf, DrawFont, Brushes.Black, fx, fy)
                fx = 10
                fy = fy + (ly * 0.8)
                ' For a finite object, the fraction times SCY0 is shown as an object height in mm.
                gyy = SPDobjYV(jj) * SCY0

                If Math.Abs(Th(0)) >= 100000000.0 Then
                    ' For an object at infinity, the field angle is instead derived through the
                    ' tangent. For example, fraction 0.5 with FANG 20 gives atan(0.5*tan 20°) ≈
                    ' 10.31°, not 10°.
                    gyy = Math.Atan(SPDobjYV(jj) * Math.Tan(FANG / 180 * Pi))
                    gyy = gyy * 180 / Pi
                End If

                If gyy = 0 Then
                    DBuf = VB6.Format(gyy, "0.000")
                Else
                    If Math.Abs(gyy) >= 1000 Or Math.Abs(gyy) <= 0.001 Then
                        DBuf = VB6.Format(gyy, "0.000E+00")
                    Else
                        DBuf = VB6.Format(gyy, "0.000")
                    End If
                End If
                If Math.Abs(Th(0)) < 100000000.0 Then
                    DBuf = "　(" & DBuf & "mm)"
                Else
                    If Language = "ENG" Then
                        DBuf = "　(" & DBuf & "deg)"

                    Else
                        DBuf = "　(" & DBuf & "度)"
                    End If
                End If
            End If
            ' Draws the second label line for either branch: the angle, or the height in mm.
            g.DrawString(DBuf, DrawFont, Brushes.Black, fx, fy)

            gyy = SaveSPDchiefY(jj)
            If gyy = 0 Then
                DBuf = VB6.Format(gyy, "0.000")
            Else
                If Math.Abs(gyy) >= 1000 Or Math.Abs(gyy) <= 0.001 Then
                    DBuf = VB6.Format(gyy, "0.000E+00")
                Else
                    DBuf = VB6.Format(gyy, "0.000")
                End If
            End If
            ' The width is measured before the label prefix is added, and only the height is used
            ' to step to the third line.
            DrawSize = g.MeasureString(DBuf, DrawFont)
            DLx = DrawSize.Width
            ly = DrawSize.Height
            fx = 10
            fy = fy + (ly * 0.8)

            If Language = "ENG" Then
                DBuf = "ChiefImHt=" & DBuf
            Else
                DBuf = "主光線像高=" & DBuf
            End If
            g.DrawString(DBuf, DrawFont, Brushes.Black, fx, fy)

            For m = 1 To 7
                as_xzero = 160 + (Pic_width * (m - 1)) + (Pic_width * 0.5)
                as_yzero = 50 + ((jj - 1) * (Pic_height)) + ((Pic_height * 0.5))

                llx = as_xzero
                ' Each crosshair arm reaches SpdPlotScale*as_ysca from the cell center, so with
                ' the default scaling the cross spans 70% of the column width.
                lly = as_yzero - SpdPlotScale * as_ysca
                LenX = as_xzero
                gy = as_yzero + SpdPlotScale * as_ysca
                g.DrawLine(Pens.Black, llx, lly, LenX, gy)
                llx = as_xzero - SpdPlotScale * as_xsca
                lly = as_yzero
                LenX = as_xzero + SpdPlotScale * as_xsca
                gy = as_yzero
                g.DrawLine(Pens.Black, llx, lly, LenX, gy)
            Next m
        Next jj

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        g.Dispose()
        DrawFont.Dispose()
        DrawBrush.Dispose()
        ' Invalidate makes the control repaint from the updated bitmap.
        DrawU.Invalidate()

        Exit Sub
DAsk_err:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        g.Dispose()
        DrawFont.Dispose()
        DrawBrush.Dispose()
        If Language = "ENG" Then
            ' Appends jj so the message shows which object row was being processed when the error
            ' occurred.
            MsgBox("Unexpected Error--GraphReport.MultiSPDbase_DrawU-" & jj, , AppName)
        Else
            MsgBox("予期しないエラーが発生しました--GraphReport.MultiSPDbase_DrawU-" & jj, , AppName)
        End If
    End Sub

End Class
