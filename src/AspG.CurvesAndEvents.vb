' Draws the starting-coefficient curve and the fitted curve of a least-squares fit over the data
' plot held in the AspP bitmap, and handles this form's menu, resize and colour-scale events. Both
' plot routines read the shared arrays Xdata, Xdatb and Ydata and the scaling values as_xdmin,
' as_xsca, as_xzero, as_ydmin, as_ydmax, as_ysca and as_yzero, which must already describe the
' plot area. PlotIniKei fills YdataIni over the AspStepSV..AspStepEV window. PlotSolKei fills
' YdataSol over all NOBS points and reports the residual RMS over that window. The view menu items
' set D3orD2ColorType and a window title before showing AspG2. ColorSelect turns a value into an
' RGB colour on a six-band scale.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing.Printing

' ｛最小二乗法計算｝   
Partial Friend Class AspG
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Evaluates the curve for the starting coefficients with rpn_calc mode 1, or with the
    ''' AspThetaIni formula when AspType is 1, and draws it in red onto the shared bitmap.
    ''' </summary>
    Private Sub PlotIniKei()

        ' The bitmap is created only once, so both plot routines draw over the same image and
        ' their curves stay on it together.
        If Me.AspP.Image Is Nothing Then
            Me.AspP.Image = New Bitmap(Me.AspP.ClientRectangle.Width, Me.AspP.ClientRectangle.Height)
        End If

        Dim i, j, m, k As Short
        Dim xi, xj, xk, yi, yj, yk As Double
        Dim a, b, c, d, e, f As Double
        Dim r3, lc As String
        Dim f3Width, f3Height, p, q, r, s, t, u As Double
        ' 作図域の作成と色指定
        Dim G As Graphics = Graphics.FromImage(Me.AspP.Image)
        ' フォントの設定
        Dim fnt As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Size3 As New SizeF

        Dim xA2 As Single
        Dim yA2 As Single
        Dim xB2 As Single
        Dim yB2 As Single
        Dim xC2 As Single
        Dim yC2 As Single


        '  X軸用の直線の色属性を設定する
        Dim mypen As New Pen(Color.Red, 3)
        Dim mypen6 As New Pen(Color.Red, 2)
        mypen6.DashStyle = Drawing2D.DashStyle.Dash
        Dim mypen3 As New Pen(Color.Blue, 5)
        mypen3.DashStyle = Drawing2D.DashStyle.DashDot
        Dim mypen4 As New Pen(Color.Blue, 5)
        mypen4.DashStyle = Drawing2D.DashStyle.DashDotDot

        Dim mypen5 As New Pen(Color.Cyan, 3)
        mypen5.DashStyle = Drawing2D.DashStyle.Dot

        Dim mypen7 As New Pen(Color.Red, 3)
        mypen7.DashStyle = Drawing2D.DashStyle.Dot

On Error GoTo overke
        ' The slot order is fixed: slot 1 is the x² coefficient b, slot 2 is c, slot 3 is the x⁴
        ' coefficient a, and slots 4 to 6 are the x⁶, x⁸ and x¹⁰ terms.
        If AspType = 1 Then
            b = AspThetaIni(1)
            c = AspThetaIni(2)
            a = AspThetaIni(3)
            d = AspThetaIni(4)
            e = AspThetaIni(5)
            f = AspThetaIni(6)
        End If

        ' 初期値との凡例
        r3 = "－ 初期値"
        Size3 = G.MeasureString(r3, fnt)
        f3Width = Size3.Width
        f3Height = Size3.Height

        ' The legend is right-aligned to the control's width on the second text row; PlotSolKei
        ' uses the third row, so the two legends stack.
        xC2 = Me.AspP.Width - f3Width
        yC2 = f3Height * 0.5 + f3Height
        G.DrawString(r3, fnt, Brushes.Red, xC2, yC2)

        ' Data x maps to pixels as (X − as_xdmin)·as_xsca + as_xzero; for example, with as_xdmin
        ' 0, as_xsca 10 and as_xzero 50, X = 3 gives pixel 80.
        p = (Xdata(AspStepSV) - as_xdmin) * as_xsca + as_xzero
        q = (Xdata(AspStepEV) - as_xdmin) * as_xsca + as_xzero
        ' r is the baseline pixel and s is the pixel of as_ydmax, so a line from r to s spans the
        ' full data height.
        r = as_yzero
        s = as_yzero - (as_ydmax - as_ydmin) * as_ysca

        ' A cyan marker is drawn only when the window edge lies strictly between the first and
        ' last sample.
        If 1 < AspStepSV And AspStepSV < NOBS Then
            xA2 = p
            yA2 = r
            xB2 = p
            yB2 = s
            G.DrawLine(mypen5, xA2, yA2, xB2, yB2)

        End If

        If 1 < AspStepEV And AspStepEV < NOBS Then
            xA2 = q
            yA2 = r
            xB2 = q
            yB2 = s
            G.DrawLine(mypen5, xA2, yA2, xB2, yB2)
        End If

        i = AspStepSV
        j = AspStepEV

        k = j - i + 1
        xj = (Xdata(i) - as_xdmin) * as_xsca + as_xzero
        xk = Xdata(i)
        yk = Xdatb(i)
        yi = rpn_calc(xk, yk, 1)
        YdataIni(i) = yi
        ' Screen y grows downward, so the value is negated: with as_ydmin 0, as_ysca 20 and
        ' as_yzero 300, y = 2 maps to pixel 260.
        yj = -(yi - as_ydmin) * as_ysca + as_yzero

        For m = i + 1 To j

            xi = (Xdata(m) - as_xdmin) * as_xsca + as_xzero
            xk = Xdata(m)
            yk = Xdatb(m)

            If AspType = 1 Then

                ' This is the radicand of the conic term b·x²/(1+√(1−(c+1)·b²·x²)). A negative
                ' value would make Sqrt return NaN, so the plot stops and focus goes back to the
                ' TextCv input.
                yi = 1 - b * b * (c + 1) * xk * xk
                If yi < 0 Then
                    MsgBox("初期値が不適切です" & vbCrLf & "(負値のSQRTを計算しようとしました)", , AppName)
                    AspFit.Controls("TextCv").Focus()
                    Exit Sub
                End If
                yi = b * xk * xk / (1 + Math.Sqrt(yi))
                yi = yi + a * xk ^ 4 + d * xk ^ 6 + e * xk ^ 8 + f * xk ^ 10
                YdataIni(m) = yi
            Else
                yi = rpn_calc(xk, yk, 1)
                If Rpol_Error <> 0 Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("初期係数が不適切です. (PlotIniKei)", , AppName)
                    Exit Sub
                End If

                YdataIni(m) = yi

            End If


            yk = -(yi - as_ydmin) * as_ysca + as_yzero
            ' With fewer than 30 points the point-to-point polyline is skipped and replaced by the
            ' sampled curve below, but YdataIni is still filled for every point in the window.
            If NOBS < 30 Then GoTo jump005
            xA2 = xj
            yA2 = yj
            xB2 = xi
            yB2 = yk
            G.DrawLine(mypen6, xA2, yA2, xB2, yB2)

jump005:
            xj = xi
            yj = yk
        Next m
        ' The curve is sampled at 30 equal steps over the whole data range, not only over the
        ' window. With Xdata(1) = 0 and Xdata(NOBS) = 15 the step is 0.5 and the last sample is at
        ' 15.
        If NOBS < 30 Then
            xj = (Xdata(1) - as_xdmin) * as_xsca + as_xzero
            xk = Xdata(1)
            yk = Xdatb(1)
            yj = -(rpn_calc(xk, yk, 1) - as_ydmin) * as_ysca + as_yzero

            For m = 1 To 30
                xi = (Xdata(1) + ((Xdata(NOBS) - Xdata(1)) / 30) * m - as_xdmin) * as_xsca + as_xzero
                xk = Xdata(1) + ((Xdata(NOBS) - Xdata(1)) / 30) * m
                yk = 0
                yi = rpn_calc(xk, yk, 1)
                If Rpol_Error <> 0 Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("初期係数が不適切です. (PlotIniKei)", , AppName)
                    Exit Sub
                End If
                yk = -(yi - as_ydmin) * as_ysca + as_yzero
                xA2 = xj
                yA2 = yj
                xB2 = xi
                yB2 = yk
                G.DrawLine(mypen, xA2, yA2, xB2, yB2)

                xj = xi
                yj = yk
            Next m

        End If
        ' The number is formatted in scientific notation and then padded by the @ pattern to
        ' eleven characters, so values of different lengths line up.
        If AspPlotFlag = 1 Then
            r3 = VB6.Format(RmsIni, "0.00000E+00")
            r3 = VB6.Format(r3, "@@@@@@@@@@@")
            r3 = "初期RMS(f(xi) - yi)=" & r3
            Size3 = G.MeasureString(r3, fnt)
            f3Width = Size3.Width
            f3Height = Size3.Height

            xC2 = f3Height * 0.5
            yC2 = f3Height * 0.5 + f3Height * 4
            G.DrawString(r3, fnt, Brushes.Red, xC2, yC2)

        End If

        ' In mode 2 the routine returns right after drawing and does not bring the fit dialog
        ' forward.
        If AspPlotFlag = 2 Then
            G.Dispose()
            Me.AspP.Invalidate()
            Exit Sub
        End If

        ' Hiding and then showing the dialog brings it back in front of this form, before focus
        ' moves to whichever run button is visible.
        AspFit.Hide()

        ' 20040111
        AspFit.Show()

        ' If 20040508 (AspGを閉じてもAspFitだけが残る)
        If AspFit.Execute.Visible Then
            AspFit.Execute.Focus()
        Else
            If AspFit.Execute2.Visible Then
                AspFit.Execute2.Focus()
            End If
        End If

        ' デバイスコンテキストを開放
        G.Dispose()
        Me.AspP.Invalidate()
        Exit Sub
' Every runtime error after the On Error line lands here, not just overflow, and the same message
' is shown for all of them.
overke:

        MsgBox("オーバーフローしました", , AppName)

    End Sub
    ''' <summary>
    ''' Draws the fitted curve from rpn_calc mode 2, or from the AspTheta formula when AspType is 1,
    ''' in dark green over all NOBS points. It then prints the RMS of the fit over the step window.
    ''' </summary>
    Private Sub PlotSolKei()
        ' 近似計算結果のプロット

        Dim j As Short
        Dim nix, nixx, nixxx, niy, niyy, niyyy As Double
        Dim xk, yk As Double
        Dim a, b, c, d, e, f As Double
        Dim allxmin0, allxmax0 As Double

        Dim xi, xj, yi, yj As Double

        Dim rms As Double
        Dim r3, r4 As String
        Dim lc As String = ""
        Dim f3Width, f3Height, p, q, r, s, t, u As Double


        If Me.AspP.Image Is Nothing Then
            Me.AspP.Image = New Bitmap(Me.AspP.ClientRectangle.Width, Me.AspP.ClientRectangle.Height)
        End If

        ' 作図域の作成と色指定
        Dim G As Graphics = Graphics.FromImage(Me.AspP.Image)
        ' フォントの設定
        Dim fnt As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim s1 As New SolidBrush(Color.Black)
        Dim Size3 As New SizeF

        Dim xA2 As Single
        Dim yA2 As Single
        Dim xB2 As Single
        Dim yB2 As Single
        Dim xC2 As Single
        Dim yC2 As Single


        '  X軸用の直線の色属性を設定する
        Dim mypen As New Pen(Color.Red, 3)
        Dim mypen1a As New Pen(Color.Blue, 5)
        mypen1a.DashStyle = Drawing2D.DashStyle.Dash
        Dim mypen3 As New Pen(Color.Blue, 5)

        mypen3.DashStyle = Drawing2D.DashStyle.DashDot
        Dim mypen4 As New Pen(Color.Blue, 5)
        mypen4.DashStyle = Drawing2D.DashStyle.DashDotDot

        Dim mypen5 As New Pen(Color.Cyan, 3)
        mypen5.DashStyle = Drawing2D.DashStyle.Dot

        Dim mypen7 As New Pen(Color.Cyan, 3)
        mypen7.DashStyle = Drawing2D.DashStyle.Dot

        Dim nnn As Short
        Dim aa As Double

        On Error GoTo overke

        If AspType = 1 Then
            b = AspTheta(1)
            c = AspTheta(2)
            a = AspTheta(3)
            d = AspTheta(4)
            e = AspTheta(5)
            f = AspTheta(6)
        End If

        ' 近似解の凡例
        r3 = " － 近似解"
        Size3 = G.MeasureString(r3, fnt)
        f3Width = Size3.Width
        f3Height = Size3.Height

        xC2 = Me.AspP.Width - f3Width
        yC2 = f3Height * 0.5 + f3Height * 2
        G.DrawString(r3, fnt, Brushes.DarkGreen, xC2, yC2)
        ' The fitted curve starts at point 1 and covers the whole data set, whereas the initial
        ' curve covers only AspStepSV..AspStepEV.
        xj = (Xdata(1) - as_xdmin) * as_xsca + as_xzero
        xk = Xdata(1)
        yk = Xdatb(1)
        yi = rpn_calc(xk, yk, 2)
        If Rpol_Error <> 0 Then
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox("不適切な解係数が生じました. (PlotSolKei)", , AppName)
            ' Each early exit disposes the Graphics object and the pens before returning.
            G.Dispose() : mypen.Dispose() : mypen1a.Dispose() : mypen3.Dispose() : mypen4.Dispose() : mypen5.Dispose() : mypen7.Dispose()
            Exit Sub
        End If
        YdataSol(1) = yi
        yj = -(yi - as_ydmin) * as_ysca + as_yzero

        For j = 2 To NOBS
            xi = (Xdata(j) - as_xdmin) * as_xsca + as_xzero
            xk = Xdata(j)
            yk = Xdatb(j)
            If AspType = 1 Then
                yi = 1 - b * b * (c + 1) * xk * xk
                If yi < 0 Then
                    MsgBox("初期値が不適切です" & vbCrLf & "(負値のSQRTを計算しようとしました)", , AppName)
                    ' This late-bound call indexes the IniKei control array through an Object,
                    ' which compiles only because Option Strict is Off.
                    CObj(AspFit.Controls("IniKei"))(1).Focus()
                    G.Dispose() : mypen.Dispose() : mypen1a.Dispose() : mypen3.Dispose() : mypen4.Dispose() : mypen5.Dispose() : mypen7.Dispose()
                    Exit Sub
                End If
                yi = b * xk * xk / (1 + Math.Sqrt(yi))
                yi = yi + a * xk ^ 4 + d * xk ^ 6 + e * xk ^ 8 + f * xk ^ 10
                YdataSol(j) = yi
            Else
                yi = rpn_calc(xk, yk, 2)
                If Rpol_Error <> 0 Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("不適切な解係数が生じました. (PlotSolKei)", , AppName)
                    G.Dispose() : mypen.Dispose() : mypen1a.Dispose() : mypen3.Dispose() : mypen4.Dispose() : mypen5.Dispose() : mypen7.Dispose()
                    Exit Sub
                End If

                YdataSol(j) = yi
            End If
            yk = -(yi - as_ydmin) * as_ysca + as_yzero
            ' As in PlotIniKei, sparse data skip the polyline, but YdataSol(j) is still stored for
            ' every point.
            If NOBS < 30 Then GoTo jump005


            xA2 = xj
            yA2 = yj
            xB2 = xi
            yB2 = yk

            mypen.Width = 5

            G.DrawLine(Pens.DarkGreen, xA2, yA2, xB2, yB2)
jump005:
            xj = xi
            yj = yk
        Next j

        If NOBS < 30 Then
            xj = (Xdata(1) - as_xdmin) * as_xsca + as_xzero
            xk = Xdata(1)
            yk = Xdatb(1)
            ' The sampled curve passes 0 as the second argument throughout, whereas the per-point
            ' loop passes Xdatb.
            yj = -(rpn_calc(xk, 0, 2) - as_ydmin) * as_ysca + as_yzero
            If Rpol_Error <> 0 Then
                System.Windows.Forms.Cursor.Current = Cursors.Default
                MsgBox("不適切な解係数が生じました. (PlotSolKei)", , AppName)
                G.Dispose() : mypen.Dispose() : mypen1a.Dispose() : mypen3.Dispose() : mypen4.Dispose() : mypen5.Dispose() : mypen7.Dispose()
                Exit Sub
            End If



            For j = 2 To 31
                ' Steps are one 30th of the range for j-1 = 1..30. With Xdata(1) 0 and Xdata(NOBS)
                ' 30 the points are 1 to 30.
                xi = (Xdata(1) + ((Xdata(NOBS) - Xdata(1)) / 30) * (j - 1) - as_xdmin) * as_xsca + as_xzero
                xk = Xdata(1) + ((Xdata(NOBS) - Xdata(1)) / 30) * (j - 1)
                yk = 0
                yi = rpn_calc(xk, yk, 2)
                If Rpol_Error <> 0 Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("不適切な解係数が生じました. (PlotSolKei)", , AppName)
                    G.Dispose() : mypen.Dispose() : mypen1a.Dispose() : mypen3.Dispose() : mypen4.Dispose() : mypen5.Dispose() : mypen7.Dispose()
                    Exit Sub
                End If
                yk = -(yi - as_ydmin) * as_ysca + as_yzero


                xA2 = xj
                yA2 = yj
                xB2 = xi
                yB2 = yk

                mypen.Width = 5

                G.DrawLine(Pens.DarkGreen, xA2, yA2, xB2, yB2)

                xj = xi
                yj = yk
            Next j
        End If


        ' The RMS is the square root of the mean squared difference between rpn_calc(x, 0, 2) and
        ' Ydata over the window. For example, residuals of 3 and 4 give √((9+16)/2) ≈ 3.54.
        rms = 0
        For j = AspStepSV To AspStepEV
            xk = Xdata(j)
            yk = 0
            yi = rpn_calc(xk, yk, 2)
            rms = rms + (yi - Ydata(j)) ^ 2
        Next j
        j = AspStepEV - AspStepSV + 1
        rms = Math.Sqrt(rms / j)
        r4 = VB6.Format(rms, "0.00000E+00")
        r4 = VB6.Format(r4, "@@@@@@@@@@@")
        r4 = "解RMS(f(xi) - yi)=" & r4


        aa = 0

        ' The ratio comes from the RmsSol and RmsIni values, not from the local rms. It is added
        ' only when RmsIni is nonzero, which avoids dividing by zero; for example, 1E-04 over
        ' 1E-02 is shown as 1.000E-02.
        If RmsIni <> 0 Then
            aa = RmsSol / RmsIni
            lc = VB6.Format(aa, "0.000E+00")
            lc = VB6.Format(lc, "@@@@@@@@@")
            lc = " (初期値比" & lc & ")"
        End If

        r4 = r4 & lc

        Size3 = G.MeasureString(r4, fnt)
        f3Width = Size3.Width
        f3Height = Size3.Height

        ' The text is placed on the fifth row at the left, the same spot PlotIniKei uses for the
        ' initial RMS.
        xC2 = f3Height * 0.5
        yC2 = f3Height * 0.5 + f3Height * 4
        s1.Color = Color.DarkGreen
        G.DrawString(r4, fnt, s1, xC2, yC2)

        AspFit.Hide()
        AspFit.Show()
        ' 20040504
        AspFit.Tojiru.Focus()

        ' デバイスコンテキストを開放

        G.Dispose()
        Me.AspP.Invalidate()
        Exit Sub
overke:
        ' Any runtime error shows its number, and the routine returns without disposing the
        ' drawing objects.
        If Err.Number <> 0 Then
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox("初期値またはデータが不適切です. PlotSolKeiErr.Number=" & Err.Number)
            Exit Sub
        End If

    End Sub
    Private Sub AspP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AspP.Click

    End Sub
    Private Sub AspP_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles AspP.Paint

    End Sub
    Private Sub AspP_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AspP.Resize

    End Sub
    Public Sub CenterSect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CenterSect.Click

        Dim index As Short = CenterSect.GetIndex(eventSender)
        Dim r As String
        ' The 3D and 2D views need spline data, so they are refused while spline mode is on and
        ' AspPlotFlag has not reached 4.
        If AspSplineMode = 1 And AspPlotFlag <> 4 Then
            r = "スプライン補間が実行されていません"
            MsgBox(r, , AppName)
            Exit Sub
        End If

        ' The view type chosen here selects the AspG2 view: 1 is the grey map, 2 is the colour map
        ' and 3 is the cross section (the same value as the colour-gradient item).
        D3orD2ColorType = 3
        ' The general title is replaced only when AspgControlOption is 2 or 4; otherwise Asp_Title
        ' stays.
        AspG2.Text = Asp_Title

        ' add 2002.04.30

        If Language = "ENG" Then
            If AspgControlOption = 2 Then
                AspG2.Text = "Cross Section"
            ElseIf AspgControlOption = 4 Then
                AspG2.Text = "Cross Section"
            End If

        Else
            If AspgControlOption = 2 Then
                AspG2.Text = "中心断面図"
            ElseIf AspgControlOption = 4 Then
                AspG2.Text = "中心断面図"
            End If
        End If

        ' Making AspG2 an owned form keeps it above this form and makes it minimise and close
        ' along with it.
        AddOwnedForm(AspG2)
        AspG2.Show()

    End Sub
    Public Sub Copy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Copy.Click
        Dim bmp As Bitmap

        ' In the trial build the copy stops before the clipboard is touched.
        If TrialFlag = 1 Then
            If Language = "ENG" Then
                MsgBox("Not available for unregistered user.", , AppName)

            Else
                MsgBox("未登録版ではコピーできません。", , AppName)
            End If
            Exit Sub
        End If
        System.Windows.Forms.Clipboard.Clear()
        ' The menu is hidden for the capture so the copied image shows only the plot, and it is
        ' restored right after.
        MainMenu1.Visible = False

        bmp = CaptureControl(Me)

        System.Windows.Forms.Clipboard.SetImage(bmp)

        MainMenu1.Visible = True

        bmp.Dispose()

        If Language = "ENG" Then
            MsgBox("Copied to clipboard.", , AppName)
            ' Add 2003/01/24
        Else
            ' Add 2003/01/24
            MsgBox("クリップボードに図をコピーしました", , AppName)
        End If
        ' End 2003/01/24

    End Sub
    Public Sub D2ColorMap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles D2ColorMap.Click

        Dim r As String

        If AspSplineMode = 1 And AspPlotFlag <> 4 Then
            r = "スプライン補間が実行されていません"
            MsgBox(r, , AppName)
            Exit Sub
        End If

        D3orD2ColorType = 2
        AspG2.Text = Asp_Title

        If Language = "ENG" Then
            If AspgControlOption = 2 Then
                AspG2.Text = "2D Color Map"
            ElseIf AspgControlOption = 4 Then
                AspG2.Text = "2D Color Map"
            End If

        Else
            If AspgControlOption = 2 Then
                AspG2.Text = "2Dカラーマップ"
            ElseIf AspgControlOption = 4 Then
                AspG2.Text = "2Dカラーマップ"
            End If
        End If

        AddOwnedForm(AspG2)
        AspG2.Show()

    End Sub
    Public Sub D2GreyMap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles D2GreyMap.Click

        Dim r As String

        If AspSplineMode = 1 And AspPlotFlag <> 4 Then

            r = "スプライン補間が実行されていません"
            MsgBox(r, , AppName)
            Exit Sub
        End If

        D3orD2ColorType = 1
        AspG2.Text = Asp_Title

        If Language = "ENG" Then

            If AspgControlOption = 2 Then
                AspG2.Text = "2D Grey scale map"
            ElseIf AspgControlOption = 4 Then
                AspG2.Text = "2D Grey scale map"
            End If

        Else
            If AspgControlOption = 2 Then
                AspG2.Text = "2Dグレーマップ"
            ElseIf AspgControlOption = 4 Then
                AspG2.Text = "2Dグレーマップ"
            End If
        End If

        AddOwnedForm(AspG2)
        AspG2.Show()

    End Sub
    ''' <summary>
    ''' Unlike the other view items, this one leaves the AspG2 title as it was.
    ''' </summary>
    Public Sub D3ColorGrad_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles D3ColorGrad.Click

        Dim r As String

        If AspSplineMode = 1 And AspPlotFlag <> 4 Then
            r = "スプライン補間が実行されていません"
            MsgBox(r, , AppName)
            Exit Sub
        End If

        D3orD2ColorType = 3
        AspG2.Show()
    End Sub

    Public Sub D3MeshControl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles D3MeshControl.Click

        ' This form gives up TopMost so the settings window can stay in front of it.
        Me.TopMost = False
        D3plotSet.TopMost = True
        D3plotSet.Show()

    End Sub

    Private Sub AspG_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        Dim t1, t2, t3, t4 As Boolean

    End Sub

    ''' <summary>
    ''' The picture box is stretched to fill the client area and repainted before AspgActivateU
    ''' runs.
    ''' </summary>
    Private Sub AspG_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

        ' 20040507
        Me.AspP.Width = Me.ClientRectangle.Width
        Me.AspP.Height = Me.ClientRectangle.Height
        Me.AspP.Refresh()

        Call AspgActivateU()

    End Sub
    ''' <summary>
    ''' Maps PVT into six equal bands between PV_min and PV_max: purple to blue, blue to cyan, cyan
    ''' to green, green-yellow to yellow, yellow to orange, and red to dark red. The result goes out
    ''' through iR, iG and iB.
    ''' </summary>
    Private Sub ColorSelect(ByRef PVT As Double, ByRef PV_min As Double, ByRef PV_max As Double, ByRef iR As Integer, ByRef iG As Integer, ByRef iB As Integer)

        ' PVT   値
        ' PV_min     最小値（値−色の中での）
        ' PV_max     最大値（値−色の中での）


        ' 色指定
        ' 青ー緑ー黄ー赤　

        Dim k As Integer
        Dim dPV, s, d As Double
        Dim D1 As Integer

        ' 最大値 PV_max と　最小値 PV_min を等分した範囲内に
        ' 値d　と ( PVT - PV_min ＞ d * k ）あるような k を找す。

        If PV_max = PV_min Then
            ' 全ての値が同じ場合（多分ゼロ）
            iR = 128
            iG = 0
            iB = 128

        Else
            ' A band is one sixth of the range, so s is the value's position measured in band
            ' widths.
            dPV = (PV_max - PV_min) / 6

            s = (PVT - PV_min) / dPV
            ' CInt rounds half to even, so k is usually the whole part of s, but at exact integers
            ' it rounds to the even band. For example, s = 3 gives CInt(2.5) = 2, and s = 6 at
            ' PV_max gives 6.
            k = CInt(s - 0.5)

            d = PVT - PV_min - dPV * k
            ' D1 is the offset into band k, scaled to about 0..128. For example, with a range of
            ' 0..60 and PVT = 25: dPV = 10, s = 2.5, k = 2, d = 5, D1 = 64, giving RGB (0, 191,
            ' 191).
            D1 = CInt(128 * d / dPV - 0.5)

            ' Values below PV_min get the same purple used when the range is empty.
            If k < 0 Then
                iR = 128
                iG = 0
                iB = 128
            ElseIf k = 0 Then
                iR = 128 - D1
                iG = 0
                iB = 127 + D1
            ElseIf k = 1 Then
                iR = 0
                iG = D1
                iB = 255

            ElseIf k = 2 Then
                iR = 0
                iG = 127 + D1
                iB = 255 - D1

            ElseIf k = 3 Then
                iR = 127 + D1
                iG = 255
                iB = 0

            ElseIf k = 4 Then
                iR = 255
                iG = 255 - D1
                iB = 0

            ElseIf k = 5 Then
                iR = 255 - D1
                iG = 0
                iB = 0

            ElseIf k > 5 Then
                iR = 128
                iG = 0
                iB = 0

            End If

        End If

    End Sub

End Class
