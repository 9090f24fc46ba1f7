<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> Partial Class VigSet
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナが生成したコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form.Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VigSet))
        Me.ObjY5 = New System.Windows.Forms.TextBox
        Me.ObjY4 = New System.Windows.Forms.TextBox
        Me.ObjY3 = New System.Windows.Forms.TextBox
        Me.ObjY1 = New System.Windows.Forms.TextBox
        Me._ObjLabel_4 = New System.Windows.Forms.Label
        Me._ObjLabel_3 = New System.Windows.Forms.Label
        Me._ObjLabel_2 = New System.Windows.Forms.Label
        Me._ObjLabel_1 = New System.Windows.Forms.Label
        Me._ObjLabel_0 = New System.Windows.Forms.Label
        Me.ObjYLabel = New System.Windows.Forms.Label
        Me.MidashiLabel1 = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem
        Me.Help = New System.Windows.Forms.ToolStripMenuItem
        Me.CloseButton = New System.Windows.Forms.Button
        Me.SetteiButton = New System.Windows.Forms.Button
        Me.ObjY2 = New System.Windows.Forms.TextBox
        Me.VigYL5 = New System.Windows.Forms.TextBox
        Me.VigYL4 = New System.Windows.Forms.TextBox
        Me.VigYL3 = New System.Windows.Forms.TextBox
        Me.VigYL2 = New System.Windows.Forms.TextBox
        Me.VigYL1 = New System.Windows.Forms.TextBox
        Me.VigYU5 = New System.Windows.Forms.TextBox
        Me.VigYU4 = New System.Windows.Forms.TextBox
        Me.VigYU3 = New System.Windows.Forms.TextBox
        Me.VigYU2 = New System.Windows.Forms.TextBox
        Me.VigYU1 = New System.Windows.Forms.TextBox
        Me.VigXU5 = New System.Windows.Forms.TextBox
        Me.VigXU4 = New System.Windows.Forms.TextBox
        Me.VigXU3 = New System.Windows.Forms.TextBox
        Me.VigXU2 = New System.Windows.Forms.TextBox
        Me.VigXU1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ObjY5
        '
        Me.ObjY5.AcceptsReturn = True
        Me.ObjY5.BackColor = System.Drawing.SystemColors.Window
        Me.ObjY5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ObjY5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ObjY5.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY5.Location = New System.Drawing.Point(52, 354)
        Me.ObjY5.MaxLength = 0
        Me.ObjY5.Name = "ObjY5"
        Me.ObjY5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjY5.Size = New System.Drawing.Size(93, 22)
        Me.ObjY5.TabIndex = 44
        Me.ObjY5.Text = "ObjY5"
        '
        'ObjY4
        '
        Me.ObjY4.AcceptsReturn = True
        Me.ObjY4.BackColor = System.Drawing.SystemColors.Window
        Me.ObjY4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ObjY4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ObjY4.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY4.Location = New System.Drawing.Point(52, 324)
        Me.ObjY4.MaxLength = 0
        Me.ObjY4.Name = "ObjY4"
        Me.ObjY4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjY4.Size = New System.Drawing.Size(93, 22)
        Me.ObjY4.TabIndex = 43
        Me.ObjY4.Text = "ObjY4"
        '
        'ObjY3
        '
        Me.ObjY3.AcceptsReturn = True
        Me.ObjY3.BackColor = System.Drawing.SystemColors.Window
        Me.ObjY3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ObjY3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ObjY3.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY3.Location = New System.Drawing.Point(52, 294)
        Me.ObjY3.MaxLength = 0
        Me.ObjY3.Name = "ObjY3"
        Me.ObjY3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjY3.Size = New System.Drawing.Size(93, 22)
        Me.ObjY3.TabIndex = 42
        Me.ObjY3.Text = "ObjY3"
        '
        'ObjY1
        '
        Me.ObjY1.AcceptsReturn = True
        Me.ObjY1.BackColor = System.Drawing.SystemColors.Window
        Me.ObjY1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ObjY1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ObjY1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY1.Location = New System.Drawing.Point(52, 234)
        Me.ObjY1.MaxLength = 0
        Me.ObjY1.Name = "ObjY1"
        Me.ObjY1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjY1.Size = New System.Drawing.Size(93, 22)
        Me.ObjY1.TabIndex = 40
        Me.ObjY1.Text = "ObjY1"
        '
        '_ObjLabel_4
        '
        Me._ObjLabel_4.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ObjLabel_4.Location = New System.Drawing.Point(27, 354)
        Me._ObjLabel_4.Name = "_ObjLabel_4"
        Me._ObjLabel_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_4.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_4.TabIndex = 55
        Me._ObjLabel_4.Text = "5"
        '
        '_ObjLabel_3
        '
        Me._ObjLabel_3.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ObjLabel_3.Location = New System.Drawing.Point(27, 324)
        Me._ObjLabel_3.Name = "_ObjLabel_3"
        Me._ObjLabel_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_3.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_3.TabIndex = 54
        Me._ObjLabel_3.Text = "4"
        '
        '_ObjLabel_2
        '
        Me._ObjLabel_2.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ObjLabel_2.Location = New System.Drawing.Point(27, 294)
        Me._ObjLabel_2.Name = "_ObjLabel_2"
        Me._ObjLabel_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_2.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_2.TabIndex = 53
        Me._ObjLabel_2.Text = "3"
        '
        '_ObjLabel_1
        '
        Me._ObjLabel_1.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ObjLabel_1.Location = New System.Drawing.Point(27, 264)
        Me._ObjLabel_1.Name = "_ObjLabel_1"
        Me._ObjLabel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_1.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_1.TabIndex = 52
        Me._ObjLabel_1.Text = "2"
        '
        '_ObjLabel_0
        '
        Me._ObjLabel_0.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ObjLabel_0.Location = New System.Drawing.Point(27, 234)
        Me._ObjLabel_0.Name = "_ObjLabel_0"
        Me._ObjLabel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_0.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_0.TabIndex = 51
        Me._ObjLabel_0.Text = "1"
        '
        'ObjYLabel
        '
        Me.ObjYLabel.AutoSize = True
        Me.ObjYLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ObjYLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ObjYLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjYLabel.Location = New System.Drawing.Point(61, 214)
        Me.ObjYLabel.Name = "ObjYLabel"
        Me.ObjYLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjYLabel.Size = New System.Drawing.Size(61, 15)
        Me.ObjYLabel.TabIndex = 50
        Me.ObjYLabel.Text = "Y物体高"
        '
        'MidashiLabel1
        '
        Me.MidashiLabel1.BackColor = System.Drawing.SystemColors.Window
        Me.MidashiLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.MidashiLabel1.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MidashiLabel1.ForeColor = System.Drawing.Color.Blue
        Me.MidashiLabel1.Location = New System.Drawing.Point(8, 36)
        Me.MidashiLabel1.Name = "MidashiLabel1"
        Me.MidashiLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MidashiLabel1.Size = New System.Drawing.Size(616, 175)
        Me.MidashiLabel1.TabIndex = 62
        Me.MidashiLabel1.Text = resources.GetString("MidashiLabel1.Text")
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuClose, Me.Help})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(636, 24)
        Me.MainMenu1.TabIndex = 63
        '
        'MenuClose
        '
        Me.MenuClose.Name = "MenuClose"
        Me.MenuClose.Size = New System.Drawing.Size(56, 20)
        Me.MenuClose.Text = "閉じる"
        '
        'Help
        '
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(54, 20)
        Me.Help.Text = "ヘルプ"
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
        Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Location = New System.Drawing.Point(303, 388)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseButton.Size = New System.Drawing.Size(102, 42)
        Me.CloseButton.TabIndex = 65
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'SetteiButton
        '
        Me.SetteiButton.BackColor = System.Drawing.SystemColors.Control
        Me.SetteiButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SetteiButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SetteiButton.Location = New System.Drawing.Point(136, 388)
        Me.SetteiButton.Name = "SetteiButton"
        Me.SetteiButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SetteiButton.Size = New System.Drawing.Size(112, 42)
        Me.SetteiButton.TabIndex = 64
        Me.SetteiButton.Text = "設　定"
        Me.SetteiButton.UseVisualStyleBackColor = False
        '
        'ObjY2
        '
        Me.ObjY2.AcceptsReturn = True
        Me.ObjY2.BackColor = System.Drawing.SystemColors.Window
        Me.ObjY2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ObjY2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ObjY2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY2.Location = New System.Drawing.Point(52, 264)
        Me.ObjY2.MaxLength = 0
        Me.ObjY2.Name = "ObjY2"
        Me.ObjY2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjY2.Size = New System.Drawing.Size(93, 22)
        Me.ObjY2.TabIndex = 41
        Me.ObjY2.Text = "ObjY2"
        '
        'VigYL5
        '
        Me.VigYL5.AcceptsReturn = True
        Me.VigYL5.BackColor = System.Drawing.SystemColors.Window
        Me.VigYL5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigYL5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigYL5.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigYL5.Location = New System.Drawing.Point(167, 354)
        Me.VigYL5.MaxLength = 0
        Me.VigYL5.Name = "VigYL5"
        Me.VigYL5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigYL5.Size = New System.Drawing.Size(102, 22)
        Me.VigYL5.TabIndex = 70
        Me.VigYL5.Text = "VigYL5"
        '
        'VigYL4
        '
        Me.VigYL4.AcceptsReturn = True
        Me.VigYL4.BackColor = System.Drawing.SystemColors.Window
        Me.VigYL4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigYL4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigYL4.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigYL4.Location = New System.Drawing.Point(167, 324)
        Me.VigYL4.MaxLength = 0
        Me.VigYL4.Name = "VigYL4"
        Me.VigYL4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigYL4.Size = New System.Drawing.Size(102, 22)
        Me.VigYL4.TabIndex = 69
        Me.VigYL4.Text = "VigYL4"
        '
        'VigYL3
        '
        Me.VigYL3.AcceptsReturn = True
        Me.VigYL3.BackColor = System.Drawing.SystemColors.Window
        Me.VigYL3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigYL3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigYL3.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigYL3.Location = New System.Drawing.Point(167, 294)
        Me.VigYL3.MaxLength = 0
        Me.VigYL3.Name = "VigYL3"
        Me.VigYL3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigYL3.Size = New System.Drawing.Size(102, 22)
        Me.VigYL3.TabIndex = 68
        Me.VigYL3.Text = "VigYL3"
        '
        'VigYL2
        '
        Me.VigYL2.AcceptsReturn = True
        Me.VigYL2.BackColor = System.Drawing.SystemColors.Window
        Me.VigYL2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigYL2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigYL2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigYL2.Location = New System.Drawing.Point(167, 264)
        Me.VigYL2.MaxLength = 0
        Me.VigYL2.Name = "VigYL2"
        Me.VigYL2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigYL2.Size = New System.Drawing.Size(102, 22)
        Me.VigYL2.TabIndex = 67
        Me.VigYL2.Text = "VigYL2"
        '
        'VigYL1
        '
        Me.VigYL1.AcceptsReturn = True
        Me.VigYL1.BackColor = System.Drawing.SystemColors.Window
        Me.VigYL1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigYL1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigYL1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigYL1.Location = New System.Drawing.Point(167, 234)
        Me.VigYL1.MaxLength = 0
        Me.VigYL1.Name = "VigYL1"
        Me.VigYL1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigYL1.Size = New System.Drawing.Size(102, 22)
        Me.VigYL1.TabIndex = 66
        Me.VigYL1.Text = "VigYL1"
        '
        'VigYU5
        '
        Me.VigYU5.AcceptsReturn = True
        Me.VigYU5.BackColor = System.Drawing.SystemColors.Window
        Me.VigYU5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigYU5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigYU5.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigYU5.Location = New System.Drawing.Point(293, 354)
        Me.VigYU5.MaxLength = 0
        Me.VigYU5.Name = "VigYU5"
        Me.VigYU5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigYU5.Size = New System.Drawing.Size(102, 22)
        Me.VigYU5.TabIndex = 75
        Me.VigYU5.Text = "VigYU5"
        '
        'VigYU4
        '
        Me.VigYU4.AcceptsReturn = True
        Me.VigYU4.BackColor = System.Drawing.SystemColors.Window
        Me.VigYU4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigYU4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigYU4.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigYU4.Location = New System.Drawing.Point(293, 324)
        Me.VigYU4.MaxLength = 0
        Me.VigYU4.Name = "VigYU4"
        Me.VigYU4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigYU4.Size = New System.Drawing.Size(102, 22)
        Me.VigYU4.TabIndex = 74
        Me.VigYU4.Text = "VigYU4"
        '
        'VigYU3
        '
        Me.VigYU3.AcceptsReturn = True
        Me.VigYU3.BackColor = System.Drawing.SystemColors.Window
        Me.VigYU3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigYU3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigYU3.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigYU3.Location = New System.Drawing.Point(293, 294)
        Me.VigYU3.MaxLength = 0
        Me.VigYU3.Name = "VigYU3"
        Me.VigYU3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigYU3.Size = New System.Drawing.Size(102, 22)
        Me.VigYU3.TabIndex = 73
        Me.VigYU3.Text = "VigYU3"
        '
        'VigYU2
        '
        Me.VigYU2.AcceptsReturn = True
        Me.VigYU2.BackColor = System.Drawing.SystemColors.Window
        Me.VigYU2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigYU2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigYU2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigYU2.Location = New System.Drawing.Point(293, 264)
        Me.VigYU2.MaxLength = 0
        Me.VigYU2.Name = "VigYU2"
        Me.VigYU2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigYU2.Size = New System.Drawing.Size(102, 22)
        Me.VigYU2.TabIndex = 72
        Me.VigYU2.Text = "VigYU2"
        '
        'VigYU1
        '
        Me.VigYU1.AcceptsReturn = True
        Me.VigYU1.BackColor = System.Drawing.SystemColors.Window
        Me.VigYU1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigYU1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigYU1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigYU1.Location = New System.Drawing.Point(293, 234)
        Me.VigYU1.MaxLength = 0
        Me.VigYU1.Name = "VigYU1"
        Me.VigYU1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigYU1.Size = New System.Drawing.Size(102, 22)
        Me.VigYU1.TabIndex = 71
        Me.VigYU1.Text = "VigYU1"
        '
        'VigXU5
        '
        Me.VigXU5.AcceptsReturn = True
        Me.VigXU5.BackColor = System.Drawing.SystemColors.Window
        Me.VigXU5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigXU5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigXU5.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigXU5.Location = New System.Drawing.Point(421, 351)
        Me.VigXU5.MaxLength = 0
        Me.VigXU5.Name = "VigXU5"
        Me.VigXU5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigXU5.Size = New System.Drawing.Size(102, 22)
        Me.VigXU5.TabIndex = 80
        Me.VigXU5.Text = "VigXU5"
        '
        'VigXU4
        '
        Me.VigXU4.AcceptsReturn = True
        Me.VigXU4.BackColor = System.Drawing.SystemColors.Window
        Me.VigXU4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigXU4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigXU4.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigXU4.Location = New System.Drawing.Point(421, 321)
        Me.VigXU4.MaxLength = 0
        Me.VigXU4.Name = "VigXU4"
        Me.VigXU4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigXU4.Size = New System.Drawing.Size(102, 22)
        Me.VigXU4.TabIndex = 79
        Me.VigXU4.Text = "VigXU4"
        '
        'VigXU3
        '
        Me.VigXU3.AcceptsReturn = True
        Me.VigXU3.BackColor = System.Drawing.SystemColors.Window
        Me.VigXU3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigXU3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigXU3.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigXU3.Location = New System.Drawing.Point(421, 291)
        Me.VigXU3.MaxLength = 0
        Me.VigXU3.Name = "VigXU3"
        Me.VigXU3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigXU3.Size = New System.Drawing.Size(102, 22)
        Me.VigXU3.TabIndex = 78
        Me.VigXU3.Text = "VigXU3"
        '
        'VigXU2
        '
        Me.VigXU2.AcceptsReturn = True
        Me.VigXU2.BackColor = System.Drawing.SystemColors.Window
        Me.VigXU2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigXU2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigXU2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigXU2.Location = New System.Drawing.Point(421, 261)
        Me.VigXU2.MaxLength = 0
        Me.VigXU2.Name = "VigXU2"
        Me.VigXU2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigXU2.Size = New System.Drawing.Size(102, 22)
        Me.VigXU2.TabIndex = 77
        Me.VigXU2.Text = "VigXU2"
        '
        'VigXU1
        '
        Me.VigXU1.AcceptsReturn = True
        Me.VigXU1.BackColor = System.Drawing.SystemColors.Window
        Me.VigXU1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VigXU1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VigXU1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VigXU1.Location = New System.Drawing.Point(421, 231)
        Me.VigXU1.MaxLength = 0
        Me.VigXU1.Name = "VigXU1"
        Me.VigXU1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VigXU1.Size = New System.Drawing.Size(102, 22)
        Me.VigXU1.TabIndex = 76
        Me.VigXU1.Text = "VigXU1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(184, 214)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(54, 15)
        Me.Label1.TabIndex = 81
        Me.Label1.Text = "Y-下限"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(314, 214)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(54, 15)
        Me.Label2.TabIndex = 82
        Me.Label2.Text = "Y-上限"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(435, 211)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(54, 15)
        Me.Label3.TabIndex = 83
        Me.Label3.Text = "X-上限"
        '
        'VigSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(636, 445)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.VigXU5)
        Me.Controls.Add(Me.VigXU4)
        Me.Controls.Add(Me.VigXU3)
        Me.Controls.Add(Me.VigXU2)
        Me.Controls.Add(Me.VigXU1)
        Me.Controls.Add(Me.VigYU5)
        Me.Controls.Add(Me.VigYU4)
        Me.Controls.Add(Me.VigYU3)
        Me.Controls.Add(Me.VigYU2)
        Me.Controls.Add(Me.VigYU1)
        Me.Controls.Add(Me.VigYL5)
        Me.Controls.Add(Me.VigYL4)
        Me.Controls.Add(Me.VigYL3)
        Me.Controls.Add(Me.VigYL2)
        Me.Controls.Add(Me.VigYL1)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.SetteiButton)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.MidashiLabel1)
        Me.Controls.Add(Me.ObjY5)
        Me.Controls.Add(Me.ObjY4)
        Me.Controls.Add(Me.ObjY3)
        Me.Controls.Add(Me.ObjY2)
        Me.Controls.Add(Me.ObjY1)
        Me.Controls.Add(Me._ObjLabel_4)
        Me.Controls.Add(Me._ObjLabel_3)
        Me.Controls.Add(Me._ObjLabel_2)
        Me.Controls.Add(Me._ObjLabel_1)
        Me.Controls.Add(Me._ObjLabel_0)
        Me.Controls.Add(Me.ObjYLabel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "VigSet"
        Me.Text = "ビネッティング"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Public WithEvents ObjY5 As System.Windows.Forms.TextBox
	Public WithEvents ObjY4 As System.Windows.Forms.TextBox
	Public WithEvents ObjY3 As System.Windows.Forms.TextBox
	Public WithEvents ObjY1 As System.Windows.Forms.TextBox
	Public WithEvents _ObjLabel_4 As System.Windows.Forms.Label
	Public WithEvents _ObjLabel_3 As System.Windows.Forms.Label
	Public WithEvents _ObjLabel_2 As System.Windows.Forms.Label
	Public WithEvents _ObjLabel_1 As System.Windows.Forms.Label
	Public WithEvents _ObjLabel_0 As System.Windows.Forms.Label
    Public WithEvents ObjYLabel As System.Windows.Forms.Label
	Public WithEvents MidashiLabel1 As System.Windows.Forms.Label
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	Public WithEvents MenuClose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents CloseButton As System.Windows.Forms.Button
    Public WithEvents SetteiButton As System.Windows.Forms.Button
	Public WithEvents ObjY2 As System.Windows.Forms.TextBox
    Public WithEvents VigYL5 As System.Windows.Forms.TextBox
    Public WithEvents VigYL4 As System.Windows.Forms.TextBox
    Public WithEvents VigYL3 As System.Windows.Forms.TextBox
    Public WithEvents VigYL2 As System.Windows.Forms.TextBox
    Public WithEvents VigYL1 As System.Windows.Forms.TextBox
    Public WithEvents VigYU5 As System.Windows.Forms.TextBox
    Public WithEvents VigYU4 As System.Windows.Forms.TextBox
    Public WithEvents VigYU3 As System.Windows.Forms.TextBox
    Public WithEvents VigYU2 As System.Windows.Forms.TextBox
    Public WithEvents VigYU1 As System.Windows.Forms.TextBox
    Public WithEvents VigXU5 As System.Windows.Forms.TextBox
    Public WithEvents VigXU4 As System.Windows.Forms.TextBox
    Public WithEvents VigXU3 As System.Windows.Forms.TextBox
    Public WithEvents VigXU2 As System.Windows.Forms.TextBox
    Public WithEvents VigXU1 As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
#End Region
End Class
