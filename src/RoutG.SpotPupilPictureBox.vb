' Draws two plots for the RoutG form: the frame, header text and scale labels of a spot diagram on
' OutP, and pupil-sample markers on OutQ. PlotSPDbase_PicBox scans the stored spot coordinates and
' sets the shared fields as_xzero, as_yzero, as_xsca and as_ysca (VB names ignore case, so As_xsca
' is the same field). PlotPupilData_PicBox places its markers around as_xzero and as_yzero, so it
' relies on those fields already holding the origin set by PlotSPDbase_PicBox; its scales come
' from its parameters. Both methods get a Graphics from AutoRedraw and dispose it, along with
' their fonts and brushes, before returning.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class RoutG
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Clears OutP and draws the axes, the lens title, the field/object and chief-ray line, an
    ''' optional image-position line, the focus shift and the axis scale labels; the spot points
    ''' themselves are not drawn here.
    ''' </summary>
    Private Sub PlotSPDbase_PicBox()

        Dim i, j As Integer
        Dim I0 As Short
        Dim m, Xs, ys, yd, xd, l, ht, ab, Xx, Yx As Double
        Dim ehwid, ehht As Single
        Dim X0, Y0, X1, Y1 As Single
        Dim FF, stt As String
        '全視野分散図

        Dim g As Graphics = AutoRedraw(OutP)


        Dim a As Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim BlueBrush As New SolidBrush(Color.Black)
        Dim MojiSize As New SizeF
        Dim Xc, Yc As Single

        ' クライアント幅×50%
        ehwid = ClientRectangle.Width * 0.5

        ' クライアント高からタイトル行幅を差し引き
        ehht = ClientRectangle.Height - 34

        I0 = 0


        ' グラフ原点位置
        as_xzero = OutP.Width * 0.35
        ' The origin sits at 35% of OutP's width and 52% of its height, which leaves room on the
        ' left for the text lines.
        as_yzero = OutP.Height * 0.52

        ' Any runtime error below jumps to Error0, which releases the drawing objects, restores
        ' the cursor and reports the error.
        On Error GoTo Error0
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' 各視野での描画範囲を求める
        as_xdmin = 0
        ' The extents start at zero, so the maxima found below are never negative.
        as_xdmax = 0
        as_ydmin = 0
        as_ydmax = 0


        ' Covers every wave from 1 to Nwave and every stored point of that wave; only points whose
        ' SPDtran entry is 0 affect the extents.
        For i = 1 To Nwave

            If NSPDsave(i) > 0 Then
                For j = 1 To NSPDsave(i)

                    If SPDtran(j, i) = 0 Then

                        ' X軸方向
                        m = Abs(SPDXsave(j, i))
                        If as_xdmax < m Then
                            as_xdmax = m
                        Else
                            If as_xdmin > m Then as_xdmin = m
                        End If

                        ' Ｙ軸方向
                        m = Abs(SPDYsave(j, i))
                        If as_ydmax < m Then
                            as_ydmax = m
                        Else
                            If as_ydmin > m Then as_ydmin = m
                        End If
                    End If
                Next j
            End If
        Next i

        ' *** スポットダイヤグラムの表示範囲を決定 ***
        as_xdmin = -as_xdmax
        ' The display range is made symmetric about zero, e.g. a largest |X| of 0.02 gives -0.02
        ' to 0.02.
        as_ydmin = -as_ydmax

        ' *** スケール決定 ***
        If SpdPlotScale = 0 Then
            '  はじめは、X,Y軸とも最大値で検索
            SpdPlotScale = as_xdmax
            ' A zero SpdPlotScale means automatic: it becomes the larger of the two maxima. A
            ' nonzero value is kept, so a scale set earlier survives redraws. If every counted
            ' point is at 0, the scale stays 0.
            If as_ydmax >= as_xdmax Then SpdPlotScale = as_ydmax

            ' The scale value is mapped to 30% of OutP's width, e.g. width 400 and scale 0.05 give
            ' 120 / 0.05 = 2400 pixels per unit.
            As_xsca = OutP.Width * 0.3 / SpdPlotScale
            ' Using one scale for both axes keeps circular spots round.
            As_ysca = As_xsca

        Else
            As_xsca = OutP.Width * 0.3 / SpdPlotScale
            As_ysca = As_xsca
        End If


        ys = as_yzero - as_ydmin * as_ysca ' 最小値時のＹ座標
        yd = as_yzero - as_ydmax * as_ysca ' 最大値時のＹ座標

        Xs = as_xzero + as_xdmin * as_xsca ' 最小値時のＸ座標
        xd = as_xzero + as_xdmax * as_xsca ' 最大値時のＸ座標


        Dim TargetDegree As Double

        ' Clearing first removes the previous plot, because everything below draws on top of what
        ' is already there.
        g.Clear(System.Drawing.Color.White)

        X0 = as_xzero
        ' The vertical axis runs from -SpdPlotScale to +SpdPlotScale about the origin; screen Y
        ' grows downward, so subtracting moves up.
        Y0 = as_yzero - SpdPlotScale * as_ysca
        X1 = as_xzero
        Y1 = as_yzero + SpdPlotScale * as_ysca

        ' 垂直線を引く
        g.DrawLine(Drawing.Pens.Black, X0, Y0, X1, Y1)

        ' 水平線を引く
        X0 = as_xzero - SpdPlotScale * as_xsca
        Y0 = as_yzero
        X1 = as_xzero + SpdPlotScale * as_xsca
        Y1 = as_yzero
        g.DrawLine(Drawing.Pens.Black, X0, Y0, X1, Y1)

        Dim WHDT As String

        '表示形式　タイトル
        FF = Mid(LensHeadder, 1, 60)
        ' Only the first 60 characters of LensHeadder are shown; the left margin is half the
        ' measured text height.
        MojiSize = g.MeasureString(FF, a)
        l = MojiSize.Width
        ht = MojiSize.Height

        Xc = CSng(ht * 0.5)

        Yc = 0

        g.DrawString(FF, a, Brushes.Black, Xc, Yc)

        ' *** 視野角度または物体高 入力値 ***

        TargetDegree = RayObjYV
        ' Shared number rule: zero uses fixed format; a magnitude of 1000 or more, or of 0.001 or
        ' less, uses scientific format, e.g. 0.0005 gives "5.000E-04" and 12.3456 gives "12.346".
        If TargetDegree = 0 Then
            WHDT = VB6.Format(TargetDegree, "0.000")
        Else
            If (Abs(TargetDegree) >= 1000 Or Abs(TargetDegree) <= 0.001) Then
                WHDT = VB6.Format(TargetDegree, "0.000E+00")
            Else
                WHDT = VB6.Format(TargetDegree, "0.000")
            End If
        End If

        MojiSize = g.MeasureString(WHDT, a)
        l = MojiSize.Width
        ht = MojiSize.Height
        ' Each new text line moves down by the height just measured.
        Yc = CSng(Yc + ht)
        Xc = CSng(ht * 0.5)

        ' An |Th(0)| of 1e8 or more is treated as an object at infinity. With RayAiming 1 the
        ' value is shown as a fraction of FANG, e.g. 0.7 with FANG 20 shows "(14.000deg)".
        If RayAiming = 1 And Abs(Th(0)) >= 100000000.0 Then
            If Language = "ENG" Then
                WHDT = "Frac Field Angle =" & WHDT & "(" & VB6.Format(FANG * TargetDegree, "0.000") & "deg)"
            Else
                WHDT = "半画角比率＝" & WHDT & "(" & VB6.Format(FANG * TargetDegree, "0.000") & "度)"
            End If
        Else
            '物体高ならば
            Dim Wy As Double = ComAnalysis.SCY0 * RayObjYV
            If Abs(Th(0)) >= 100000000.0 Then '無限遠物体ならば
                Wy = Atan(RayObjYV * Tan(ComAnalysis.FANG / 180 * LibSpline.Pi))
                Wy = Wy * 180 / LibSpline.Pi     ' ラジアン ⇒ 度
            End If

            If Wy = 0 Then
                stt = VB6.Format(Wy, "0.000")
            Else
                If (Abs(Wy) >= 1000 Or Abs(Wy) <= 0.001) Then
                    stt = VB6.Format(Wy, "0.000E+00")
                Else
                    stt = VB6.Format(Wy, "0.000")
                End If
            End If

            If Language = "ENG" Then
                If Abs(Th(0)) < 100000000.0 Then
                    WHDT = "Frac Obj Ht =" & WHDT & "(" & stt & "mm)"
                Else
                    WHDT = "Frac Obj Ht =" & WHDT & "(" & stt & "deg)"
                End If
            Else
                If Abs(Th(0)) < 100000000.0 Then
                    WHDT = "物体高比率＝" & WHDT & "(" & stt & "mm)"
                Else
                    WHDT = "物体高比率＝" & WHDT & "(" & stt & "度)"
                End If
            End If

        End If

        '主光線像高
        TargetDegree = ChiefMemory(1)

        ' The chief-ray image height from ChiefMemory(1) uses the same format rule and is appended
        ' to the field line.
        If TargetDegree = 0 Then
            stt = VB6.Format(TargetDegree, "0.000")
        Else
            If (Abs(TargetDegree) >= 1000.0# Or Abs(TargetDegree) <= 0.001) Then
                stt = VB6.Format(TargetDegree, "0.000E+00")
            Else
                stt = VB6.Format(TargetDegree, "0.000")
            End If
        End If


        ' The height measured here, before the chief-ray text is added, sets the spacing of the
        ' optional image-position line.
        MojiSize = g.MeasureString(WHDT, a)
        l = MojiSize.Width
        ht = MojiSize.Height

        If Language = "ENG" Then

            WHDT = WHDT & " Chief Ray Ht=" & stt

        Else

            WHDT = WHDT & "  主光線像高＝" & stt

        End If

        ' Drawn as the second text line, below the title.
        g.DrawString(WHDT, a, Brushes.Black, Xc, Yc)
        '
        If DevelopMode = 1 Or DispBfPos = 1 Then
            '====================================================
            '  ベストフォーカス位置表示
            If Language = "ENG" Then
                WHDT = "Image Position："
            Else
                WHDT = "基準像面位置："
            End If
            ' When Th(Msurf) is negative the "+" is left out, because the formatted minus sign
            ' already gives the operator, e.g. "50.000-0.200".
            If Th(Msurf) >= 0.0# Then
                WHDT = WHDT & "TH(" & CStr(Msurf - 1) & ")+TH(" & CStr(Msurf) & ") = " & VB6.Format(Th(Msurf - 1), "0.000") & "+" & VB6.Format(Th(Msurf), "0.000") & vbCrLf
            Else
                WHDT = WHDT & "TH(" & CStr(Msurf - 1) & ")+TH(" & CStr(Msurf) & ")=" & VB6.Format(Th(Msurf - 1), "0.000") & VB6.Format(Th(Msurf), "0.000") & vbCrLf
            End If
            MojiSize = g.MeasureString(WHDT, a)
            Xc = CSng(ht * 0.5)
            ' ht still holds the height of the field line measured above, not of this string.
            Yc = CSng(Yc + ht)
            g.DrawString(WHDT, a, Brushes.Black, Xc, Yc)
            '
        End If

        ' The defocus value uses the same format rule and always goes on the next line.
        TargetDegree = DefocusZ
        If TargetDegree = 0 Then
            WHDT = VB6.Format(TargetDegree, "0.000")
        Else
            If (Abs(TargetDegree) >= 1000 Or Abs(TargetDegree) <= 0.001) Then
                WHDT = VB6.Format(TargetDegree, "0.000E+00")
            Else
                WHDT = VB6.Format(TargetDegree, "0.000")
            End If
        End If
        MojiSize = g.MeasureString(WHDT, a)
        l = MojiSize.Width
        ht = MojiSize.Height
        Yc = CSng(Yc + ht)
        Xc = CSng(ht * 0.5)

        If Language = "ENG" Then
            g.DrawString("Focus Shift = " & WHDT, a, Brushes.Black, Xc, Yc)
        Else
            g.DrawString("デフォーカス位置＝" & WHDT, a, Brushes.Black, Xc, Yc)
        End If


        '表示形式
        If SpdPlotScale = 0 Then
            FF = VB6.Format(SpdPlotScale, "0.00000")
        Else
            ' The scale label uses five decimals from 0.001 up to 1000 and scientific format
            ' outside that range, e.g. a scale of 0.05 shows "0.05000".
            If (SpdPlotScale >= 1000.0# Or SpdPlotScale < 0.001) Then
                FF = VB6.Format(SpdPlotScale, "0.000E+00")
            Else
                FF = VB6.Format(SpdPlotScale, "0.00000")
            End If
        End If
        MojiSize = g.MeasureString(FF, a)
        ab = MojiSize.Width
        ht = MojiSize.Height
        ' 各軸の数値を印字
        ' まず横（Ｘ）軸の数値表記
        Xx = as_xzero + SpdPlotScale * as_xsca + ht * 0.1#
        ' The X label sits just right of the end of the horizontal axis, centred vertically on it.
        Yx = as_yzero - ht * 0.5
        Xc = Xx
        Yc = Yx
        g.DrawString(FF, a, Brushes.Black, Xc, Yc)
        ' 次に上方のＹ軸数値表記
        Xx = as_xzero - ab * 0.5 ' 数値表記の１／２左へ。
        ' The Y label is centred over the top of the vertical axis and raised by 1.1 text heights
        ' so it clears the line.
        Yx = as_yzero - SpdPlotScale * as_ysca - ht * 1.1
        Xc = Xx
        Yc = Yx
        g.DrawString(FF, a, Brushes.Black, Xc, Yc)

        ' The Graphics is released before Invalidate, which asks OutP to repaint so the new
        ' drawing is shown.
        g.Dispose()
        a.Dispose()
        BlueBrush.Dispose()

        OutP.Invalidate()
        Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub

' The error path releases the same objects and reports Nspdi in the current language.
Error0:
        g.Dispose()
        a.Dispose()
        BlueBrush.Dispose()

        Cursor.Current = System.Windows.Forms.Cursors.Default

        If Language = "ENG" Then
            MsgBox("Unexpected Error--PlotSPDbase Nspdi=" & Nspdi, MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました--PlotSPDbase Nspdi=" & Nspdi, MsgBoxStyle.OkOnly, AppName)
        End If

    End Sub
    ''' <summary>
    ''' Marks the stored pupil sample points on OutQ. Under Option Strict Off, the Object parameters
    ''' are used late-bound as pixel-per-unit scales for the vertical and horizontal directions.
    ''' </summary>
    Private Sub PlotPupilData_PicBox(ByRef outq_ysca As Object, ByRef outq_xsca As Object)
        Dim j As Integer
        Dim a1 As String = ""
        Dim Wd, Hd As Double
        Dim g As Graphics = AutoRedraw(OutQ)
        Dim Font1 As Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim BlueBrush As New SolidBrush(Color.Black)
        Dim MojiSize As New SizeF
        Dim Xc, Yc As Single
        ' PupilMemory(j, 2) is the horizontal coordinate and PupilMemory(j, 1) is the vertical
        ' one, for samples 1 to Npupili(1).
        For j = 1 To ComAnalysis.Npupili(1)

            ' A status of 0 is drawn as a small dark green "0".
            If ComAnalysis.IPupilMemory(j) = 0 Then

                Dim a As Font = New Font("ＭＳ 明朝", 6, FontStyle.Regular)

                a1 = "0"

                MojiSize = g.MeasureString(a1, a)
                Wd = MojiSize.Width
                Hd = MojiSize.Height
                ' Each point is drawn at +x and again at -x, mirrored across the vertical axis,
                ' both in the upper half.
                Xc = as_xzero + ComAnalysis.PupilMemory(j, 2) * outq_xsca - Wd * 0.5
                Yc = as_yzero - ComAnalysis.PupilMemory(j, 1) * outq_ysca - Hd * 0.5
                g.DrawString(a1, a, Brushes.DarkGreen, Xc, Yc)
                Xc = as_xzero - ComAnalysis.PupilMemory(j, 2) * outq_xsca - Wd * 0.5
                Yc = as_yzero - ComAnalysis.PupilMemory(j, 1) * outq_ysca - Hd * 0.5
                g.DrawString(a1, a, Brushes.DarkGreen, Xc, Yc)

                '物体高ゼロならば
                If RayObjYV = 0.0# Then
                    Xc = as_xzero + ComAnalysis.PupilMemory(j, 2) * outq_xsca - Wd * 0.5
                    Yc = as_yzero + ComAnalysis.PupilMemory(j, 1) * outq_ysca - Hd * 0.5
                    g.DrawString(a1, a, Brushes.DarkGreen, Xc, Yc)
                    Xc = as_xzero - ComAnalysis.PupilMemory(j, 2) * outq_xsca - Wd * 0.5
                    Yc = as_yzero + ComAnalysis.PupilMemory(j, 1) * outq_ysca - Hd * 0.5
                    g.DrawString(a1, a, Brushes.DarkGreen, Xc, Yc)
                End If

                a.Dispose()
            Else
                Dim a As Font = New Font("ＭＳ 明朝", 6, FontStyle.Regular)
                '
                If ComAnalysis.ASTOP = 0 Then
                    a1 = "＋"
                Else
                    If ComAnalysis.IPupilMemory(j) < 0 Then
                        a1 = "V"
                    Else
                        If (ComAnalysis.IPupilMemory(j) < ComAnalysis.ASTOP) Then
                            a1 = "×"          '飛ばず
                        Else
                            If ComAnalysis.IPupilMemory(j) >= ComAnalysis.ASTOP Then
                                a1 = "＋"
                            End If
                        End If
                    End If
                End If
                ' The size is measured on the symbol chosen above; the blocks below repeat the
                ' same test to pick the brush.
                MojiSize = g.MeasureString(a1, a)
                Wd = MojiSize.Width
                Hd = MojiSize.Height
                Xc = as_xzero + ComAnalysis.PupilMemory(j, 2) * outq_xsca - Wd * 0.5
                Yc = as_yzero - ComAnalysis.PupilMemory(j, 1) * outq_ysca - Hd * 0.5
                If ComAnalysis.ASTOP = 0 Then
                    a1 = "＋"
                    g.DrawString(a1, a, Brushes.Magenta, Xc, Yc)
                Else

                    If ComAnalysis.IPupilMemory(j) < 0 Then
                        a1 = "V"
                        g.DrawString(a1, a, Brushes.Red, Xc, Yc)
                    Else
                        If ComAnalysis.IPupilMemory(j) < ComAnalysis.ASTOP Then
                            a1 = "×"          '飛ばず
                            g.DrawString(a1, a, Brushes.Red, Xc, Yc)
                        Else

                            If ComAnalysis.IPupilMemory(j) >= ComAnalysis.ASTOP Then
                                a1 = "＋"

                                g.DrawString(a1, a, Brushes.Magenta, Xc, Yc)
                            End If
                        End If
                    End If

                End If
                ' Mirrored copy at -x with the same symbol and colour.
                Xc = as_xzero - ComAnalysis.PupilMemory(j, 2) * outq_xsca - Wd * 0.5
                Yc = as_yzero - ComAnalysis.PupilMemory(j, 1) * outq_ysca - Hd * 0.5
                If ComAnalysis.ASTOP = 0 Then
                    a1 = "＋"
                    g.DrawString(a1, a, Brushes.Magenta, Xc, Yc)
                Else

                    If ComAnalysis.IPupilMemory(j) < 0 Then
                        a1 = "V"
                        g.DrawString(a1, a, Brushes.Red, Xc, Yc)
                    Else
                        If ComAnalysis.IPupilMemory(j) < ComAnalysis.ASTOP Then
                            a1 = "×"          '飛ばず
                            g.DrawString(a1, a, Brushes.Red, Xc, Yc)
                        Else

                            If ComAnalysis.IPupilMemory(j) >= ComAnalysis.ASTOP Then
                                a1 = "＋"

                                g.DrawString(a1, a, Brushes.Magenta, Xc, Yc)
                            End If
                        End If
                    End If

                End If
                ' On-axis objects get the two lower-half copies too, chosen by the same rule.
                If RayObjYV = 0.0# Then

                    Xc = as_xzero + ComAnalysis.PupilMemory(j, 2) * outq_xsca - Wd * 0.5
                    Yc = as_yzero + ComAnalysis.PupilMemory(j, 1) * outq_ysca - Hd * 0.5
                    If ComAnalysis.ASTOP = 0 Then
                        a1 = "＋"
                        g.DrawString(a1, a, Brushes.Magenta, Xc, Yc)
                    Else

                        If ComAnalysis.IPupilMemory(j) < 0 Then
                            a1 = "V"
                            g.DrawString(a1, a, Brushes.Red, Xc, Yc)
                        Else
                            If (ComAnalysis.IPupilMemory(j) < ComAnalysis.ASTOP) Then
                                a1 = "×"          '飛ばず
                                g.DrawString(a1, a, Brushes.Red, Xc, Yc)
                            Else
                                If ComAnalysis.IPupilMemory(j) >= ComAnalysis.ASTOP Then
                                    a1 = "＋"
                                    g.DrawString(a1, a, Brushes.Magenta, Xc, Yc)
                                End If
                            End If
                        End If


                    End If
                    Xc = as_xzero - ComAnalysis.PupilMemory(j, 2) * outq_xsca - Wd * 0.5
                    Yc = as_yzero + ComAnalysis.PupilMemory(j, 1) * outq_ysca - Hd * 0.5
                    If ComAnalysis.ASTOP = 0 Then
                        a1 = "＋"
                        g.DrawString(a1, a, Brushes.Magenta, Xc, Yc)
                    Else

                        If ComAnalysis.IPupilMemory(j) < 0 Then
                            a1 = "V"
                            g.DrawString(a1, a, Brushes.Red, Xc, Yc)
                        Else
                            If (ComAnalysis.IPupilMemory(j) < ComAnalysis.ASTOP) Then
                                a1 = "×"          '飛ばず
                                g.DrawString(a1, a, Brushes.Red, Xc, Yc)
                            Else
                                If ComAnalysis.IPupilMemory(j) >= ComAnalysis.ASTOP Then
                                    a1 = "＋"
                                    g.DrawString(a1, a, Brushes.Magenta, Xc, Yc)
                                End If
                            End If
                        End If

                    End If
                    '
                End If
                a.Dispose()
            End If
        Next j

        ' This method does not call Invalidate on OutQ, unlike the spot plot.
        g.Dispose()
        Font1.Dispose()
        BlueBrush.Dispose()

    End Sub
End Class
