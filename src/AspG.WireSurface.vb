' Draws a hidden-line wireframe of the two-variable function evaluated by rpn_calc onto the bitmap
' behind AspP, then writes fit statistics on it. One pass draws wires along idy1 for each ibx1,
' and a second pass draws wires along ibx1 for each idy1. Each grid point is rotated by yBetat,
' tilted by xAlphat and scaled to pixels. The form-level Ydpmin/Ydpmax arrays act as a floating
' horizon: a segment is drawn only if its end lies outside the screen band already covered in its
' pixel column. B0/B1 collect the sampled minimum and maximum, which are printed at the end
' together with an RMS line.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class AspG
	Inherits System.Windows.Forms.Form

	'-------------------------------------------------------------------------------
	' 関数名等 : Plot3DFP
	' 機能     : 2変数関数グラフの描画
	'-------------------------------------------------------------------------------
	' 返り値   : なし
	'********************************************************************************
	Private Sub Plot3DFP( _
	    ByRef inisolflag As Short, _
	    ByRef D3ColorFlagT As Short, _
	    ByRef D3ColorThickMt As Short, _
	    ByRef D3ColorThickNt As Object, _
	    ByRef MwireVt As Short, _
	    ByRef NwireVt As Short, _
	    ByRef xAlphat As Double, _
	    ByRef yBetat As Double)
		Dim F As String
		Dim m As Double ' s_row, s_col等でカウンタとして使ってはいけません．
		Dim FXY As Double
		Dim y As Double
		Dim s As String = ""
		Dim i As Short

		Dim B1, B0 As Double
		Dim xb, yd As Double
        Dim pai As Double
        Dim D3Color As Object
        Dim RColor, GColor, BColor As Integer
        Dim x1, y1, x2, y2 As Single
        Dim step_x, step_y As Double
        Dim x_view, y_view As Short
        Dim stX, stY As Short
        Dim pre_stX, pre_stY As Double
        Dim pre_x_view, pre_y_view As Double
        Dim diff_xy As Short
        Dim ydp_cnt As Short
        Dim ibx1, idy1, idx3, idx4 As Short
        '
        Dim f_xy(,) As Double
        Dim xa(,), ya(,) As Double
        '
        Dim myPen As System.Drawing.Pen
        Dim myGraphics As System.Drawing.Graphics
        Dim myFont As System.Drawing.Font
        Dim myBrush As System.Drawing.SolidBrush
        Dim myStrSize As SizeF
        Dim mew, meh As Double
        Dim posX, posY As Single
        myStrSize = New SizeF
        ' A bitmap is created only when none exists, so later calls draw over the current image
        ' rather than clearing it.
        If AspP.Image Is Nothing Then
            AspP.Image = New System.Drawing.Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
        End If
        '
        myGraphics = System.Drawing.Graphics.FromImage(AspP.Image)
        myFont = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
        myBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        ' Runtime errors after this point jump to ErrorHandler; errors in the allocations above
        ' are not caught there.
        On Error GoTo ErrorHandler

        If inisolflag = 1 Then
        ElseIf inisolflag = 2 Then
        End If

        ' The colour legend is only needed when wires are coloured by function value.
        If D3ColorFlagT = 1 Then
            ColorHanrei()
        End If
        ' A negative wire count disables its pass (see the checks below), while its absolute value
        ' still sizes the grids; only indices 1..abs are used.
        Dim abs_MwireVt As Short = System.Math.Abs(MwireVt)
        Dim abs_NwireVt As Short = System.Math.Abs(NwireVt)
        ReDim f_xy(abs_MwireVt, abs_NwireVt)
        ReDim xa(abs_MwireVt, abs_NwireVt)
        ReDim ya(abs_MwireVt, abs_NwireVt)

        ' At least two wires per direction are needed for a finite spacing. For example,
        ' as_xbmin=0, as_xbmax=10 and MwireVt=11 give step_x=1, so ibx1=1..11 samples 0,1,…,10.
        If (MwireVt >= 0) And (D3ColorThickMt <> 0) Then
            step_x = (as_xbmax - as_xbmin) / (abs_MwireVt - 1)
            step_y = (as_xdmax - as_xdmin) / (abs_NwireVt - 1)

            ' Converts the degree angles xAlphat and yBetat to radians for Math.Cos/Math.Sin.
            pai = 3.14159 / 180
            '----- 初期化 -----
            ydp_cnt = 1024
            ' Reset the horizon for columns 1..1024: the maximum starts at the top edge and the
            ' minimum at the bottom, so the first point to land in a column is always drawn.
            For idy1 = 1 To ydp_cnt
                Ydpmax(idy1) = 0
                Ydpmin(idy1) = AspP.Height
            Next idy1
            Dim x_ss, x_se, x_ds As Integer
            x_ss = abs_MwireVt
            x_se = 1
            x_ds = -1
            ' The walk order matters, because the first wire that reaches a column claims its band
            ' and later wires there show only outside it. When z_pye exceeds z_pys, rows run from
            ' 1 upward; otherwise they run from abs_MwireVt down.
            If z_pye > z_pys Then
                x_ss = 1
                x_se = abs_MwireVt
                x_ds = 1
            End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            For ibx1 = x_ss To x_se Step x_ds
                idx4 = 0
                idx3 = 0
                For idy1 = 1 To abs_NwireVt

                    '
                    ya(ibx1, idy1) = as_xbmin + step_x * (ibx1 - 1)
                    y = ya(ibx1, idy1)
                    xa(ibx1, idy1) = as_xdmin + step_y * (idy1 - 1)
                    m = xa(ibx1, idy1)
                    ' rpn_calc gets m from the as_xd grid (indexed by idy1) as its first argument
                    ' and y from the as_xb grid (indexed by ibx1) as its second; mode 1 or 2
                    ' follows inisolflag.
                    If inisolflag = 1 Then
                        f_xy(ibx1, idy1) = rpn_calc(m, y, 1) ' calc
                    ElseIf (inisolflag = 2) Then
                        f_xy(ibx1, idy1) = rpn_calc(m, y, 2) ' calc
                    End If

                    ' A nonzero Rpol_Error after any single evaluation stops the whole plot; the
                    ' drawing objects are released here because Exit Sub skips the cleanup at the
                    ' end.
                    If (inisolflag = 1) And (Rpol_Error <> 0) Then
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        MsgBox("初期値が不適切です. (Plot3DFP)", MsgBoxStyle.OkOnly, AppName)
                        myGraphics.Dispose()
                        myFont.Dispose()
                        myBrush.Dispose()
                        Exit Sub
                    ElseIf (inisolflag = 2) And (Rpol_Error <> 0) Then
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        MsgBox("不適切な解係数が生じました. (Plot3DFP)", MsgBoxStyle.OkOnly, AppName)
                        myGraphics.Dispose()
                        myFont.Dispose()
                        myBrush.Dispose()
                        Exit Sub
                    End If

                    ' Minimum and maximum are seeded from the first point of this pass. The second
                    ' pass reseeds only when this pass is off; otherwise it keeps folding into these values.
                    If ((ibx1 = x_ss) And (idy1 = 1)) Then
                        B0 = f_xy(ibx1, idy1)
                        B1 = f_xy(ibx1, idy1)
                    Else
                        If B0 > f_xy(ibx1, idy1) Then
                            B0 = f_xy(ibx1, idy1)
                        End If
                        If B1 < f_xy(ibx1, idy1) Then
                            B1 = f_xy(ibx1, idy1)
                        End If
                    End If
                    ' ColorSelect maps the value over the fixed range as_ydmin..as_ydmax, not over
                    ' B0..B1, so colours stay comparable between plots; with the flag off,
                    ' RColor/GColor/BColor keep their earlier values.
                    If D3ColorFlagT <> 0 Then
                        ColorSelect(f_xy(ibx1, idy1), as_ydmin, as_ydmax, RColor, GColor, BColor)
                        D3Color = RGB(RColor, GColor, BColor)
                    End If
                    ' Rotation about the vertical axis by yBetat, then a tilt by xAlphat. With
                    ' both angles 0, xb = xa and yd = f, a plain side view with the value as
                    ' height.
                    xb = xa(ibx1, idy1) * Math.Cos(yBetat * pai) + ya(ibx1, idy1) * Math.Sin(yBetat * pai)
                    yd = f_xy(ibx1, idy1) * Math.Cos(xAlphat * pai) - (-xa(ibx1, idy1) * Math.Sin(yBetat * pai) + ya(ibx1, idy1) * Math.Cos(yBetat * pai)) * Math.Sin(xAlphat * pai)
                    '
                    xb = as_xzero + (xb - xpmin) * as_xpsca + as_xzero_move
                    ' Subtracting flips the axis so larger values go up the screen, e.g.
                    ' as_yzero=400, ypmin=0, as_ypsca=20, yd=5 and no move give pixel row 300.
                    yd = as_yzero - (yd - ypmin) * as_ypsca + as_yzero_move

                    ' CShort rounds to the nearest integer (halves to even) and raises an overflow
                    ' outside the Short range, which lands in ErrorHandler.
                    stX = CShort(xb)
                    stY = CShort(yd)
                    diff_xy = idx4 - idx3
                    ' At the first point of a wire the previous point is the point itself, so the
                    ' first DrawLine is zero length and no segment joins the end of one wire to
                    ' the start of the next.
                    If (idy1 = 1) Then
                        idx3 = 1
                        pre_stX = stX
                        pre_stY = stY
                    Else
                        idx3 = idx4
                        pre_stX = pre_x_view
                        pre_stY = pre_y_view
                    End If

                    ' The previous point advances even when the segment is hidden, so the next
                    ' visible segment still starts at the true neighbouring grid point.
                    pre_x_view = stX
                    pre_y_view = stY
                    idx4 = idy1

                    x_view = abs_NwireVt * xb / (as_xzero + (xpmax - xpmin) * as_xpsca)
                    y_view = abs_MwireVt * yd / (as_yzero + (ypmax - ypmin) * as_ypsca)

                    ' A smaller row is higher on screen, so this draws the segment when its end
                    ' rises above everything already drawn in column stX, and raises that column's
                    ' upper edge.
                    If stY < Ydpmin(stX) Then '←stYとYpdminの大小で描くか描かないかを判断
                        Ydpmin(stX) = stY
                        x1 = pre_stX
                        y1 = pre_stY
                        x2 = stX
                        y2 = stY

                        myPen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, RColor, GColor, BColor), D3ColorThickMt)
                        ' Without value colouring the pen is red for the initial-value surface
                        ' (inisolflag 1) and dark green for the solution surface (inisolflag 2).
                        If (inisolflag = 1) And (D3ColorFlagT = 0) Then
                            myPen.Color = System.Drawing.Color.Red
                        ElseIf (inisolflag = 2) And (D3ColorFlagT = 0) Then
                            myPen.Color = System.Drawing.Color.DarkGreen
                        End If
                        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
                        myPen.Dispose()
                    End If
                    ' Mirror test for the lower edge: the segment shows when its end falls below
                    ' everything already drawn in column stX.
                    If stY > Ydpmax(stX) Then
                        Ydpmax(stX) = stY
                        x1 = pre_stX
                        y1 = pre_stY
                        x2 = stX
                        y2 = stY
                        myPen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, RColor, GColor, BColor), D3ColorThickMt)
                        If (inisolflag = 1) And (D3ColorFlagT = 0) Then
                            myPen.Color = System.Drawing.Color.Red
                        ElseIf (inisolflag = 2) And (D3ColorFlagT = 0) Then
                            myPen.Color = System.Drawing.Color.DarkGreen
                        End If
                        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
                        myPen.Dispose()
                    End If
                Next
            Next
        End If
        ' The second pass runs unless NwireVt is negative or the N line thickness is zero,
        ' independently of whether the first pass ran.
        If (NwireVt < 0) Or (D3ColorThickNt = 0) Then
        Else
            step_x = (as_xbmax - as_xbmin) / (abs_MwireVt - 1)
            step_y = (as_xdmax - as_xdmin) / (abs_NwireVt - 1)

            pai = 3.14159 / 180
            '----- 初期化 -----
            ydp_cnt = 1024
            For idy1 = 1 To ydp_cnt
                Ydpmax(idy1) = 0
                Ydpmin(idy1) = VB6.PixelsToTwipsY(AspP.Height)
            Next idy1
            '----- グラフスキャン -----
            Dim y_ss, y_se, y_ds As Integer
            y_ss = abs_NwireVt
            y_se = 1
            y_ds = -1
            ' Same front-first ordering as the first pass, here for columns, chosen from x_pye and
            ' x_pys.
            If x_pye > x_pys Then
                y_ss = 1
                y_se = abs_NwireVt
                y_ds = 1
            End If
            ' For each fixed idy1, walking ibx1 draws the cross wires, so together with the first
            ' pass the surface becomes a grid.
            For idy1 = y_ss To y_se Step y_ds
                idx4 = 0
                idx3 = 0
                For ibx1 = 1 To abs_MwireVt

                    '
                    xa(ibx1, idy1) = as_xdmin + step_y * (idy1 - 1)
                    m = xa(ibx1, idy1)
                    ya(ibx1, idy1) = as_xbmin + step_x * (ibx1 - 1)
                    y = ya(ibx1, idy1)

                    If inisolflag = 1 Then
                        f_xy(ibx1, idy1) = rpn_calc(m, y, 1) ' calc
                    ElseIf inisolflag = 2 Then
                        f_xy(ibx1, idy1) = rpn_calc(m, y, 2) ' calc
                    End If

                    If (inisolflag = 1) And (Rpol_Error <> 0) Then
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        MsgBox("初期値が不適切です. (Plot3DFP)", MsgBoxStyle.OkOnly, AppName)
                        myGraphics.Dispose()
                        myFont.Dispose()
                        myBrush.Dispose()
                        Exit Sub
                    ElseIf (inisolflag = 2) And (Rpol_Error <> 0) Then
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        MsgBox("不適切な解係数が生じました. (Plot3DFP)", MsgBoxStyle.OkOnly, AppName)
                        myGraphics.Dispose()
                        myFont.Dispose()
                        myBrush.Dispose()
                        Exit Sub
                    End If

                    If (idy1 = y_ss) And (ibx1 = 1) Then
                        If (MwireVt < 0) Or (D3ColorThickMt = 0) Then
                            B0 = f_xy(ibx1, idy1)
                            B1 = f_xy(ibx1, idy1)
                        End If
                    Else
                        If B0 > f_xy(ibx1, idy1) Then
                            B0 = f_xy(ibx1, idy1)
                        End If
                        If B1 < f_xy(ibx1, idy1) Then
                            B1 = f_xy(ibx1, idy1)
                        End If
                    End If
                    If D3ColorFlagT <> 0 Then
                        ColorSelect(f_xy(ibx1, idy1), as_ydmin, as_ydmax, RColor, GColor, BColor)
                    End If

                    xb = xa(ibx1, idy1) * Math.Cos(yBetat * pai) + ya(ibx1, idy1) * Math.Sin(yBetat * pai)
                    yd = f_xy(ibx1, idy1) * Math.Cos(xAlphat * pai) - (-xa(ibx1, idy1) * Math.Sin(yBetat * pai) + ya(ibx1, idy1) * Math.Cos(yBetat * pai)) * Math.Sin(xAlphat * pai)
                    '
                    xb = as_xzero + (xb - xpmin) * as_xpsca + as_xzero_move
                    yd = as_yzero - (yd - ypmin) * as_ypsca + as_yzero_move

                    ' Under Option Strict Off this assignment converts implicitly, with the same
                    ' rounding and overflow behaviour as CShort in the first pass.
                    stX = xb
                    stY = yd
                    diff_xy = idx4 - idx3
                    If (ibx1 = 1) Then
                        idx3 = 1
                        pre_stX = stX
                        pre_stY = stY
                    Else
                        idx3 = idx4
                        pre_stX = pre_x_view
                        pre_stY = pre_y_view
                    End If
                    idx4 = idy1
                    pre_x_view = stX
                    pre_y_view = stY
                    x_view = abs_NwireVt * xb / (as_xzero + (xpmax - xpmin) * as_xpsca)
                    y_view = abs_MwireVt * yd / (as_yzero + (ypmax - ypmin) * as_ypsca)

                    If stY < Ydpmin(stX) Then
                        Ydpmin(stX) = stY
                        x1 = pre_stX
                        y1 = pre_stY
                        x2 = stX
                        y2 = stY
                        ' D3ColorThickNt is an Object, so its width is converted with CSng here,
                        ' while the first pass uses the Short D3ColorThickMt directly.
                        myPen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, RColor, GColor, BColor), CSng(D3ColorThickNt))
                        '
                        If (inisolflag = 1) And (D3ColorFlagT = 0) Then
                            myPen.Color = System.Drawing.Color.Red
                        ElseIf (inisolflag = 2) And (D3ColorFlagT = 0) Then
                            myPen.Color = System.Drawing.Color.DarkGreen
                        End If
                        '
                        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
                        myPen.Dispose()
                    End If
                    If stY > Ydpmax(stX) Then
                        Ydpmax(stX) = stY
                        x1 = pre_stX
                        y1 = pre_stY
                        x2 = stX
                        y2 = stY
                        myPen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, RColor, GColor, BColor), CSng(D3ColorThickNt))
                        '
                        If (inisolflag = 1) And (D3ColorFlagT = 0) Then
                            myPen.Color = System.Drawing.Color.Red
                        ElseIf (inisolflag = 2) And (D3ColorFlagT = 0) Then
                            myPen.Color = System.Drawing.Color.DarkGreen
                        End If
                        '
                        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
                        myPen.Dispose()
                    End If
                Next
            Next
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        '-------------
        '最小二乗法適用の場合
        If inisolflag = 1 Then
            ' The initial RMS is not computed here; RmsIni is displayed as already held by the
            ' form.
            F = VB6.Format(RmsIni, "0.00000E+00")
            ' The @ placeholders right-justify the formatted number in an 11-character field,
            ' padding on the left with spaces.
            F = VB6.Format(F, "@@@@@@@@@@@")
            F = "初期RMS(f値－測定値)=" & F
            myStrSize = myGraphics.MeasureString(F, myFont)
            mew = myStrSize.Width
            meh = myStrSize.Height
            posX = meh / 2
            ' Text rows are one line height apart with a tenth-line top margin: maximum on row 3,
            ' minimum on row 4, RMS on row 5.
            posY = meh * (1 / 10) + meh * 5
            myGraphics.DrawString(F, myFont, System.Drawing.Brushes.Red, posX, posY)
        ElseIf inisolflag = 2 Then

            m = 0

            ' RMS over data points AspStepSV..AspStepEV of the solution function minus Ydata. For
            ' example, residuals 3 and 4 give sqrt((9+16)/2) ≈ 3.536.
            For i = AspStepSV To AspStepEV
                xb = Xdata(i)
                y = Xdatb(i)
                FXY = rpn_calc(xb, y, 2) ' calc
                m = m + (FXY - Ydata(i)) ^ 2 ' RMS計算の実行
            Next

            ' The count includes both ends, so a single point (start = end) divides by 1.
            i = AspStepEV - AspStepSV + 1

            m = Math.Sqrt(m / i)
            '解RMS算出
            RmsSol = m
            '--------------------------------------------
            F = VB6.Format(m, "0.00000E+00")
            F = VB6.Format(F, "@@@@@@@@@@@")

            F = "解RMS(f値－測定値)=" & F

            y = 0 ' Initialize
            ' The ratio is appended only when RmsIni is nonzero; otherwise s keeps its empty
            ' initial value and only the RMS is shown.
            If RmsIni <> 0.0# Then ' Zero Devided Error Prevent
                y = RmsSol / RmsIni
                s = VB6.Format(y, "0.000E+00")
                s = VB6.Format(s, "@@@@@@@@@")
                s = " (初期値比" & s & ")"
            End If
            F = F + s

            myStrSize = myGraphics.MeasureString(F, myFont)
            mew = myStrSize.Width
            meh = myStrSize.Height
            posX = meh / 2
            posY = meh * (1 / 10) + meh * 5
            myGraphics.DrawString(F, myFont, System.Drawing.Brushes.DarkGreen, posX, posY)
        End If

        '最大最小の計算
        '最大値
        F = VB6.Format(B1, "0.000E+00")
        F = VB6.Format(F, "@@@@@@@@@")
        F = "関数最大値=" & F
        myStrSize = myGraphics.MeasureString(F, myFont)
        mew = myStrSize.Width
        meh = myStrSize.Height
        ' Right-aligns the text, leaving one line height of margin from the right edge of AspP.
        posX = AspP.Width - mew - meh 'メッセージの開始位置x
        posY = meh * (1 / 10) + meh * 3
        If inisolflag = 1 Then
            myGraphics.DrawString(F, myFont, System.Drawing.Brushes.Red, posX, posY)
        ElseIf inisolflag = 2 Then
            myGraphics.DrawString(F, myFont, System.Drawing.Brushes.DarkGreen, posX, posY)
        End If

        '最小値
        F = VB6.Format(B0, "0.000E+00")
        F = VB6.Format(F, "@@@@@@@@@")
        F = "関数最小値=" & F
        myStrSize = myGraphics.MeasureString(F, myFont)
        mew = myStrSize.Width
        meh = myStrSize.Height
        posX = AspP.Width - mew - meh 'メッセージの開始位置x
        posY = meh * (1 / 10) + meh * 4
        '
        If inisolflag = 1 Then
            myGraphics.DrawString(F, myFont, System.Drawing.Brushes.Red, posX, posY)
        ElseIf inisolflag = 2 Then
            myGraphics.DrawString(F, myFont, System.Drawing.Brushes.DarkGreen, posX, posY)
        End If

        ' Invalidate makes AspP repaint so the bitmap drawn above becomes visible.
        myGraphics.Dispose()
        myFont.Dispose()
        myBrush.Dispose()
        AspP.Invalidate()
        Exit Sub

ErrorHandler:
        ' Restores the cursor, releases the drawing objects and closes file number 9; the plot
        ' stops without any message.
        If Err.Number <> 0 Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            myGraphics.Dispose()
            myFont.Dispose()
            myBrush.Dispose()
            FileClose(9)
            ' ---------------------------------------------------------
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Else
        End If
    End Sub
End Class
