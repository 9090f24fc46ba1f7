Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class AspG
	Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    '修正するには、Windows フォーム デザイナを使用してください。  
    'コード エディタを使って修正しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AspG))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.AspP = New System.Windows.Forms.PictureBox()
        Me.CenterSect = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._CenterSect_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuZoom = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._MnuZoom_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuZoomIn_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuZoomOut_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuZoomOutDefault_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuZoomIn = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.MnuZoomOut = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.MnuZoomOutDefault = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.PLdiff = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._PLdiff_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PLsame = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._PLsame_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PLscale = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._PLscale_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlotNumeric = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._PlotNumeric_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zahyo = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._Zahyo_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.D3plotControl = New System.Windows.Forms.ToolStripMenuItem()
        Me.D3MeshControl = New System.Windows.Forms.ToolStripMenuItem()
        Me.D3ColorGrad = New System.Windows.Forms.ToolStripMenuItem()
        Me.D2ColorMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.D2GreyMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuMoveRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuMoveLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuMoveOrigin = New System.Windows.Forms.ToolStripMenuItem()
        Me.Copy = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.AspP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CenterSect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MnuZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MnuZoomIn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MnuZoomOut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MnuZoomOutDefault, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PLdiff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PLsame, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PLscale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlotNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Zahyo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'AspP
        '
        Me.AspP.BackColor = System.Drawing.SystemColors.Window
        Me.AspP.Cursor = System.Windows.Forms.Cursors.Default
        Me.AspP.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AspP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AspP.Location = New System.Drawing.Point(0, 31)
        Me.AspP.Name = "AspP"
        Me.AspP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AspP.Size = New System.Drawing.Size(500, 500)
        Me.AspP.TabIndex = 0
        Me.AspP.TabStop = False
        '
        'CenterSect
        '
        Me.CenterSect.SetIndex(Me._CenterSect_0, CType(0, Short))
        Me._CenterSect_0.Name = "_CenterSect_0"
        Me._CenterSect_0.Size = New System.Drawing.Size(172, 26)
        Me._CenterSect_0.Text = "中心断面図"
        '
        '_MnuZoom_0
        '
        Me._MnuZoom_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MnuZoomIn_1, Me._MnuZoomOut_2, Me._MnuZoomOutDefault_3})
        Me.MnuZoom.SetIndex(Me._MnuZoom_0, CType(0, Short))
        Me._MnuZoom_0.Name = "_MnuZoom_0"
        Me._MnuZoom_0.Size = New System.Drawing.Size(89, 20)
        Me._MnuZoom_0.Text = "拡大/縮小"
        '
        '_MnuZoomIn_1
        '
        Me.MnuZoomIn.SetIndex(Me._MnuZoomIn_1, CType(1, Short))
        Me._MnuZoomIn_1.Name = "_MnuZoomIn_1"
        Me._MnuZoomIn_1.Size = New System.Drawing.Size(209, 26)
        Me._MnuZoomIn_1.Text = "拡大"
        '
        '_MnuZoomOut_2
        '
        Me.MnuZoomOut.SetIndex(Me._MnuZoomOut_2, CType(2, Short))
        Me._MnuZoomOut_2.Name = "_MnuZoomOut_2"
        Me._MnuZoomOut_2.Size = New System.Drawing.Size(209, 26)
        Me._MnuZoomOut_2.Text = "縮小"
        '
        '_MnuZoomOutDefault_3
        '
        Me.MnuZoomOutDefault.SetIndex(Me._MnuZoomOutDefault_3, CType(3, Short))
        Me._MnuZoomOutDefault_3.Name = "_MnuZoomOutDefault_3"
        Me._MnuZoomOutDefault_3.Size = New System.Drawing.Size(209, 26)
        Me._MnuZoomOutDefault_3.Text = "元サイズ（デフォルト）"
        '
        '_PLdiff_1
        '
        Me.PLdiff.SetIndex(Me._PLdiff_1, CType(1, Short))
        Me._PLdiff_1.Name = "_PLdiff_1"
        Me._PLdiff_1.Size = New System.Drawing.Size(195, 26)
        Me._PLdiff_1.Text = "縦横独立スケール"
        '
        '_PLsame_0
        '
        Me.PLsame.SetIndex(Me._PLsame_0, CType(0, Short))
        Me._PLsame_0.Name = "_PLsame_0"
        Me._PLsame_0.Size = New System.Drawing.Size(195, 26)
        Me._PLsame_0.Text = "縦横同じスケール"
        '
        '_PLscale_0
        '
        Me._PLscale_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._PLsame_0, Me._PLdiff_1})
        Me.PLscale.SetIndex(Me._PLscale_0, CType(0, Short))
        Me._PLscale_0.Name = "_PLscale_0"
        Me._PLscale_0.Size = New System.Drawing.Size(100, 20)
        Me._PLscale_0.Text = "スケールタイプ"
        '
        '_PlotNumeric_0
        '
        Me.PlotNumeric.SetIndex(Me._PlotNumeric_0, CType(0, Short))
        Me._PlotNumeric_0.Name = "_PlotNumeric_0"
        Me._PlotNumeric_0.Size = New System.Drawing.Size(81, 20)
        Me._PlotNumeric_0.Text = "数値表示"
        '
        '_Zahyo_0
        '
        Me.Zahyo.SetIndex(Me._Zahyo_0, CType(0, Short))
        Me._Zahyo_0.Name = "_Zahyo_0"
        Me._Zahyo_0.Size = New System.Drawing.Size(81, 20)
        Me._Zahyo_0.Text = "座標指定"
        '
        'MainMenu1
        '
        Me.MainMenu1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuClose, Me._PlotNumeric_0, Me._PLscale_0, Me._Zahyo_0, Me.D3plotControl, Me._MnuZoom_0, Me.MnuMove, Me.Copy})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(632, 24)
        Me.MainMenu1.TabIndex = 1
        Me.MainMenu1.TabStop = True
        '
        'MnuClose
        '
        Me.MnuClose.Name = "MnuClose"
        Me.MnuClose.Size = New System.Drawing.Size(58, 20)
        Me.MnuClose.Text = "閉じる"
        '
        'D3plotControl
        '
        Me.D3plotControl.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.D3MeshControl, Me.D3ColorGrad, Me.D2ColorMap, Me.D2GreyMap, Me._CenterSect_0})
        Me.D3plotControl.Name = "D3plotControl"
        Me.D3plotControl.Size = New System.Drawing.Size(81, 20)
        Me.D3plotControl.Text = "表示指定"
        '
        'D3MeshControl
        '
        Me.D3MeshControl.Name = "D3MeshControl"
        Me.D3MeshControl.Size = New System.Drawing.Size(172, 26)
        Me.D3MeshControl.Text = "3D表示指定"
        '
        'D3ColorGrad
        '
        Me.D3ColorGrad.Name = "D3ColorGrad"
        Me.D3ColorGrad.Size = New System.Drawing.Size(172, 26)
        Me.D3ColorGrad.Text = "3Dカラー階調"
        Me.D3ColorGrad.Visible = False
        '
        'D2ColorMap
        '
        Me.D2ColorMap.Name = "D2ColorMap"
        Me.D2ColorMap.Size = New System.Drawing.Size(172, 26)
        Me.D2ColorMap.Text = "2Dカラーマップ"
        '
        'D2GreyMap
        '
        Me.D2GreyMap.Name = "D2GreyMap"
        Me.D2GreyMap.Size = New System.Drawing.Size(172, 26)
        Me.D2GreyMap.Text = "2Dグレーマップ"
        '
        'MnuMove
        '
        Me.MnuMove.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuMoveRight, Me.MnuMoveLeft, Me.MnuMoveUp, Me.MnuMoveDown, Me.MnuMoveOrigin})
        Me.MnuMove.Name = "MnuMove"
        Me.MnuMove.Size = New System.Drawing.Size(51, 20)
        Me.MnuMove.Text = "移動"
        '
        'MnuMoveRight
        '
        Me.MnuMoveRight.Name = "MnuMoveRight"
        Me.MnuMoveRight.Size = New System.Drawing.Size(174, 26)
        Me.MnuMoveRight.Text = "→"
        '
        'MnuMoveLeft
        '
        Me.MnuMoveLeft.Name = "MnuMoveLeft"
        Me.MnuMoveLeft.Size = New System.Drawing.Size(174, 26)
        Me.MnuMoveLeft.Text = "←"
        '
        'MnuMoveUp
        '
        Me.MnuMoveUp.Name = "MnuMoveUp"
        Me.MnuMoveUp.Size = New System.Drawing.Size(174, 26)
        Me.MnuMoveUp.Text = "↑"
        '
        'MnuMoveDown
        '
        Me.MnuMoveDown.Name = "MnuMoveDown"
        Me.MnuMoveDown.Size = New System.Drawing.Size(174, 26)
        Me.MnuMoveDown.Text = "↓"
        '
        'MnuMoveOrigin
        '
        Me.MnuMoveOrigin.Name = "MnuMoveOrigin"
        Me.MnuMoveOrigin.Size = New System.Drawing.Size(174, 26)
        Me.MnuMoveOrigin.Text = "＋（デフォルト）"
        '
        'Copy
        '
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(54, 20)
        Me.Copy.Text = "コピー"
        '
        'AspG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(632, 655)
        Me.Controls.Add(Me.AspP)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(664, 41)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(650, 700)
        Me.MinimizeBox = False
        Me.Name = "AspG"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "関数近似"
        CType(Me.AspP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CenterSect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MnuZoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MnuZoomIn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MnuZoomOut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MnuZoomOutDefault, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PLdiff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PLsame, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PLscale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlotNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Zahyo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Copies the control's pixels as they are on screen, so anything lying over the control at
    ''' that moment is copied too. The caller owns the returned bitmap.
    ''' </summary>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        ' CreateGraphics gives a Graphics on the control's own window surface, and its device
        ' context is the BitBlt source, so the copy starts at the client area's top-left corner.
        Dim g As Graphics = ctrl.CreateGraphics
        ' The bitmap takes its resolution from the control's Graphics. A zero-sized client area
        ' makes this constructor throw.
        Dim bmp As New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, g)
        ' A second Graphics over the new bitmap supplies the destination device context for the
        ' copy.
        Dim bmpG As Graphics = Graphics.FromImage(bmp)
        ' GetHdc locks each Graphics until ReleaseHdc is called, so both handles are held only
        ' around the single BitBlt call.
        Dim hdcl As IntPtr = g.GetHdc()
        Dim hdc2 As IntPtr = bmpG.GetHdc()
        ' SRCCOPY copies source pixels unchanged.
        BitBlt(hdc2, 0, 0, bmp.Width, bmp.Height, hdcl, 0, 0, SRCCOPY)
        ' Both device contexts must be released before their Graphics objects are disposed. While
        ' a handle is held, the Graphics cannot be used.
        g.ReleaseHdc(hdcl)
        bmpG.ReleaseHdc(hdc2)
        ' Disposing bmpG frees only the drawing surface; the pixels just copied stay in bmp.
        bmpG.Dispose()
        g.Dispose()
        CaptureControl = bmp
    End Function

    ''' <summary>
    ''' Writes the label lines over the top-left corner of the existing plot image. Each line sits
    ''' one measured text height below the previous one.
    ''' </summary>
    Private Sub AddPlotForLensOption()
        Dim tx As String
        Dim XPsize, YPsize As Single
        Dim W As Double
        Dim H As Double
        Dim myFont As Font
        Dim g As Graphics
        ' str2 holds the formatted ratio and later the chief ray height; str3 holds the derived
        ' height or angle shown in brackets.
        Dim str2, str3 As String
        ' TanV is reused for each value in turn: the field ratio, the derived height or angle, the
        ' chief ray height, the sphere radius and the defocus.
        Dim TanV As Double
        Dim as1 As System.Drawing.SizeF

        ' A blank bitmap is created only when nothing has been plotted yet. Otherwise the text is
        ' drawn over the plot.
        If AspP.Image Is Nothing Then
            AspP.Image = New System.Drawing.Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
        End If
        ' The Graphics draws into the shared bitmap, so earlier drawing stays under the text.
        g = Graphics.FromImage(AspP.Image)

        ' The same font is used for measuring and drawing, so the measured heights match the drawn
        ' lines.
        myFont = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        as1 = New System.Drawing.SizeF(0, 0)

        ' Only the first 60 characters of the header are drawn. A shorter header is drawn whole.
        tx = Mid$(DEFINI.LensHeadder, 1, 60)
        ' The header's measured height sets both the left margin and the top of the first line.
        as1 = g.MeasureString(tx, myFont)
        W = as1.Width
        H = as1.Height
        ' Both margins are a tenth of the line height. For example, a 15 px line gives a 1.5 px
        ' margin.
        XPsize = H * (1 / 10)
        YPsize = H * (1 / 10)
        g.DrawString(tx, myFont, Brushes.Black, XPsize, YPsize)

        ' RayObjYV is printed first on the second line and is also the factor the bracketed value
        ' is derived from.
        TanV = DEFINI.RayObjYV
        ' Zero is tested first because the small-value test below would otherwise print it as
        ' 0.000E+00. Values with magnitude of at least 1000 or at most 0.001 use exponent form,
        ' e.g. 0.0005 gives 5.000E-04.
        If TanV = 0 Then
            str2 = VB6.Format(TanV, "0.000")
        Else
            ' A value of 1234.5 gives 1.235E+03, while 999.9 stays in fixed form as 999.900.
            If (Math.Abs(TanV) >= 1000) Or (Math.Abs(TanV) <= 0.001) Then
                str2 = VB6.Format(TanV, "0.000E+00")
            Else
                str2 = VB6.Format(TanV, "0.000")
            End If
        End If
        ' When Th(0) has magnitude of at least 1E8, the field is labelled in degrees, otherwise in
        ' mm. With RayAiming 1 the angle scales linearly with the ratio.
        If (ComAnalysis.RayAiming = 1) And (Math.Abs(DEFINI.Th(0)) >= 100000000.0#) Then
            ' Only "ENG" selects English labels; any other Language value gives the Japanese text.
            If ComAnalysis.Language = "ENG" Then
                ' For FANG 20 and ratio 0.5, FANG * TanV is 10, so the bracket reads (10.000deg).
                tx = "Frac Field= " & str2 & "(" & VB6.Format(ComAnalysis.FANG * TanV, "0.000") & "deg)"
            Else
                tx = "半画角比率＝" & str2 & "(" & VB6.Format(ComAnalysis.FANG * TanV, "0.000") & "度)"
            End If
        Else
            ' Without the degree case, SCY0 times the ratio gives a height in mm.
            TanV = ComAnalysis.SCY0 * DEFINI.RayObjYV
            ' This branch is reached when RayAiming is not 1 or Th(0) is below 1E8. When Th(0) is
            ' at least 1E8, the SCY0 product is overwritten by the angle.
            If (Math.Abs(DEFINI.Th(0)) >= 100000000.0#) Then
                ' In the degree case the ratio scales the tangent, not the angle. For FANG 20 and
                ' ratio 0.5: atan(0.5 * tan 20°) = 10.3°, against 10.0° from linear scaling.
                TanV = Math.Atan(DEFINI.RayObjYV * Math.Tan(ComAnalysis.FANG / 180 * LibSpline.Pi))
                ' Math.Atan returns radians, so the result is converted back to degrees with
                ' LibSpline.Pi.
                TanV = TanV * 180 / LibSpline.Pi
            End If
            ' str3 follows the same three-way formatting as str2.
            If TanV = 0 Then
                str3 = VB6.Format(TanV, "0.000")
            Else
                If (Math.Abs(TanV) >= 1000) Or (Math.Abs(TanV) <= 0.001) Then
                    str3 = VB6.Format(TanV, "0.000E+00")
                Else
                    str3 = VB6.Format(TanV, "0.000")
                End If
            End If
            If ComAnalysis.Language = "ENG" Then
                ' This test repeats the one that chose how str3 was computed, so the unit text
                ' matches the value.
                If Math.Abs(DEFINI.Th(0)) < 100000000.0# Then
                    tx = "Frac Field= " & str2 & "(" & str3 & "mm)"
                Else
                    tx = "Frac Field= " & str2 & "(" & str3 & "deg)"
                End If
            Else
                If Math.Abs(DEFINI.Th(0)) < 100000000.0# Then
                    tx = "物体高比率＝" & str2 & "(" & str3 & "mm)"
                Else
                    tx = "物体高比率＝" & str2 & "(" & str3 & "度)"
                End If
            End If
        End If
        as1 = g.MeasureString(tx, myFont)
        W = as1.Width
        H = as1.Height
        XPsize = H * (1 / 10)
        ' The step uses the height measured for the line being drawn, not the line above. With a
        ' single font and single-line text these heights match.
        YPsize = YPsize + H
        g.DrawString(tx, myFont, Brushes.Black, XPsize, YPsize)

        ' ChiefMemory(1) is printed as the chief ray height; the index used is 1, not 0.
        TanV = DEFINI.ChiefMemory(1)
        If TanV = 0 Then
            str2 = VB6.Format(TanV, "0.000")
        Else
            If (Math.Abs(TanV) >= 1000) Or (Math.Abs(TanV) <= 0.001) Then
                str2 = VB6.Format(TanV, "0.000E+00")
            Else
                str2 = VB6.Format(TanV, "0.000")
            End If
        End If
        If ComAnalysis.Language = "ENG" Then
            tx = "Chief ray img height=" & str2
        Else
            tx = "主光線像高＝" & str2
        End If
        ' H is measured before any reference-sphere suffix is appended. The suffix stays on one
        ' line in the same font, so the height does not change.
        as1 = g.MeasureString(tx, myFont)
        W = as1.Width
        H = as1.Height
        ' The reference sphere radius is added only for RayInterFace 5 or 51, and only in develop
        ' mode or when DispRefSPH is 1.
        If (ComAnalysis.RayInterFace = 5) Or (ComAnalysis.RayInterFace = 51) Then
            If ComAnalysis.DevelopMode = 1 Or ComAnalysis.DispRefSPH = 1 Then
                ' When IRefSphereImgPos is 2, INF is printed instead of SphereImR.
                If ComAnalysis.IRefSphereImgPos = 2 Then
                    If ComAnalysis.Language = "ENG" Then
                        tx = tx & " (Ref Sphere Rad = INF)"
                    Else
                        tx = tx & " (像側参照球面R = INF)"
                    End If
                Else
                    ' The absolute value is printed, so a SphereImR of -250 shows as 2.500E+02
                    ' with no sign.
                    TanV = Math.Abs(ComAnalysis.SphereImR)
                    If ComAnalysis.Language = "ENG" Then
                        tx = tx & " (Ref Sphere Rad = " & VB6.Format(TanV, "0.000E+00") & ")"
                    Else
                        tx = tx & " (像側参照球面R = " & VB6.Format(TanV, "0.000E+00") & ")"
                    End If
                End If
            End If
        End If
        XPsize = H * (1 / 10)
        YPsize = YPsize + H
        g.DrawString(tx, myFont, Brushes.Black, XPsize, YPsize)

        ' DefocusZ is drawn as a bare number with no label, as the fourth line.
        TanV = ComAnalysis.DefocusZ
        If TanV = 0 Then
            tx = VB6.Format(TanV, "0.000")
        Else
            If (Math.Abs(TanV) >= 1000) Or (Math.Abs(TanV) <= 0.001) Then
                tx = VB6.Format(TanV, "0.000E+00")
            Else
                tx = VB6.Format(TanV, "0.000")
            End If
        End If

        as1 = g.MeasureString(tx, myFont)
        W = as1.Width
        H = as1.Height
        XPsize = H * (1 / 10)
        YPsize = YPsize + H
        g.DrawString(tx, myFont, Brushes.Black, XPsize, YPsize)

        ' Only the font and the Graphics are disposed; the bitmap stays in AspP.Image for later
        ' drawing.
        myFont.Dispose()
        g.Dispose()
        ' Drawing into Image does not repaint the PictureBox, so it is invalidated here.
        AspP.Invalidate()
    End Sub
End Class
