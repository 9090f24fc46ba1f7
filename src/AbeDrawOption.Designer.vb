Imports Microsoft.VisualBasic.Compatibility
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AbeDrawOption
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
    Public ToolTip1 As ToolTip
	Private components As System.ComponentModel.IContainer
	Public WithEvents COMscaleBox As System.Windows.Forms.TextBox
	Public WithEvents DISscaleBox As System.Windows.Forms.TextBox
	Public WithEvents ASTscaleBox As System.Windows.Forms.TextBox
	Public WithEvents CloseButton As System.Windows.Forms.Button
	Public WithEvents ExeButton As System.Windows.Forms.Button
	Public WithEvents COLscaleBox As System.Windows.Forms.TextBox
	Public WithEvents SAscaleBox As System.Windows.Forms.TextBox
    Public WithEvents gscale6Label As System.Windows.Forms.Label
    Public WithEvents gscale3Label As System.Windows.Forms.Label
    Public WithEvents gscale2Label As System.Windows.Forms.Label
    Public WithEvents MidashiLabel1 As System.Windows.Forms.Label
    Public WithEvents gscale4Label As System.Windows.Forms.Label
    Public WithEvents gscale1Label As System.Windows.Forms.Label
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AbeDrawOption))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.COMscaleBox = New System.Windows.Forms.TextBox()
        Me.DISscaleBox = New System.Windows.Forms.TextBox()
        Me.ASTscaleBox = New System.Windows.Forms.TextBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ExeButton = New System.Windows.Forms.Button()
        Me.COLscaleBox = New System.Windows.Forms.TextBox()
        Me.SAscaleBox = New System.Windows.Forms.TextBox()
        Me.gscale6Label = New System.Windows.Forms.Label()
        Me.gscale3Label = New System.Windows.Forms.Label()
        Me.gscale2Label = New System.Windows.Forms.Label()
        Me.MidashiLabel1 = New System.Windows.Forms.Label()
        Me.gscale4Label = New System.Windows.Forms.Label()
        Me.gscale1Label = New System.Windows.Forms.Label()
        Me.SpotScaleBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SPDstepBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.MTFfrqMaxBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.MTFfrqIntervalBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuInitialize = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'COMscaleBox
        '
        Me.COMscaleBox.AcceptsReturn = True
        Me.COMscaleBox.BackColor = System.Drawing.SystemColors.Window
        Me.COMscaleBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.COMscaleBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.COMscaleBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.COMscaleBox.Location = New System.Drawing.Point(20, 182)
        Me.COMscaleBox.MaxLength = 0
        Me.COMscaleBox.Name = "COMscaleBox"
        Me.COMscaleBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.COMscaleBox.Size = New System.Drawing.Size(142, 22)
        Me.COMscaleBox.TabIndex = 4
        '
        'DISscaleBox
        '
        Me.DISscaleBox.AcceptsReturn = True
        Me.DISscaleBox.BackColor = System.Drawing.SystemColors.Window
        Me.DISscaleBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DISscaleBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DISscaleBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DISscaleBox.Location = New System.Drawing.Point(345, 116)
        Me.DISscaleBox.MaxLength = 0
        Me.DISscaleBox.Name = "DISscaleBox"
        Me.DISscaleBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DISscaleBox.Size = New System.Drawing.Size(142, 22)
        Me.DISscaleBox.TabIndex = 2
        '
        'ASTscaleBox
        '
        Me.ASTscaleBox.AcceptsReturn = True
        Me.ASTscaleBox.BackColor = System.Drawing.SystemColors.Window
        Me.ASTscaleBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ASTscaleBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ASTscaleBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ASTscaleBox.Location = New System.Drawing.Point(180, 116)
        Me.ASTscaleBox.MaxLength = 0
        Me.ASTscaleBox.Name = "ASTscaleBox"
        Me.ASTscaleBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ASTscaleBox.Size = New System.Drawing.Size(142, 22)
        Me.ASTscaleBox.TabIndex = 1
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
        Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Location = New System.Drawing.Point(340, 292)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseButton.Size = New System.Drawing.Size(102, 42)
        Me.CloseButton.TabIndex = 11
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'ExeButton
        '
        Me.ExeButton.BackColor = System.Drawing.SystemColors.Control
        Me.ExeButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExeButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExeButton.Location = New System.Drawing.Point(180, 292)
        Me.ExeButton.Name = "ExeButton"
        Me.ExeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExeButton.Size = New System.Drawing.Size(112, 42)
        Me.ExeButton.TabIndex = 10
        Me.ExeButton.Text = "設定"
        Me.ExeButton.UseVisualStyleBackColor = False
        '
        'COLscaleBox
        '
        Me.COLscaleBox.AcceptsReturn = True
        Me.COLscaleBox.BackColor = System.Drawing.SystemColors.Window
        Me.COLscaleBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.COLscaleBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.COLscaleBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.COLscaleBox.Location = New System.Drawing.Point(505, 116)
        Me.COLscaleBox.MaxLength = 0
        Me.COLscaleBox.Name = "COLscaleBox"
        Me.COLscaleBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.COLscaleBox.Size = New System.Drawing.Size(142, 22)
        Me.COLscaleBox.TabIndex = 3
        '
        'SAscaleBox
        '
        Me.SAscaleBox.AcceptsReturn = True
        Me.SAscaleBox.BackColor = System.Drawing.SystemColors.Window
        Me.SAscaleBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SAscaleBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SAscaleBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.SAscaleBox.Location = New System.Drawing.Point(20, 116)
        Me.SAscaleBox.MaxLength = 0
        Me.SAscaleBox.Name = "SAscaleBox"
        Me.SAscaleBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SAscaleBox.Size = New System.Drawing.Size(142, 22)
        Me.SAscaleBox.TabIndex = 0
        '
        'gscale6Label
        '
        Me.gscale6Label.AutoSize = True
        Me.gscale6Label.BackColor = System.Drawing.SystemColors.Window
        Me.gscale6Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.gscale6Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gscale6Label.Location = New System.Drawing.Point(20, 157)
        Me.gscale6Label.Name = "gscale6Label"
        Me.gscale6Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.gscale6Label.Size = New System.Drawing.Size(52, 15)
        Me.gscale6Label.TabIndex = 12
        Me.gscale6Label.Text = "横収差"
        '
        'gscale3Label
        '
        Me.gscale3Label.AutoSize = True
        Me.gscale3Label.BackColor = System.Drawing.SystemColors.Window
        Me.gscale3Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.gscale3Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gscale3Label.Location = New System.Drawing.Point(377, 96)
        Me.gscale3Label.Name = "gscale3Label"
        Me.gscale3Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.gscale3Label.Size = New System.Drawing.Size(82, 15)
        Me.gscale3Label.TabIndex = 11
        Me.gscale3Label.Text = "％歪曲収差"
        '
        'gscale2Label
        '
        Me.gscale2Label.AutoSize = True
        Me.gscale2Label.BackColor = System.Drawing.SystemColors.Window
        Me.gscale2Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.gscale2Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gscale2Label.Location = New System.Drawing.Point(180, 96)
        Me.gscale2Label.Name = "gscale2Label"
        Me.gscale2Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.gscale2Label.Size = New System.Drawing.Size(143, 15)
        Me.gscale2Label.TabIndex = 10
        Me.gscale2Label.Text = "非点収差（像面湾曲）"
        '
        'MidashiLabel1
        '
        Me.MidashiLabel1.BackColor = System.Drawing.SystemColors.Window
        Me.MidashiLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.MidashiLabel1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MidashiLabel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MidashiLabel1.Location = New System.Drawing.Point(20, 46)
        Me.MidashiLabel1.Name = "MidashiLabel1"
        Me.MidashiLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MidashiLabel1.Size = New System.Drawing.Size(622, 39)
        Me.MidashiLabel1.TabIndex = 9
        Me.MidashiLabel1.Text = "収差図等のプロットスケールを軸端点の値で指定します。0値を指定するとプログラムが算出・設定します。"
        '
        'gscale4Label
        '
        Me.gscale4Label.AutoSize = True
        Me.gscale4Label.BackColor = System.Drawing.SystemColors.Window
        Me.gscale4Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.gscale4Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gscale4Label.Location = New System.Drawing.Point(502, 96)
        Me.gscale4Label.Name = "gscale4Label"
        Me.gscale4Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.gscale4Label.Size = New System.Drawing.Size(82, 15)
        Me.gscale4Label.TabIndex = 8
        Me.gscale4Label.Text = "倍率色収差"
        '
        'gscale1Label
        '
        Me.gscale1Label.AutoSize = True
        Me.gscale1Label.BackColor = System.Drawing.SystemColors.Window
        Me.gscale1Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.gscale1Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gscale1Label.Location = New System.Drawing.Point(20, 96)
        Me.gscale1Label.Name = "gscale1Label"
        Me.gscale1Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.gscale1Label.Size = New System.Drawing.Size(67, 15)
        Me.gscale1Label.TabIndex = 7
        Me.gscale1Label.Text = "球面収差"
        '
        'SpotScaleBox
        '
        Me.SpotScaleBox.AcceptsReturn = True
        Me.SpotScaleBox.BackColor = System.Drawing.SystemColors.Window
        Me.SpotScaleBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SpotScaleBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SpotScaleBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.SpotScaleBox.Location = New System.Drawing.Point(180, 182)
        Me.SpotScaleBox.MaxLength = 0
        Me.SpotScaleBox.Name = "SpotScaleBox"
        Me.SpotScaleBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpotScaleBox.Size = New System.Drawing.Size(142, 22)
        Me.SpotScaleBox.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Window
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(180, 157)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(107, 15)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "スポット図の半径"
        '
        'SPDstepBox
        '
        Me.SPDstepBox.AcceptsReturn = True
        Me.SPDstepBox.BackColor = System.Drawing.SystemColors.Window
        Me.SPDstepBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SPDstepBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SPDstepBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.SPDstepBox.Location = New System.Drawing.Point(345, 181)
        Me.SPDstepBox.MaxLength = 0
        Me.SPDstepBox.Name = "SPDstepBox"
        Me.SPDstepBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SPDstepBox.Size = New System.Drawing.Size(142, 22)
        Me.SPDstepBox.TabIndex = 6
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Window
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(342, 148)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(145, 30)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "複数スポッ図の" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "デフォーカスステ" & _
    "ップ間隔"
        '
        'MTFfrqMaxBox
        '
        Me.MTFfrqMaxBox.AcceptsReturn = True
        Me.MTFfrqMaxBox.BackColor = System.Drawing.SystemColors.Window
        Me.MTFfrqMaxBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MTFfrqMaxBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MTFfrqMaxBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.MTFfrqMaxBox.Location = New System.Drawing.Point(20, 250)
        Me.MTFfrqMaxBox.MaxLength = 0
        Me.MTFfrqMaxBox.Name = "MTFfrqMaxBox"
        Me.MTFfrqMaxBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MTFfrqMaxBox.Size = New System.Drawing.Size(142, 22)
        Me.MTFfrqMaxBox.TabIndex = 8
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Window
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(20, 225)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(154, 15)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "MTFグラフの最大周波数"
        '
        'MTFfrqIntervalBox
        '
        Me.MTFfrqIntervalBox.AcceptsReturn = True
        Me.MTFfrqIntervalBox.BackColor = System.Drawing.SystemColors.Window
        Me.MTFfrqIntervalBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MTFfrqIntervalBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MTFfrqIntervalBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.MTFfrqIntervalBox.Location = New System.Drawing.Point(180, 250)
        Me.MTFfrqIntervalBox.MaxLength = 0
        Me.MTFfrqIntervalBox.Name = "MTFfrqIntervalBox"
        Me.MTFfrqIntervalBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MTFfrqIntervalBox.Size = New System.Drawing.Size(142, 22)
        Me.MTFfrqIntervalBox.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Window
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(180, 225)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(154, 15)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "MTFグラフの周波数間隔"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuClose, Me.MenuInitialize, Me.MenuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(689, 24)
        Me.MenuStrip1.TabIndex = 21
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuClose
        '
        Me.MenuClose.Name = "MenuClose"
        Me.MenuClose.Size = New System.Drawing.Size(58, 20)
        Me.MenuClose.Text = "閉じる"
        '
        'MenuInitialize
        '
        Me.MenuInitialize.Name = "MenuInitialize"
        Me.MenuInitialize.Size = New System.Drawing.Size(66, 20)
        Me.MenuInitialize.Text = "初期化"
        '
        'MenuHelp
        '
        Me.MenuHelp.Name = "MenuHelp"
        Me.MenuHelp.Size = New System.Drawing.Size(56, 20)
        Me.MenuHelp.Text = "ヘルプ"
        '
        'AbeDrawOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(689, 351)
        Me.Controls.Add(Me.MTFfrqIntervalBox)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.MTFfrqMaxBox)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.SPDstepBox)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.SpotScaleBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.COMscaleBox)
        Me.Controls.Add(Me.DISscaleBox)
        Me.Controls.Add(Me.ASTscaleBox)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ExeButton)
        Me.Controls.Add(Me.COLscaleBox)
        Me.Controls.Add(Me.SAscaleBox)
        Me.Controls.Add(Me.gscale6Label)
        Me.Controls.Add(Me.gscale3Label)
        Me.Controls.Add(Me.gscale2Label)
        Me.Controls.Add(Me.MidashiLabel1)
        Me.Controls.Add(Me.gscale4Label)
        Me.Controls.Add(Me.gscale1Label)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(5, 29)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(697, 345)
        Me.Name = "AbeDrawOption"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "性能評価のグラフスケールの設定"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents SpotScaleBox As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents SPDstepBox As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents MTFfrqMaxBox As System.Windows.Forms.TextBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents MTFfrqIntervalBox As System.Windows.Forms.TextBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents MenuInitialize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MenuClose As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
