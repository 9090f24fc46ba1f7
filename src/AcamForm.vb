' Draws a cam profile chart into the AcamGraph bitmap and saves or reloads a step table from
' VariFile.txt so that a stored curve can be overlaid. ActivateHyouji clears the bitmap and
' redraws everything from the shared DEFINI values: the frame, the step curve, the marker lines
' and the labels. It runs on every form activation and again before a saved curve is plotted.
' HoseiHozon writes one row per step from -5 to NstepV+5, and AstepHyouji_Click reads those rows
' back into Xstep/Ystep before PlotHozonStep draws them. The other buttons hide this form, then
' either set the step range on LoadCPO4A or show CamShusei.
Imports System.Windows
Imports System.Drawing.Drawing2D
Imports System.Math

Public Class AcamForm

    ''' <summary>
    ''' Works out its own origin and scale and ignores the values passed in, because every parameter
    ''' is overwritten before it is read. Along the way it writes DEFINI.pai, theta_before and
    ''' theta_after.
    ''' </summary>
    Private Sub ActivateHyouji(ByVal xzero As Single, ByVal yzero As Single, ByVal xsca As Single, ByVal ysca As Single, _
                               ByVal xdelta1as As Single)
        Dim MyTextExtent As New SizeF
        Dim X, Y, xsi, ysi, deltat, XBar, yBar, xB, YB As Single
        Dim XBar1 As Single
        Dim i As Short
        Dim Str1, Str2, Str3 As String
        Dim th2v As Integer
        Dim Nstepcopy As Integer
        Dim deltax0, Hdeltat As Single


        ' The bitmap is created only when none exists, at the client size the box has at that
        ' moment. The resizing below does not recreate or stretch it.
        If AcamGraph.Image Is Nothing Then
            AcamGraph.Image = New Bitmap(Me.AcamGraph.ClientRectangle.Width, Me.AcamGraph.ClientRectangle.Height)

        End If
        Dim myGraph0 As Graphics = Graphics.FromImage(AcamGraph.Image)
        Dim Fnt As New Font("ＭＳ 明朝", 9, FontStyle.Regular)
        Dim MyBrush As New System.Drawing.SolidBrush(Color.Black)
        Dim MyTextExtent0 As New SizeF
        Dim MyPen As New Pen(Drawing.Color.Black, 5)
        Dim LinePen As New Pen(Drawing.Color.Black)

        Dim MstepV As Single

        Me.Top = 0
        Me.Left = 0
        Me.Height = 7000
        Me.Width = 9000
        AcamGraph.Top = 0
        AcamGraph.Left = 0
        AcamGraph.Height = 7000
        AcamGraph.Width = 9000

        ' The chart origin in bitmap pixels is fixed here. Callers can pass anything, since these
        ' ByVal copies are replaced.
        xzero = 1500
        yzero = 2000 'ｸﾞﾗﾌ補正ｷｬﾝﾊﾞｽzero点
        Me.Visible = True
        AcamGraph.Visible = True
        myGraph0.Clear(Color.White) '前回グラフ消去

        Dim headerText As String
        AcamGraph.Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        If DEFINI.NanameCheck = 1 Then
            AcamGraph.Font = New Font("ＭＳ 明朝", 10, FontStyle.Italic)
        End If

        th2v = DEFINI.Th2V
        Nstepcopy = DEFINI.Th3V
        'ディスプレイ縮尺　DEFINI.NstepV*DEFINI.DeltaThV = YをmmにしたものがΔsyunyo
        Dim Syunyo As Single
        ' deltat is the total vertical travel, and the full travel is mapped to 3500 px. For
        ' example, DeltaThV 0.01 and NstepV 100 give deltat 1 and ysca 3500. X uses the same
        ' scale, so angles on screen match angles in the data.
        deltat = DEFINI.DeltaThV * DEFINI.NstepV       'ｸﾞﾗﾌ上でのｽﾃｯﾌﾟ値を求める
        MstepV = 3500
        ysca = MstepV / deltat
        xsca = ysca
        'ディスプレイ設定完了
        DEFINI.pai = 3.141592654
        ' Syunyo is the arc length swept on the outer diameter. With gaikei 100 and kaitenkaku 90
        ' it is 78.54. At a scale of 3500 that would be 274889 px, so the scale is capped at
        ' 5000/78.54 = 63.66 on both axes, keeping the frame 5000 px wide.
        Syunyo = DEFINI.gaikei * DEFINI.pai * DEFINI.kaitenkaku / 360
        XBar1 = Syunyo * xsca
        If XBar1 > 5000 Then
            xsca = 5000 / Syunyo
            XBar1 = 5000
            ysca = xsca
        End If
        '1ステップ
        Hdeltat = Syunyo / DEFINI.NstepV
        'ディスプレイx軸1ステップ
        deltax0 = DEFINI.DeltaKyokusen
        AcamGraph.ForeColor = Color.Blue
        ' Frame drawn with the 5 px pen. Its height stays at MstepV even when the cap above has
        ' lowered ysca.
        myGraph0.DrawLine(MyPen, xzero, yzero, xzero + XBar1, yzero)
        myGraph0.DrawLine(MyPen, xzero + XBar1, yzero, xzero + XBar1, yzero + MstepV)
        myGraph0.DrawLine(MyPen, xzero + XBar1, yzero + MstepV, xzero, yzero + MstepV)
        myGraph0.DrawLine(MyPen, xzero, yzero, xzero, yzero + MstepV)




        'Acam輪郭外
        headerText = DEFINI.LensHeadder

        ' Measure heading string and draw it at top of image
        MyTextExtent0 = myGraph0.MeasureString(headerText, Fnt)
        Dim textWid As Single = MyTextExtent0.Width
        Dim textHgt As Single = MyTextExtent0.Height
        myGraph0.DrawString(headerText, Fnt, System.Drawing.Brushes.Black, 100, 100)
        '***************************************************************************
        '裾山ﾊﾞﾘ補正前 XY point初項
        X = xzero
        Y = yzero
        ' Steps 1 to NstepBV are spaced evenly by Hdeltat and drawn with the thick pen. Y comes
        ' from Astep, so the curve runs downward from the origin.
        For i = 1 To DEFINI.NstepBV
            XBar = i * Hdeltat * xsca + xzero
            yBar = DEFINI.Astep(i) * ysca + yzero
            AcamGraph.ForeColor = Color.Black
            myGraph0.DrawLine(MyPen, X, Y, XBar, yBar)
            X = XBar
            Y = yBar
        Next
        xB = XBar
        YB = yBar
        ' Steps after NstepBV continue from the last point of the first part, spaced by
        ' DeltaKyokusen instead of Hdeltat, and drawn with the 1 px pen. The two parts are told
        ' apart by line width, because ForeColor does not affect pens.
        For i = DEFINI.NstepBV + 1 To DEFINI.NstepV
            XBar = (i - DEFINI.NstepBV) * deltax0 * xsca + xB
            yBar = DEFINI.Astep(i) * ysca + yzero
            AcamGraph.ForeColor = Color.Red
            myGraph0.DrawLine(LinePen, X, Y, XBar, yBar)
            X = XBar
            Y = yBar
        Next
        '****************************************************************
        AcamGraph.ForeColor = Color.Green
        AcamGraph.Font = New Font("ＭＳ 明朝", 9.75, FontStyle.Regular)
        ' A vertical line from point B down to the bottom edge of the frame, with three labels
        ' stacked below it.
        X = DEFINI.BtenXV * xsca + xzero
        Y = DEFINI.BtenYV * ysca + yzero
        XBar = DEFINI.BtenXV * xsca + xzero
        yBar = deltat * ysca + yzero
        myGraph0.DrawLine(LinePen, X, Y, XBar, yBar)
        headerText = Format$(DEFINI.BtenXV, "#####0.00000")
        MyTextExtent0 = myGraph0.MeasureString(headerText, Fnt)
        textWid = MyTextExtent0.Width
        textHgt = MyTextExtent0.Height
        ' Each label is centred using the width of the number alone. Lines are stacked at offsets
        ' 5, textHgt+5 and 2*(textHgt+5) below the frame.
        myGraph0.DrawString(headerText & "mm", Fnt, System.Drawing.Brushes.Black, XBar - textWid / 2.0, yBar + 2 * (textHgt + 5))
        headerText = Format$(DEFINI.NstepBV, "###0")
        MyTextExtent0 = myGraph0.MeasureString(headerText, Fnt)
        textWid = MyTextExtent0.Width
        textHgt = MyTextExtent0.Height
        myGraph0.DrawString(headerText & "ｽﾃｯﾌﾟ", Fnt, System.Drawing.Brushes.Black, XBar - textWid / 2.0, yBar + 5)
        ' Angle at step NstepBV as a share of the rotation angle. The 0.001 lifts values lying
        ' just under a rounding boundary before one-decimal formatting.
        xsi = DEFINI.kaitenkaku * DEFINI.NstepBV / DEFINI.NstepV + 0.001
        headerText = Format$(xsi, "###0.0")
        MyTextExtent0 = myGraph0.MeasureString(headerText, Fnt)
        textWid = MyTextExtent0.Width
        textHgt = MyTextExtent0.Height
        myGraph0.DrawString(headerText & "deg.", Fnt, System.Drawing.Brushes.Black, XBar - textWid / 2.0, yBar + textHgt + 5)
        '***************************************************************
        XBar = Syunyo * xsca + xzero
        yBar = deltat * ysca + yzero
        LinePen.DashStyle = Drawing2D.DashStyle.Dot
        myGraph0.DrawLine(LinePen, xzero, yzero, XBar, yBar)
        LinePen.DashStyle = Drawing2D.DashStyle.Solid
        headerText = Format$(Syunyo, "#####0.00000")
        MyTextExtent0 = myGraph0.MeasureString(headerText, Fnt)
        textWid = MyTextExtent0.Width
        textHgt = MyTextExtent0.Height
        myGraph0.DrawString(headerText & "mm", Fnt, System.Drawing.Brushes.Black, XBar - textWid / 2.0, yBar + 2 * (textHgt + 5))
        headerText = Format$(DEFINI.NstepV, "###0")
        MyTextExtent0 = myGraph0.MeasureString(headerText, Fnt)
        textWid = MyTextExtent0.Width
        textHgt = MyTextExtent0.Height
        myGraph0.DrawString(headerText & "ｽﾃｯﾌﾟ", Fnt, System.Drawing.Brushes.Black, XBar - textWid / 2.0, yBar + 5)
        ysi = DEFINI.kaitenkaku + 0.001
        headerText = Format$(ysi, "###0.0")
        MyTextExtent0 = myGraph0.MeasureString(headerText, Fnt)
        textWid = MyTextExtent0.Width
        textHgt = MyTextExtent0.Height
        myGraph0.DrawString(headerText & "deg.", Fnt, System.Drawing.Brushes.Black, XBar - textWid / 2.0, yBar + textHgt + 5)
        '***************************************************************
        headerText = Format$(DEFINI.MstepBV, "###0")
        MyTextExtent0 = myGraph0.MeasureString(headerText, Fnt)
        textWid = MyTextExtent0.Width
        ' The MstepBV marker sits at the same fraction of the frame width as MstepBV/NstepV.
        ' Dotted lines link it down to the bottom edge and across to point B's x.
        XBar = xzero + (Syunyo * xsca * DEFINI.MstepBV / DEFINI.NstepV)
        yBar = DEFINI.BtenYV * ysca + yzero
        xB = XBar
        YB = deltat * ysca + yzero
        LinePen.DashStyle = Drawing2D.DashStyle.Dot
        myGraph0.DrawLine(LinePen, XBar, yBar, xB, YB)
        xB = DEFINI.BtenXV * xsca + xzero
        YB = yBar
        myGraph0.DrawLine(LinePen, XBar, yBar, xB, YB)
        ' The Dash style set here stays on LinePen, so the table tick and both tangent-circle
        ' radii below are drawn dashed.
        LinePen.DashStyle = Drawing2D.DashStyle.Dash
        textHgt = MyTextExtent0.Height
        YB = deltat * ysca + yzero
        myGraph0.DrawString(headerText & " ｽﾃｯﾌﾟ", Fnt, System.Drawing.Brushes.Black, XBar - textWid / 2, YB - textHgt - 5)
        '*********************************************************************
        'ﾃｰﾌﾞﾙﾃｨｯｸ
        X = DEFINI.BtenXV * xsca + xzero
        Y = DEFINI.BtenYV * ysca + yzero
        XBar = xzero
        yBar = DEFINI.BtenYV * ysca + yzero
        myGraph0.DrawLine(LinePen, X, Y, XBar, yBar)
        ' Values shown on the left axis are multiplied by SugakuMinus, while the plotted positions
        ' are not. Labels are right-aligned 5 px left of the axis.
        Str1 = Format$(DEFINI.SugakuMinus * DEFINI.BtenYV, "#####0.00000mm")
        MyTextExtent = myGraph0.MeasureString(Str1, Fnt)
        textWid = MyTextExtent.Width
        textHgt = MyTextExtent.Height
        myGraph0.DrawString(Str1, Fnt, Brushes.Black, XBar - textWid - 5, yBar - textHgt / 2.0)
        'ﾃｰﾌﾞﾙﾃｨｯｸ
        XBar = xzero
        yBar = deltat * ysca + yzero
        Str1 = Format$(DEFINI.SugakuMinus * deltat, "#####0.00000mm")
        MyTextExtent = myGraph0.MeasureString(Str1, Fnt)
        textWid = MyTextExtent.Width
        textHgt = MyTextExtent.Height
        myGraph0.DrawString(Str1, Fnt, Brushes.Black, XBar - textWid - 5, yBar - textHgt / 2.0)
        AcamGraph.Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Str1 = Format$(DEFINI.gaikei, "#####0.00")
        Str2 = Format$(DEFINI.kaitenkaku, "#####0.0")
        MyTextExtent = myGraph0.MeasureString(Str1, Fnt)
        textHgt = MyTextExtent.Height
        ' The diameter, angle and step-size block is placed 600 px left of the origin and above
        ' the frame.
        XBar = xzero - 600
        yBar = yzero - 3 * (5 + textHgt)
        myGraph0.DrawString("カム外径＝" & Str1 & "mm", Fnt, Brushes.Black, XBar, yBar)
        myGraph0.DrawString("回 転 角＝" & Str2 & "度", Fnt, Brushes.Black, XBar, yBar + 5 * textHgt)
        Str3 = Format$(DEFINI.DeltaThV, "##0.00000000")
        MyTextExtent = myGraph0.MeasureString(Str3, Fnt)
        myGraph0.DrawString("入力1ｽﾃｯﾌﾟ値＝" & Str3 & "mm", Fnt, Brushes.Black, XBar, yBar + 2 * (5 + textHgt))
        AcamGraph.ForeColor = Color.Red
        ' Two lines from PrinCent, one to point B and one to the curve's end point, drawn as the
        ' radii of the tangent circle.
        X = DEFINI.BtenXV * xsca + xzero
        Y = DEFINI.BtenYV * ysca + yzero
        XBar = DEFINI.PrinCentX * xsca + xzero
        yBar = DEFINI.PrinCentY * ysca + yzero
        myGraph0.DrawLine(LinePen, X, Y, XBar, yBar)
        X = Syunyo * xsca + xzero
        Y = deltat * ysca + yzero
        myGraph0.DrawLine(LinePen, X, Y, XBar, yBar)
        AcamGraph.ForeColor = Color.Black
        AcamGraph.Font = New Font("ＭＳ 明朝", 9.75, FontStyle.Regular)
        ' The parentheses are literal characters inside the format strings, so the two numbers
        ' print as "(x , y)".
        Str2 = Format$(DEFINI.PrinCentX, "(#####0.00000")
        Str1 = Format$(DEFINI.SugakuMinus * DEFINI.PrinCentY, "#####0.00000)")
        Str3 = Format$(DEFINI.PrinRadi, "#####0.00000")
        MyTextExtent = myGraph0.MeasureString(Str1, Fnt)
        textHgt = MyTextExtent.Height
        MyTextExtent = myGraph0.MeasureString("中心座標＝", Fnt)
        textWid = MyTextExtent.Width
        MyTextExtent = myGraph0.MeasureString(Str2, Fnt)
        textWid = textWid + MyTextExtent.Width
        MyTextExtent = myGraph0.MeasureString(" , ", Fnt)
        textWid = textWid + MyTextExtent.Width
        MyTextExtent = myGraph0.MeasureString(Str2, Fnt)
        textWid = textWid + MyTextExtent.Width
        XBar = Syunyo * xsca / 2 + xzero
        yBar = yzero - 3 * (5 + textHgt)
        myGraph0.DrawString("接円のデータ", Fnt, Brushes.Black, XBar, yBar)
        myGraph0.DrawString("中心座標＝" & Str2 & " , " & Str1, Fnt, Brushes.Black, XBar, yBar + 5 + textHgt)
        myGraph0.DrawString("半    径＝" & Str3 & " mm0", Fnt, Brushes.Black, XBar, yBar + 2 * (5 + textHgt))
        ' Slopes in degrees: the straight line uses deltat/Syunyo and the corrected line uses
        ' BtenYV/BtenXV. Equal axis scales make these match the drawn angles.
        DEFINI.theta_before = 180 / DEFINI.pai * Atan(deltat / Syunyo)
        DEFINI.theta_after = 180 / DEFINI.pai * Atan(DEFINI.BtenYV / DEFINI.BtenXV)
        Str1 = Format$(DEFINI.theta_before, "#####0.000")
        Str2 = Format$(DEFINI.theta_after, "#####0.000")
        xB = xzero + XBar1 * 0.2
        YB = yzero + 5
        AcamGraph.ForeColor = Color.Green
        myGraph0.DrawString("直線バリのθ＝" & Str1 & " 度", Fnt, Brushes.Black, xB, YB)
        myGraph0.DrawString("補正バリのθ＝" & Str2 & " 度", Fnt, Brushes.Black, xB, YB + textHgt + 5)
        Dim wx, Sweep, StartAngle As Single
        wx = XBar1 * 0.13
        ' Both DEFINI angles are reassigned here in radians. After this sub returns, theta_before
        ' and theta_after hold radians, not the degree values printed above.
        DEFINI.theta_before = Atan(deltat / Syunyo)                     '初期角度ﾌﾞﾗﾝｸ
        StartAngle = 0
        Sweep = DEFINI.theta_before * 180 / DEFINI.pai
        AcamGraph.ForeColor = Color.Green
        LinePen.DashStyle = Drawing2D.DashStyle.Dot
        ' GDI+ measures arc angles clockwise in degrees with y pointing down. A positive sweep
        ' from 0 therefore bends toward the lower right, following the curves.
        myGraph0.DrawArc(MyPen, xzero - wx, yzero - wx, wx * 2, wx * 2, StartAngle, Sweep)
        LinePen.DashStyle = Drawing2D.DashStyle.Solid
        wx = XBar1 * 0.16
        DEFINI.theta_after = Atan(DEFINI.BtenYV / DEFINI.BtenXV)
        StartAngle = 0
        Sweep = DEFINI.theta_after * 180 / DEFINI.pai
        AcamGraph.ForeColor = Color.Red
        myGraph0.DrawArc(MyPen, xzero - wx, yzero - wx, wx * 2, wx * 2, StartAngle, Sweep)
        ' The second italic font is created and disposed at once. The graphics object is released,
        ' and the bitmap keeps what was drawn.
        Fnt.Dispose()
        Fnt = New Font("ＭＳ 明朝", 9, FontStyle.Italic)
        Fnt.Dispose()
        MyBrush.Dispose()
        MyPen.Dispose()
        LinePen.Dispose()
        myGraph0.Dispose()

    End Sub
    ''' <summary>
    ''' Overlays the saved curve from Xstep/Ystep with a 1 px black pen, scaled the same way as
    ''' ActivateHyouji.
    ''' </summary>
    Private Sub PlotHozonStep(ByVal xzero As Single, ByVal yzero As Single, ByVal xsca As Single, _
                              ByVal ysca As Single, ByVal xdelta1 As Single)
        'need to create a new graphic for every time this method is called, the system automatically discards the
        'graphic when it is repaint by the system.
        Dim aX1, aY1, xmm, ymm As Single
        Dim Fnt As New Font("ＭＳ 明朝", 9, FontStyle.Regular)
        Dim MyTextExtent0 As New SizeF
        Dim MyPen As New Pen(Drawing.Color.Black, 5)
        Dim MyBrush As New System.Drawing.SolidBrush(Color.Black)
        Dim n As Short
        If AcamGraph.Image Is Nothing Then
            AcamGraph.Image = New Bitmap(Me.AcamGraph.ClientRectangle.Width, Me.AcamGraph.ClientRectangle.Height)
        End If
        Dim myGraph As Graphics = Graphics.FromImage(AcamGraph.Image)
        ' Plotting starts at index 0 and ends at NstepV, so the rows for -5..-1 and
        ' NstepV+1..NstepV+5 are loaded but not drawn.
        aX1 = DEFINI.Xstep(0) * xsca + xzero
        aY1 = DEFINI.Ystep(0) * ysca + yzero
        For n = 1 To DEFINI.NstepV
            xmm = DEFINI.Xstep(n) * xsca + xzero
            ymm = DEFINI.Ystep(n) * ysca + yzero
            AcamGraph.ForeColor = Color.Black
            myGraph.DrawLine(Pens.Black, aX1, aY1, xmm, ymm)
            aX1 = xmm
            aY1 = ymm
        Next

        myGraph.Dispose()
        ' Invalidate makes the picture box repaint from the modified bitmap.
        AcamGraph.Invalidate()

    End Sub
    ''' <summary>
    ''' Hands control to LoadCPO4A with the corrected type, item 2, selected and a step range of -5
    ''' to NstepV+5.
    ''' </summary>
    Private Sub After_Hosei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles After_Hosei.Click

        LoadCPO4A.Show()
        AcamGraph.Visible = False
        Me.Visible = False
        LoadCPO4A.BariType.ForeColor = Color.Red
        LoadCPO4A.BariType.Text = LoadCPO4A.BariType.Items(2) '補正後'
        LoadCPO4A.Sstep.ForeColor = Color.Red
        LoadCPO4A.Sstep.Text = "   -5"
        DEFINI.SstepV = Val(LoadCPO4A.Sstep.Text)
        LoadCPO4A.Estep.ForeColor = Color.Red
        ' For example, NstepV 100 gives 105. "@@@@@" right-aligns it to "  105", and Val reads it
        ' back so EstepV matches the text box.
        DEFINI.EstepV = DEFINI.NstepV + 5
        Dim tempStr As String = Format$(DEFINI.EstepV, "####0")
        LoadCPO4A.Estep.Text = Format$(tempStr, "@@@@@")
        DEFINI.EstepV = Val(LoadCPO4A.Estep.Text)
        LoadCPO4A.Cam_OK.Focus()

    End Sub

    ''' <summary>
    ''' Loads the table written by HoseiHozon. Rows are accepted only if the saved step count equals
    ''' the current NstepV.
    ''' </summary>
    Private Sub AstepHyouji_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AstepHyouji.Click
        Dim theStr As String = ""
        Dim ip, i As Short
        Dim gaikei, kaiten As Single
        Dim xzero, yzero, xsca, ysca, xdelta1as As Single
        FileOpen(5, "VariFile.txt", OpenMode.Input)
        Dim line As String = LineInput(5)

        RevPoland.s_pointer = 0

        ComAnalysis.nextString(line, theStr)
        ip = Val(theStr)
        ComAnalysis.nextString(line, theStr)
        gaikei = Val(theStr)
        ComAnalysis.nextString(line, theStr)
        kaiten = Val(theStr)

        ' On a mismatch the file is closed before leaving, so file number 5 stays free.
        If ip <> DEFINI.NstepV Then
            MsgBox("現在のｽﾃｯﾌﾟ数と保存ﾊﾞﾘのｽﾃｯﾌﾟ数が異なります", MsgBoxStyle.Exclamation, "保存曲線表示")
            FileClose(5)
            Exit Sub
        End If

        ' Reads NstepV+11 rows for indexes -5 to NstepV+5. Per HoseiHozon, field two is
        ' H*Syunyo/NstepV and field three is Astep(H).
        For i = -5 To DEFINI.NstepV + 5
            line = LineInput(5)
            ComAnalysis.nextString(line, theStr)
            ip = Val(theStr)
            ComAnalysis.nextString(line, theStr)
            DEFINI.Xstep(i) = Val(theStr)
            ComAnalysis.nextString(line, theStr)
            DEFINI.Ystep(i) = Val(theStr)
        Next i

        FileClose(5)

        ' The current chart is redrawn first. ActivateHyouji also sets DEFINI.pai, which the
        ' Syunyo line below needs.
        ActivateHyouji(xzero, yzero, xsca, ysca, xdelta1as)
        Dim Syunyo As Single = DEFINI.gaikei * DEFINI.pai * DEFINI.kaitenkaku / 360
        ' Recomputes the same origin and capped scale that ActivateHyouji uses internally, so the
        ' saved curve lands on the same axes.
        xzero = 1500
        yzero = 2000
        ysca = 3500 / (DEFINI.DeltaThV * DEFINI.NstepV)
        xsca = ysca
        If Syunyo * xsca > 5000 Then
            xsca = 5000 / Syunyo
            ysca = xsca
        End If
        PlotHozonStep(xzero, yzero, xsca, ysca, xdelta1as)
    End Sub
    Private Sub BariHosei_Return_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BariHosei_Return.Click

        AcamGraph.Visible = False
        Me.Visible = False
        CamShusei.Show()

    End Sub

    ''' <summary>
    ''' Redraws the whole chart on each activation. The zero arguments are irrelevant because
    ''' ActivateHyouji replaces them.
    ''' </summary>
    Private Sub AcomForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim xzero, yzero, xsca, ysca, xdelta1as As Single

        ActivateHyouji(xzero, yzero, xsca, ysca, xdelta1as)
    End Sub

    ''' <summary>
    ''' Output mode replaces any existing VariFile.txt. The header row holds NstepV, gaikei and
    ''' kaitenkaku, which AstepHyouji_Click checks and parses.
    ''' </summary>
    Private Sub HoseiHozon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoseiHozon.Click
        FileOpen(6, "VariFile.txt", OpenMode.Output)
        DEFINI.pai = 3.141592654
        Dim Syunyo As Single

        Syunyo = DEFINI.gaikei * DEFINI.pai * DEFINI.kaitenkaku / 360
        Dim deltat As Single
        ' Here deltat is the horizontal step in mm, not the total vertical travel that the same
        ' name means in ActivateHyouji.
        deltat = Syunyo / DEFINI.NstepV
        PrintLine(6, SPC(1), DEFINI.NstepV, SPC(1), DEFINI.gaikei, SPC(1), DEFINI.kaitenkaku)
        Dim i As Single
        Dim H As Short
        ' Each row is H, H*deltat, Astep(H). With Syunyo 78.54 and NstepV 100, the H = -5 row
        ' holds -3.927 in field two.
        For H = -5 To DEFINI.NstepV + 5
            i = deltat * H
            PrintLine(6, SPC(1), H, SPC(1), i, SPC(1), DEFINI.Astep(H))
        Next H
        FileClose(6)
    End Sub

    ''' <summary>
    ''' Sets the same -5 to NstepV+5 step range as After_Hosei_Click, but leaves BariType unchanged
    ''' and does not show LoadCPO4A.
    ''' </summary>
    Private Sub ShuseiEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShuseiEnd.Click

        AcamGraph.Visible = False
        Me.Visible = False
        LoadCPO4A.Sstep.ForeColor = Color.Red
        LoadCPO4A.Sstep.Text = "   -5"
        DEFINI.SstepV = Val(LoadCPO4A.Sstep.Text)
        LoadCPO4A.Estep.ForeColor = Color.Red
        DEFINI.EstepV = DEFINI.NstepV + 5
        Dim tempStr As String
        tempStr = Format$(DEFINI.EstepV, "####0")
        LoadCPO4A.Estep.Text = Format$(tempStr, "@@@@@")
        DEFINI.EstepV = Val(LoadCPO4A.Estep.Text)
    End Sub

    Private Sub ShuseiInsatu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShuｓｅｉＩｎｓａｔｕ.Click


    End Sub

End Class
