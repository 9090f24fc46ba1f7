' Builds a small fixed-size "2Dマップ" window whose PictureBox AspP carries a bitmap that
' AddPlotForLensOption0 annotates with text read from shared settings and results: the lens
' header, the object height or field value, the chief ray image height, wavelength data, the image
' position, the defocus and PSF grid details. Text is drawn straight into AspP.Image, so it stacks
' on top of whatever the image already holds. Each line is placed below the previous one by adding
' the measured height of the text just drawn. CaptureControl separately copies a control's
' on-screen client area into a new Bitmap through GDI BitBlt.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class AspG2
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナに必要です。
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Frees the designer container, which owns ToolTip1, before the base form releases its own
    ''' resources.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Copy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AspG2))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MnuClose = New System.Windows.Forms.ToolStripMenuItem
        Me.Copy = New System.Windows.Forms.ToolStripMenuItem
        Me.AspP = New System.Windows.Forms.PictureBox
        Me.MainMenu1.SuspendLayout()
        CType(Me.AspP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuClose, Me.Copy})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(632, 24)
        Me.MainMenu1.TabIndex = 0
        '
        'MnuClose
        '
        Me.MnuClose.Name = "MnuClose"
        Me.MnuClose.Size = New System.Drawing.Size(58, 20)
        Me.MnuClose.Text = "閉じる"
        '
        'Copy
        '
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(54, 20)
        Me.Copy.Text = "コピー"
        '
        'AspP
        '
        Me.AspP.Location = New System.Drawing.Point(0, 31)
        Me.AspP.Name = "AspP"
        Me.AspP.Size = New System.Drawing.Size(632, 644)
        Me.AspP.TabIndex = 1
        Me.AspP.TabStop = False
        '
        'AspG2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(632, 675)
        Me.Controls.Add(Me.AspP)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(100, 50)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(650, 720)
        Me.MinimizeBox = False
        Me.Name = "AspG2"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.[No]
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "2Dマップ"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.AspP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MnuClose As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Drawing surface for AddPlotForLensOption0; its Image is created on first use and reused
    ''' afterwards.
    ''' </summary>
    Public WithEvents AspP As System.Windows.Forms.PictureBox
#End Region

    ''' <summary>
    ''' GDI raster operation that copies source pixels to the destination unchanged.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020

    '描画対象コントロールのイメージを作成する
    Public Function CaptureControl(ByVal ctrl As System.Windows.Forms.Control) As Bitmap
        'Controlと同じサイズの、何も描かれていないImageを作成
        Dim g1 As Graphics = ctrl.CreateGraphics
        ' The bitmap takes its resolution from the control's Graphics; a zero-width or zero-height
        ' client area makes this constructor throw.
        Dim img As New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, g1)

        'Graphicsオブジェクトの取得
        Dim g2 As Graphics = Graphics.FromImage(img)
        ' Both device contexts stay locked from here until ReleaseHdc, so no GDI+ drawing may use
        ' g1 or g2 in between.
        Dim hdc1 As IntPtr = g1.GetHdc
        Dim hdc2 As IntPtr = g2.GetHdc
        BitBlt(hdc2, 0, 0, img.Width, img.Height, _
            hdc1, 0, 0, SRCCOPY)
        ' Handles are released before the Graphics objects are disposed; releasing g2's handle is
        ' what leaves the copied pixels in img.
        g1.ReleaseHdc(hdc1)
        g2.ReleaseHdc(hdc2)
        'リソースを解放する
        g2.Dispose()
        g1.Dispose()
        'Imageを返す
        Return img
    End Function

    Private Declare Function BitBlt Lib "gdi32.dll" ( _
       ByVal hdcDest As IntPtr, ByVal nXDest As Integer, _
       ByVal nYDest As Integer, ByVal nWidth As Integer, _
       ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, _
       ByVal nXSrc As Integer, ByVal nYSrc As Integer, _
       ByVal dwRop As Integer) As Boolean

    ''' <summary>
    ''' Writes the annotation block onto AspP.Image without clearing it first. Each value goes
    ''' through the same rule: zero or 0.001&lt;|v|&lt;1000 uses "0.000", anything else uses
    ''' "0.000E+00" (12.3456 gives "12.346", 2500 gives "2.500E+03", 0.0005 gives "5.000E-04").
    ''' </summary>
    Private Sub AddPlotForLensOption0()

        ' Lazily sized to the client area, so later calls keep drawing onto this same bitmap.
        If AspP.Image Is Nothing Then
            AspP.Image = New Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
        End If

        Dim ss As String    'データ・トレース出力文字列

        Dim sWdt As Short      '文字列幅長(mm)
        Dim sHgt As Double          '文字列高さ（ピクセル）
        Dim dVal As Double      '書式化する値
        Dim ns As String        '文字列計算用
        Dim nd As String

        ' フォントや背景などの設定を変えたGraphicsオブジェクトを作成する
        Dim ms As Graphics = Graphics.FromImage(AspP.Image)
        Dim typeface As Font = New Font("ＭＳ 明朝", 9, FontStyle.Regular)
        Dim b As SolidBrush = New SolidBrush(Color.Black)
        Dim f As SizeF          'フォントの大きさ格納用
        f = New System.Drawing.SizeF()

        ' Only the first 60 characters are shown; a shorter header is drawn whole.
        ss = Mid(LensHeadder, 1, 60)
        f = ms.MeasureString(ss, typeface)
        sWdt = CShort(f.Width)
        sHgt = f.Height
        ' The left margin and the first baseline are both half a line height, so spacing follows
        ' the font.
        Dim x As Single = CSng((sHgt * 0.5))
        Dim y As Single = CSng((sHgt * 0.5))
        ms.DrawString(ss, typeface, Brushes.Black, x, y)

        dVal = RayObjYV
        If dVal = 0 Then
            ns = VB6.Format(dVal, "0.000")
        ElseIf Math.Abs(dVal) >= 1000 Or Math.Abs(dVal) <= 0.001 Then
            ns = VB6.Format(dVal, "0.000E+00")
        Else
            ns = VB6.Format(dVal, "0.000")
        End If
        ' With RayAiming 1 and |Th(0)| at least 1.0E+08, the angle is linear in the ratio: FANG=20
        ' and ratio 0.5 show "(10.000deg)".
        If RayAiming = 1 And Math.Abs(Th(0)) >= 1.0E+08 Then
            If Language = "ENG" Then
                ns = "Frac Field Ang= " + ns + "(" + VB6.Format(FANG * dVal, "0.000") + "deg)"
            Else
                ns = "半画角比率＝" + ns + "(" + VB6.Format(FANG * dVal, "0.000") + "度)"
            End If
        Else
            ' Otherwise the value is SCY0 times the ratio in mm, unless |Th(0)| is at least
            ' 1.0E+08. In that case it becomes atan(ratio·tan FANG) in degrees: ratio 0.5 with
            ' FANG=20 gives atan(0.18199)=10.315 deg, not 10.000.
            Dim dOY As Double = SCY0 * RayObjYV
            If Math.Abs(Th(0)) >= 1.0E+08 Then
                dOY = Math.Atan(RayObjYV * Math.Tan(FANG / 180 * Pi))
                dOY = dOY * 180 / Pi
            End If
            If dOY = 0 Then
                nd = VB6.Format(dOY, "0.000")
            ElseIf Math.Abs(dOY) >= 1000 Or Math.Abs(dOY) <= 0.001 Then
                nd = VB6.Format(dOY, "0.000E+00")
            Else
                nd = VB6.Format(dOY, "0.000")
            End If
            If Language = "ENG" Then
                If Math.Abs(Th(0)) < 1.0E+08 Then
                    ns = "Frac Obj Ht= " + ns + "(" + nd + "mm)"
                Else
                    ns = "Frac Obj Ht= " + ns + "(" + nd + "deg)"
                End If
            Else
                If Math.Abs(Th(0)) < 1.0E+08 Then
                    ns = "物体高比率＝" + ns + "(" + nd + "mm)"
                Else
                    ns = "物体高比率＝" + ns + "(" + nd + "度)"
                End If
            End If
        End If
        f = ms.MeasureString(ns, typeface)
        sWdt = CShort(f.Width)
        sHgt = f.Height
        x = CSng((sHgt * 0.5))
        ' Moves down by the height of the text being drawn, so the lines stack without overlap.
        y = CSng(y + sHgt)
        ms.DrawString(ns, typeface, Brushes.Black, x, y)

        dVal = ChiefMemory(1)
        If dVal = 0 Then
            ns = VB6.Format(dVal, "0.000")
        ElseIf Math.Abs(dVal) >= 1000 Or Math.Abs(dVal) <= 0.001 Then
            ns = VB6.Format(dVal, "0.000E+00")
        Else
            ns = VB6.Format(dVal, "0.000")
        End If
        f = ms.MeasureString(ns, typeface)
        sWdt = CShort(f.Width)
        sHgt = f.Height
        ' For RayInterFace 5 or 51 the reference sphere radius is appended to the same line,
        ' either INF when IRefSphereImgPos is 2 or |SphereImR| in exponent form (125.5 gives
        ' "1.255E+02").
        If RayInterFace = 5 Or RayInterFace = 51 Then
            If DevelopMode = 1 Or DispRefSPH = 1 Then
                If IRefSphereImgPos = 2 Then
                    If Language = "ENG" Then
                        ns = ns + " (Ref Shpere Rad= INF)"
                    Else
                        ns = ns + " (像側参照球面R = INF)"
                    End If
                Else
                    Dim r As Double = Math.Abs(SphereImR)
                    If Language = "ENG" Then
                        ns = ns + " (Ref Sphere Rad= " + VB6.Format(r, "0.000E+00") + ")"
                    Else
                        ns = ns + " (像側参照球面R = " + VB6.Format(r, "0.000E+00") + ")"
                    End If
                End If
            Else
                ns = ns
            End If
        End If
        x = CSng((sHgt * 0.5))
        y = CSng(y + sHgt)
        If Language = "ENG" Then
            ms.DrawString("Chief ray img height= " + ns, typeface, Brushes.Black, x, y)
        Else
            ms.DrawString("主光線像高＝" + ns, typeface, Brushes.Black, x, y)
        End If


        ' For RayInterFace 3 the same radius is written on its own line at a narrower 0.1-height
        ' margin. When neither flag is set, a two-space placeholder still uses up one line height.
        If RayInterFace = 3 Then
            If DevelopMode = 1 Or DispRefSPH = 1 Then
                If IRefSphereImgPos = 2 Then
                    If Language = "ENG" Then
                        ns = " (Ref Sphere Rad= INF)"
                    Else
                        ns = " (像側参照球面R = INF)"
                    End If
                Else
                    Dim r As Double = Math.Abs(SphereImR)
                    If Language = "ENG" Then
                        ns = " (Ref Sphere Rad= " + VB6.Format(r, "0.000E+00") + ")"
                    Else
                        ns = " (像側参照球面R = " + VB6.Format(r, "0.000E+00") + ")"
                    End If
                End If
            Else
                ns = "  "
            End If
            f = ms.MeasureString(ns, typeface)
            sWdt = CShort(f.Width)
            sHgt = f.Height
            x = CSng((sHgt * 0.1))
            y = CSng(y + sHgt)
            ms.DrawString(ns, typeface, Brushes.Black, x, y)
        End If

        If RayInterFace = 3 Then
            If Language = "ENG" Then
                ns = "Wavelength= "
            Else
                ns = "波長＝"
            End If
            ' Only the single wavelength selected by SPDwaveNbr is shown, to five decimals.
            nd = VB6.Format(WaveLen(SPDwaveNbr), "0.00000")
            ns = ns + nd + "m^-6"
            x = CSng((sHgt * 0.5))
            y = CSng(y + sHgt)
            ms.DrawString(ns, typeface, Brushes.Black, x, y)
        End If

        If DevelopMode = 1 Or DispBfPos = 1 Then
            If Language = "ENG" Then
                nd = "Image Position= "
            Else
                nd = "基準像面位置="
            End If
            ' A negative Th(Msurf) is formatted with its own minus sign, which then acts as the
            ' operator, for example "50.000-0.250".
            If Th(Msurf) >= 0 Then
                nd = nd + _
                    "TH(" & Msurf - 1 & ")+TH(" + CStr(Msurf) + ")=" + _
                    VB6.Format(Th(Msurf - 1), "0.000") + "+" + _
                    VB6.Format(Th(CInt(Msurf)), "0.000")
            Else
                nd = nd + _
                    "TH(" + CStr(Msurf - 1) + ")+TH(" + CStr(Msurf) + ")=" + _
                    VB6.Format(Th(Msurf - 1), "0.000") + _
                    VB6.Format(Th(CInt(Msurf)), "0.000")
            End If
        Else
            nd = ""
        End If


        dVal = DefocusZ
        If dVal = 0 Then
            ns = VB6.Format(dVal, "0.000")
        ElseIf Math.Abs(dVal) >= 1000 Or Math.Abs(dVal) <= 0.001 Then
            ns = VB6.Format(dVal, "0.000E+00")
        Else
            ns = VB6.Format(dVal, "0.000")
        End If
        ' For RayInterFace 3 the image position and defocus sit on separate lines through vbCrLf;
        ' for 5 or 51 they share one line. For any other value ns stays as the bare formatted
        ' number with no label.
        If Language = "ENG" Then
            If RayInterFace = 3 Then
                ns = nd + vbCrLf + "Focus Shift= " + ns
            ElseIf RayInterFace = 5 Or RayInterFace = 51 Then
                ns = nd + "  " + "Focus Shift= " + ns
            End If
        Else
            If RayInterFace = 3 Then
                ns = nd + vbCrLf + "デフォーカス量=" + ns
            ElseIf RayInterFace = 5 Or RayInterFace = 51 Then
                ns = nd + "  " + "デフォーカス量=" + ns
            End If
        End If
        x = CSng((sHgt * 0.5))
        y = CSng(y + sHgt)
        ms.DrawString(ns, typeface, Brushes.Black, x, y)

        ' Builds a two-row table with one tab-separated column per index from iwStart to iwEnd.
        ' Each cell is right-aligned to ten characters, so 0.58756 becomes "   0.58756".
        If RayInterFace = 5 Or RayInterFace = 51 Then
            If Language = "ENG" Then
                ns = "WVL(m^-6) "
            Else
                ns = "波長(μm) "
            End If
            Dim j As Short
            For j = iwStart To iwEnd
                nd = String.Format("{0,10:0.00000}", WaveLen(j))
                ns = ns & ControlChars.Tab & RSet(nd, 10)
            Next
            If Language = "ENG" Then
                ns = ns & vbCrLf & "  Weight  "
            Else
                ns = ns & vbCrLf & "波長荷重  "
            End If
            For j = iwStart To iwEnd
                nd = String.Format("{0,10:0.00000}", WaveWgt(j))
                ns = ns & ControlChars.Tab & RSet(nd, 10)
            Next
            ns = ns & vbCrLf
            x = CSng((sHgt * 0.1))
            y = CSng(y + sHgt)
            ' The rectangle is two line heights tall, enough for the label row and the weight row.
            Dim rect As Rectangle = New Rectangle( _
                  CInt(x), CInt(y), 800, CInt(sHgt * 2))
            ' Create format object for tab stops.
            Dim stringFormat As StringFormat = New StringFormat()
            Dim aBrush As SolidBrush = New SolidBrush( _
                  Color.FromArgb(255, 0, 0, 255))

            Dim tabs() As Single = {j, 12, 10, 10, 10, 10}

            ' Set tab stops in string format.
            stringFormat.SetTabStops(0.0F, tabs)

            ms.DrawString(ns, Font, Brushes.Black, rect, stringFormat)
            stringFormat.Dispose()
            aBrush.Dispose()
        End If

        ' Set on every call, whatever the branches below choose.
        MnuDirect = 1
        If D3orD2ColorType = 1 Or D3orD2ColorType = 2 Then
            If (DiffNote <> 0 Or DevelopMode <> 0) And RayInterFace = 51 Then
                ' The spread size is twice PatchHalfInt, shown to three significant digits ("G3"):
                ' 0.0125 gives "0.025".
                Dim dSize As Double = PatchHalfInt * 2
                If Language = "ENG" Then
                    If DiffNote = 0 Then        '幾何光学的
                        ss = "PSF Aerture Grid:" + CStr(NpupilDev)
                        ss = ss + " Image spread size:" + dSize.ToString("G3")
                    ElseIf DiffNote = 1 And FftDirectFlag = 0 Then  'フーリエ変換（FFT）
                        ss = "PSF(FFT) Aerture Grid:" + CStr(NpupilDev) _
                            + " FFT Grid:" + CStr(NfftGrid) + " Image Grid:" + CStr(NimgGrid)
                        ss = ss + " Image spread size:" + dSize.ToString("G3")
                    ElseIf DiffNote = 1 And FftDirectFlag = 1 Then  '直接積分（Direct）
                        ss = "PSF(Direct) Aerture Grid:" + CStr(NpupilDev) _
                            + " Image Grid:" + CStr(NimgGrid)
                        ss = ss + " Image spread size:" + dSize.ToString("G3")
                    End If
                Else
                    If DiffNote = 0 Then        '幾何光学的
                        ss = "PSF 開口グリッド:" + CStr(NpupilDev)
                        ss = ss + " 点像分布サイズ:" + dSize.ToString("G3")
                    ElseIf DiffNote = 1 And FftDirectFlag = 0 Then  'フーリエ変換（FFT）
                        ss = "PSF(FFT) 開口グリッド:" + CStr(NpupilDev) _
                            + " FFTグリッド:" + CStr(NfftGrid) + " 点像グリッド:" + CStr(NimgGrid)
                        ss = ss + " 点像分布サイズ:" + dSize.ToString("G3")
                    ElseIf DiffNote = 1 And FftDirectFlag = 1 Then  '直接積分（Direct）
                        ss = "PSF(直接積分) 開口グリッド:" + CStr(NpupilDev) _
                            + " 点像グリッド:" + CStr(NimgGrid)
                        ss = ss + " 点像分布サイズ:" + dSize.ToString("G3")
                    End If

                End If
                x = CSng((sHgt * 0.5))
                ' The footer is anchored 1.9 line heights above the bottom of AspP, independent of
                ' the running y used above.
                y = CSng(AspP.Height - sHgt * 1.9)
                ms.DrawString(ss, Font, Brushes.Black, x, y)
            End If
        End If
        ms.Dispose()
        typeface.Dispose()
        b.Dispose()
        ' Drawing into the bitmap does not repaint the PictureBox by itself, so Invalidate is
        ' needed to show the new text.
        AspP.Invalidate()
    End Sub
End Class
