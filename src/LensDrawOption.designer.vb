<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class LensDrawOption
#Region "Windows フォーム デザイナによって生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
    Public WithEvents LensPLscale As System.Windows.Forms.TextBox
    Public WithEvents CloseButton As System.Windows.Forms.Button
    Public WithEvents OKbutton As System.Windows.Forms.Button
    Public WithEvents AfterLast As System.Windows.Forms.TextBox
    Public WithEvents BeforeStart As System.Windows.Forms.TextBox
    Public WithEvents LastSurf As System.Windows.Forms.TextBox
    Public WithEvents StartSurf As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LensDrawOption))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.LensPLscale = New System.Windows.Forms.TextBox
        Me.CloseButton = New System.Windows.Forms.Button
        Me.OKbutton = New System.Windows.Forms.Button
        Me.AfterLast = New System.Windows.Forms.TextBox
        Me.BeforeStart = New System.Windows.Forms.TextBox
        Me.LastSurf = New System.Windows.Forms.TextBox
        Me.StartSurf = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Label9 = New System.Windows.Forms.Label
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.CloseMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LDhilightOff = New System.Windows.Forms.RadioButton
        Me.LDhilightOｎ = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RaysOff = New System.Windows.Forms.RadioButton
        Me.RaysOn = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.DrawZoomFactorBox = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.DrawMoveFactorBox = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'LensPLscale
        '
        Me.LensPLscale.AcceptsReturn = True
        Me.LensPLscale.BackColor = System.Drawing.SystemColors.Window
        Me.LensPLscale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LensPLscale.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LensPLscale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LensPLscale.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.LensPLscale.Location = New System.Drawing.Point(334, 204)
        Me.LensPLscale.MaxLength = 0
        Me.LensPLscale.Name = "LensPLscale"
        Me.LensPLscale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LensPLscale.Size = New System.Drawing.Size(136, 24)
        Me.LensPLscale.TabIndex = 4
        Me.LensPLscale.Text = "Text5"
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
        Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Location = New System.Drawing.Point(268, 384)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseButton.Size = New System.Drawing.Size(124, 42)
        Me.CloseButton.TabIndex = 14
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'OKbutton
        '
        Me.OKbutton.BackColor = System.Drawing.SystemColors.Control
        Me.OKbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKbutton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKbutton.Location = New System.Drawing.Point(110, 384)
        Me.OKbutton.Name = "OKbutton"
        Me.OKbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OKbutton.Size = New System.Drawing.Size(122, 42)
        Me.OKbutton.TabIndex = 13
        Me.OKbutton.Text = "OK"
        Me.OKbutton.UseVisualStyleBackColor = False
        '
        'AfterLast
        '
        Me.AfterLast.AcceptsReturn = True
        Me.AfterLast.BackColor = System.Drawing.SystemColors.Window
        Me.AfterLast.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AfterLast.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AfterLast.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AfterLast.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AfterLast.Location = New System.Drawing.Point(334, 172)
        Me.AfterLast.MaxLength = 0
        Me.AfterLast.Name = "AfterLast"
        Me.AfterLast.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AfterLast.Size = New System.Drawing.Size(136, 24)
        Me.AfterLast.TabIndex = 3
        Me.AfterLast.Text = "Text4"
        '
        'BeforeStart
        '
        Me.BeforeStart.AcceptsReturn = True
        Me.BeforeStart.BackColor = System.Drawing.SystemColors.Window
        Me.BeforeStart.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BeforeStart.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BeforeStart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BeforeStart.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.BeforeStart.Location = New System.Drawing.Point(334, 142)
        Me.BeforeStart.MaxLength = 0
        Me.BeforeStart.Name = "BeforeStart"
        Me.BeforeStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BeforeStart.Size = New System.Drawing.Size(136, 24)
        Me.BeforeStart.TabIndex = 2
        Me.BeforeStart.Text = "Text3"
        '
        'LastSurf
        '
        Me.LastSurf.AcceptsReturn = True
        Me.LastSurf.BackColor = System.Drawing.SystemColors.Window
        Me.LastSurf.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LastSurf.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LastSurf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LastSurf.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.LastSurf.Location = New System.Drawing.Point(334, 112)
        Me.LastSurf.MaxLength = 0
        Me.LastSurf.Name = "LastSurf"
        Me.LastSurf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LastSurf.Size = New System.Drawing.Size(136, 24)
        Me.LastSurf.TabIndex = 1
        Me.LastSurf.Text = "Text2"
        '
        'StartSurf
        '
        Me.StartSurf.AcceptsReturn = True
        Me.StartSurf.BackColor = System.Drawing.SystemColors.Window
        Me.StartSurf.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.StartSurf.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StartSurf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StartSurf.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.StartSurf.Location = New System.Drawing.Point(334, 82)
        Me.StartSurf.MaxLength = 0
        Me.StartSurf.Name = "StartSurf"
        Me.StartSurf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartSurf.Size = New System.Drawing.Size(136, 24)
        Me.StartSurf.TabIndex = 0
        Me.StartSurf.Text = "Text1"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(18, 310)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(172, 22)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "光路表示"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(23, 173)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(145, 15)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "終了面後スペース(mm)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(23, 142)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(145, 15)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "開始面前スペース(mm)"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(23, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(182, 32)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "終了面番号"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(23, 82)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(172, 32)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "開始面番号"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(483, 39)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "現在描かれている光路図に対して、表示条件を変更して再描画を指示します。"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseMenu, Me.HelpMenu})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(507, 24)
        Me.MenuStrip1.TabIndex = 27
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'CloseMenu
        '
        Me.CloseMenu.Name = "CloseMenu"
        Me.CloseMenu.Size = New System.Drawing.Size(58, 20)
        Me.CloseMenu.Text = "閉じる"
        '
        'HelpMenu
        '
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Size = New System.Drawing.Size(56, 20)
        Me.HelpMenu.Text = "ヘルプ"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(20, 341)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(235, 15)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "レンズエディタのセル選択面の強調表示"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox1.Controls.Add(Me.LDhilightOff)
        Me.GroupBox1.Controls.Add(Me.LDhilightOｎ)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(281, 332)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(186, 32)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        '
        'LDhilightOff
        '
        Me.LDhilightOff.BackColor = System.Drawing.SystemColors.Window
        Me.LDhilightOff.Checked = True
        Me.LDhilightOff.Cursor = System.Windows.Forms.Cursors.Default
        Me.LDhilightOff.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LDhilightOff.Location = New System.Drawing.Point(119, 10)
        Me.LDhilightOff.Name = "LDhilightOff"
        Me.LDhilightOff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LDhilightOff.Size = New System.Drawing.Size(62, 18)
        Me.LDhilightOff.TabIndex = 12
        Me.LDhilightOff.TabStop = True
        Me.LDhilightOff.Text = "なし"
        Me.LDhilightOff.UseVisualStyleBackColor = False
        '
        'LDhilightOｎ
        '
        Me.LDhilightOｎ.BackColor = System.Drawing.SystemColors.Window
        Me.LDhilightOｎ.Cursor = System.Windows.Forms.Cursors.Default
        Me.LDhilightOｎ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LDhilightOｎ.Location = New System.Drawing.Point(32, 8)
        Me.LDhilightOｎ.Name = "LDhilightOｎ"
        Me.LDhilightOｎ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LDhilightOｎ.Size = New System.Drawing.Size(72, 22)
        Me.LDhilightOｎ.TabIndex = 11
        Me.LDhilightOｎ.TabStop = True
        Me.LDhilightOｎ.Text = "あり"
        Me.LDhilightOｎ.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox2.Controls.Add(Me.RaysOff)
        Me.GroupBox2.Controls.Add(Me.RaysOn)
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(281, 298)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(186, 32)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        '
        'RaysOff
        '
        Me.RaysOff.BackColor = System.Drawing.SystemColors.Window
        Me.RaysOff.Checked = True
        Me.RaysOff.Cursor = System.Windows.Forms.Cursors.Default
        Me.RaysOff.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RaysOff.Location = New System.Drawing.Point(119, 10)
        Me.RaysOff.Name = "RaysOff"
        Me.RaysOff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RaysOff.Size = New System.Drawing.Size(62, 18)
        Me.RaysOff.TabIndex = 9
        Me.RaysOff.TabStop = True
        Me.RaysOff.Text = "なし"
        Me.RaysOff.UseVisualStyleBackColor = False
        '
        'RaysOn
        '
        Me.RaysOn.BackColor = System.Drawing.SystemColors.Window
        Me.RaysOn.Cursor = System.Windows.Forms.Cursors.Default
        Me.RaysOn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RaysOn.Location = New System.Drawing.Point(32, 8)
        Me.RaysOn.Name = "RaysOn"
        Me.RaysOn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RaysOn.Size = New System.Drawing.Size(72, 22)
        Me.RaysOn.TabIndex = 8
        Me.RaysOn.TabStop = True
        Me.RaysOn.Text = "あり"
        Me.RaysOn.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Window
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(21, 242)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(204, 15)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "[拡大/縮小]時のスケール変化率"
        '
        'DrawZoomFactorBox
        '
        Me.DrawZoomFactorBox.AcceptsReturn = True
        Me.DrawZoomFactorBox.BackColor = System.Drawing.SystemColors.Window
        Me.DrawZoomFactorBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DrawZoomFactorBox.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DrawZoomFactorBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DrawZoomFactorBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DrawZoomFactorBox.Location = New System.Drawing.Point(334, 237)
        Me.DrawZoomFactorBox.MaxLength = 0
        Me.DrawZoomFactorBox.Name = "DrawZoomFactorBox"
        Me.DrawZoomFactorBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DrawZoomFactorBox.Size = New System.Drawing.Size(135, 24)
        Me.DrawZoomFactorBox.TabIndex = 5
        Me.DrawZoomFactorBox.Text = "Text6"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Window
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(20, 276)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(239, 15)
        Me.Label7.TabIndex = 30
        Me.Label7.Text = "[移動]時の移動量（描画領域ｻｲｽﾞ比)"
        '
        'DrawMoveFactorBox
        '
        Me.DrawMoveFactorBox.AcceptsReturn = True
        Me.DrawMoveFactorBox.BackColor = System.Drawing.SystemColors.Window
        Me.DrawMoveFactorBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DrawMoveFactorBox.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DrawMoveFactorBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DrawMoveFactorBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DrawMoveFactorBox.Location = New System.Drawing.Point(334, 271)
        Me.DrawMoveFactorBox.MaxLength = 0
        Me.DrawMoveFactorBox.Name = "DrawMoveFactorBox"
        Me.DrawMoveFactorBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DrawMoveFactorBox.Size = New System.Drawing.Size(133, 24)
        Me.DrawMoveFactorBox.TabIndex = 6
        Me.DrawMoveFactorBox.Text = "Text7"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Window
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(22, 204)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(84, 15)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "描画スケール"
        '
        'LensDrawOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(507, 445)
        Me.Controls.Add(Me.DrawMoveFactorBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.DrawZoomFactorBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.LensPLscale)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.OKbutton)
        Me.Controls.Add(Me.AfterLast)
        Me.Controls.Add(Me.BeforeStart)
        Me.Controls.Add(Me.LastSurf)
        Me.Controls.Add(Me.StartSurf)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 28)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(513, 456)
        Me.Name = "LensDrawOption"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "光路図描画オプション"
        Me.TopMost = True
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents CloseMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents LDhilightOff As System.Windows.Forms.RadioButton
    Public WithEvents LDhilightOｎ As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents RaysOff As System.Windows.Forms.RadioButton
    Public WithEvents RaysOn As System.Windows.Forms.RadioButton
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents DrawZoomFactorBox As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents DrawMoveFactorBox As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
#End Region
End Class
