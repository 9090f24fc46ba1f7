Partial Class LevenMarqOptim
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LevenMarqOptim))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.EscapeDtTBox = New System.Windows.Forms.TextBox
		Me.EscButton = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me._LdrawButton_1 = New System.Windows.Forms.RadioButton
		Me._LDrawButton_0 = New System.Windows.Forms.RadioButton
		Me.IterImproveBox = New System.Windows.Forms.TextBox
		Me.EscapeWsBox = New System.Windows.Forms.TextBox
		Me.EscapeHsBox = New System.Windows.Forms.TextBox
		Me.DampScaleBox = New System.Windows.Forms.TextBox
		Me.DampIniBox = New System.Windows.Forms.TextBox
		Me.DlsIterMax = New System.Windows.Forms.TextBox
		Me.CloseButton = New System.Windows.Forms.Button
		Me.LMexeButton = New System.Windows.Forms.Button
		Me.Label2 = New System.Windows.Forms.Label
		Me.EscapeDtTLabel = New System.Windows.Forms.Label
		Me.EscWscaleLabel = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Line1 = New System.Windows.Forms.Label
		Me.IterImproveLabel = New System.Windows.Forms.Label
		Me.EscapeWsLabel = New System.Windows.Forms.Label
		Me.EscapeHsLabel = New System.Windows.Forms.Label
		Me.DLSlabel = New System.Windows.Forms.Label
		Me.DampScaleLabel = New System.Windows.Forms.Label
		Me.DampIniLabel = New System.Windows.Forms.Label
		Me.Label_msg = New System.Windows.Forms.Label
		Me.Label_iter = New System.Windows.Forms.Label
		Me.RanButton = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(components)
		Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
		Me.MnuClose = New System.Windows.Forms.ToolStripMenuItem()
		Me.MnuReSet = New System.Windows.Forms.ToolStripMenuItem()
		Me.Help = New System.Windows.Forms.ToolStripMenuItem()
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
		Me.EscIterMaxBox = New System.Windows.Forms.TextBox()
		Me.EscIterMaxLabel = New System.Windows.Forms.Label()
		Me.EscHscaleBox = New System.Windows.Forms.TextBox()
		Me.EscHscaleLabel = New System.Windows.Forms.Label()
		Me.EscWscaleBox = New System.Windows.Forms.TextBox()
		Me.MuValBox = New System.Windows.Forms.TextBox()
		Me.MuvalLabel = New System.Windows.Forms.Label()
		Me.Frame1.SuspendLayout()
		CType(Me.RanButton, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.MainMenu1.SuspendLayout()
		Me.SuspendLayout()
		'
		'EscapeDtTBox
		'
		Me.EscapeDtTBox.AcceptsReturn = True
		Me.EscapeDtTBox.BackColor = System.Drawing.SystemColors.Window
		Me.EscapeDtTBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.EscapeDtTBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.EscapeDtTBox.Location = New System.Drawing.Point(484, 431)
		Me.EscapeDtTBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.EscapeDtTBox.MaxLength = 0
		Me.EscapeDtTBox.Name = "EscapeDtTBox"
		Me.EscapeDtTBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EscapeDtTBox.Size = New System.Drawing.Size(162, 25)
		Me.EscapeDtTBox.TabIndex = 10
		Me.EscapeDtTBox.Text = "0.1"
		'
		'EscButton
		'
		Me.EscButton.BackColor = System.Drawing.SystemColors.Control
		Me.EscButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.EscButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.EscButton.Location = New System.Drawing.Point(75, 552)
		Me.EscButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.EscButton.Name = "EscButton"
		Me.EscButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EscButton.Size = New System.Drawing.Size(128, 38)
		Me.EscButton.TabIndex = 12
		Me.EscButton.Text = "中止"
		Me.EscButton.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Window
		Me.Frame1.Controls.Add(Me._LdrawButton_1)
		Me.Frame1.Controls.Add(Me._LDrawButton_0)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(381, 460)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(190, 41)
		Me.Frame1.TabIndex = 18
		Me.Frame1.TabStop = False
		'
		'_LdrawButton_1
		'
		Me._LdrawButton_1.BackColor = System.Drawing.SystemColors.Window
		Me._LdrawButton_1.Checked = True
		Me._LdrawButton_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._LdrawButton_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RanButton.SetIndex(Me._LdrawButton_1, CType(1, Short))
		Me._LdrawButton_1.Location = New System.Drawing.Point(100, 12)
		Me._LdrawButton_1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._LdrawButton_1.Name = "_LdrawButton_1"
		Me._LdrawButton_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LdrawButton_1.Size = New System.Drawing.Size(78, 26)
		Me._LdrawButton_1.TabIndex = 12
		Me._LdrawButton_1.TabStop = True
		Me._LdrawButton_1.Text = "OFF"
		Me._LdrawButton_1.UseVisualStyleBackColor = False
		Me._LdrawButton_1.Visible = False
		'
		'_LDrawButton_0
		'
		Me._LDrawButton_0.BackColor = System.Drawing.SystemColors.Window
		Me._LDrawButton_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._LDrawButton_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RanButton.SetIndex(Me._LDrawButton_0, CType(0, Short))
		Me._LDrawButton_0.Location = New System.Drawing.Point(12, 12)
		Me._LDrawButton_0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._LDrawButton_0.Name = "_LDrawButton_0"
		Me._LDrawButton_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LDrawButton_0.Size = New System.Drawing.Size(90, 26)
		Me._LDrawButton_0.TabIndex = 11
		Me._LDrawButton_0.Text = "ON"
		Me._LDrawButton_0.UseVisualStyleBackColor = False
		Me._LDrawButton_0.Visible = False
		'
		'IterImproveBox
		'
		Me.IterImproveBox.AcceptsReturn = True
		Me.IterImproveBox.BackColor = System.Drawing.SystemColors.Window
		Me.IterImproveBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.IterImproveBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.IterImproveBox.Location = New System.Drawing.Point(484, 191)
		Me.IterImproveBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.IterImproveBox.MaxLength = 0
		Me.IterImproveBox.Name = "IterImproveBox"
		Me.IterImproveBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.IterImproveBox.Size = New System.Drawing.Size(162, 25)
		Me.IterImproveBox.TabIndex = 4
		Me.IterImproveBox.Text = "0.01"
		'
		'EscapeWsBox
		'
		Me.EscapeWsBox.AcceptsReturn = True
		Me.EscapeWsBox.BackColor = System.Drawing.SystemColors.Window
		Me.EscapeWsBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.EscapeWsBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.EscapeWsBox.Location = New System.Drawing.Point(486, 373)
		Me.EscapeWsBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.EscapeWsBox.MaxLength = 0
		Me.EscapeWsBox.Name = "EscapeWsBox"
		Me.EscapeWsBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EscapeWsBox.Size = New System.Drawing.Size(162, 25)
		Me.EscapeWsBox.TabIndex = 8
		Me.EscapeWsBox.Text = "0.01"
		'
		'EscapeHsBox
		'
		Me.EscapeHsBox.AcceptsReturn = True
		Me.EscapeHsBox.BackColor = System.Drawing.SystemColors.Window
		Me.EscapeHsBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.EscapeHsBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.EscapeHsBox.Location = New System.Drawing.Point(486, 314)
		Me.EscapeHsBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.EscapeHsBox.MaxLength = 0
		Me.EscapeHsBox.Name = "EscapeHsBox"
		Me.EscapeHsBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EscapeHsBox.Size = New System.Drawing.Size(162, 25)
		Me.EscapeHsBox.TabIndex = 6
		Me.EscapeHsBox.Text = "0.1"
		'
		'DampScaleBox
		'
		Me.DampScaleBox.AcceptsReturn = True
		Me.DampScaleBox.BackColor = System.Drawing.SystemColors.Window
		Me.DampScaleBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DampScaleBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DampScaleBox.Location = New System.Drawing.Point(484, 126)
		Me.DampScaleBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.DampScaleBox.MaxLength = 0
		Me.DampScaleBox.Name = "DampScaleBox"
		Me.DampScaleBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DampScaleBox.Size = New System.Drawing.Size(162, 25)
		Me.DampScaleBox.TabIndex = 2
		Me.DampScaleBox.Text = "0.01"
		'
		'DampIniBox
		'
		Me.DampIniBox.AcceptsReturn = True
		Me.DampIniBox.BackColor = System.Drawing.SystemColors.Window
		Me.DampIniBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DampIniBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DampIniBox.Location = New System.Drawing.Point(484, 97)
		Me.DampIniBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.DampIniBox.MaxLength = 0
		Me.DampIniBox.Name = "DampIniBox"
		Me.DampIniBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DampIniBox.Size = New System.Drawing.Size(162, 25)
		Me.DampIniBox.TabIndex = 1
		Me.DampIniBox.Text = "0.5"
		'
		'DlsIterMax
		'
		Me.DlsIterMax.AcceptsReturn = True
		Me.DlsIterMax.BackColor = System.Drawing.SystemColors.Window
		Me.DlsIterMax.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DlsIterMax.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DlsIterMax.Location = New System.Drawing.Point(484, 68)
		Me.DlsIterMax.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.DlsIterMax.MaxLength = 0
		Me.DlsIterMax.Name = "DlsIterMax"
		Me.DlsIterMax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DlsIterMax.Size = New System.Drawing.Size(139, 25)
		Me.DlsIterMax.TabIndex = 0
		Me.DlsIterMax.Text = "1000"
		'
		'CloseButton
		'
		Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
		Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CloseButton.Location = New System.Drawing.Point(250, 552)
		Me.CloseButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.CloseButton.Name = "CloseButton"
		Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CloseButton.Size = New System.Drawing.Size(152, 38)
		Me.CloseButton.TabIndex = 13
		Me.CloseButton.Text = "閉じる"
		Me.CloseButton.UseVisualStyleBackColor = False
		'
		'LMexeButton
		'
		Me.LMexeButton.BackColor = System.Drawing.SystemColors.Control
		Me.LMexeButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.LMexeButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LMexeButton.Location = New System.Drawing.Point(62, 552)
		Me.LMexeButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.LMexeButton.Name = "LMexeButton"
		Me.LMexeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LMexeButton.Size = New System.Drawing.Size(152, 38)
		Me.LMexeButton.TabIndex = 11
		Me.LMexeButton.Text = "実 行"
		Me.LMexeButton.UseVisualStyleBackColor = False
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Window
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(12, 258)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(267, 18)
		Me.Label2.TabIndex = 25
		Me.Label2.Text = "以下、GE最適化法の制御パラメータ"
		'
		'EscapeDtTLabel
		'
		Me.EscapeDtTLabel.AutoSize = True
		Me.EscapeDtTLabel.BackColor = System.Drawing.SystemColors.Window
		Me.EscapeDtTLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.EscapeDtTLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.EscapeDtTLabel.Location = New System.Drawing.Point(12, 431)
		Me.EscapeDtTLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.EscapeDtTLabel.Name = "EscapeDtTLabel"
		Me.EscapeDtTLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EscapeDtTLabel.Size = New System.Drawing.Size(256, 18)
		Me.EscapeDtTLabel.TabIndex = 24
		Me.EscapeDtTLabel.Text = "エスケープ成功判定の解距離閾値"
		'
		'EscWscaleLabel
		'
		Me.EscWscaleLabel.AutoSize = True
		Me.EscWscaleLabel.BackColor = System.Drawing.SystemColors.Window
		Me.EscWscaleLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.EscWscaleLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.EscWscaleLabel.Location = New System.Drawing.Point(12, 402)
		Me.EscWscaleLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.EscWscaleLabel.Name = "EscWscaleLabel"
		Me.EscWscaleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EscWscaleLabel.Size = New System.Drawing.Size(298, 18)
		Me.EscWscaleLabel.TabIndex = 23
		Me.EscWscaleLabel.Text = "エスケープ関数の幅Ｗのスケーリング乗数"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Window
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(19, 474)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(220, 18)
		Me.Label1.TabIndex = 19
		Me.Label1.Text = "エスケープ過程の光路図表示"
		Me.Label1.Visible = False
		'
		'Line1
		'
		Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line1.Location = New System.Drawing.Point(15, 247)
		Me.Line1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Line1.Name = "Line1"
		Me.Line1.Size = New System.Drawing.Size(618, 1)
		Me.Line1.TabIndex = 26
		Me.Line1.Visible = False
		'
		'IterImproveLabel
		'
		Me.IterImproveLabel.AutoSize = True
		Me.IterImproveLabel.BackColor = System.Drawing.SystemColors.Window
		Me.IterImproveLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.IterImproveLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.IterImproveLabel.Location = New System.Drawing.Point(11, 199)
		Me.IterImproveLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.IterImproveLabel.Name = "IterImproveLabel"
		Me.IterImproveLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.IterImproveLabel.Size = New System.Drawing.Size(235, 18)
		Me.IterImproveLabel.TabIndex = 17
		Me.IterImproveLabel.Text = "逐次近似継続に必要な改善率"
		'
		'EscapeWsLabel
		'
		Me.EscapeWsLabel.AutoSize = True
		Me.EscapeWsLabel.BackColor = System.Drawing.SystemColors.Window
		Me.EscapeWsLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.EscapeWsLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.EscapeWsLabel.Location = New System.Drawing.Point(12, 374)
		Me.EscapeWsLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.EscapeWsLabel.Name = "EscapeWsLabel"
		Me.EscapeWsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EscapeWsLabel.Size = New System.Drawing.Size(235, 18)
		Me.EscapeWsLabel.TabIndex = 16
		Me.EscapeWsLabel.Text = "エスケープ関数の幅Ｗの初期値"
		'
		'EscapeHsLabel
		'
		Me.EscapeHsLabel.AutoSize = True
		Me.EscapeHsLabel.BackColor = System.Drawing.SystemColors.Window
		Me.EscapeHsLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.EscapeHsLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.EscapeHsLabel.Location = New System.Drawing.Point(12, 317)
		Me.EscapeHsLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.EscapeHsLabel.Name = "EscapeHsLabel"
		Me.EscapeHsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EscapeHsLabel.Size = New System.Drawing.Size(243, 18)
		Me.EscapeHsLabel.TabIndex = 15
		Me.EscapeHsLabel.Text = "エスケープ関数の高さＨの初期値"
		'
		'DLSlabel
		'
		Me.DLSlabel.BackColor = System.Drawing.SystemColors.Window
		Me.DLSlabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.DLSlabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DLSlabel.Location = New System.Drawing.Point(12, 46)
		Me.DLSlabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.DLSlabel.Name = "DLSlabel"
		Me.DLSlabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DLSlabel.Size = New System.Drawing.Size(522, 24)
		Me.DLSlabel.TabIndex = 14
		Me.DLSlabel.Text = "以下、DLS最適化法の制御パラメータ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		'
		'DampScaleLabel
		'
		Me.DampScaleLabel.AutoSize = True
		Me.DampScaleLabel.BackColor = System.Drawing.SystemColors.Window
		Me.DampScaleLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.DampScaleLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DampScaleLabel.Location = New System.Drawing.Point(12, 134)
		Me.DampScaleLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.DampScaleLabel.Name = "DampScaleLabel"
		Me.DampScaleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DampScaleLabel.Size = New System.Drawing.Size(223, 18)
		Me.DampScaleLabel.TabIndex = 13
		Me.DampScaleLabel.Text = "減衰ファクタのスケーリング乗数"
		'
		'DampIniLabel
		'
		Me.DampIniLabel.AutoSize = True
		Me.DampIniLabel.BackColor = System.Drawing.SystemColors.Window
		Me.DampIniLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.DampIniLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DampIniLabel.Location = New System.Drawing.Point(12, 106)
		Me.DampIniLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.DampIniLabel.Name = "DampIniLabel"
		Me.DampIniLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DampIniLabel.Size = New System.Drawing.Size(160, 18)
		Me.DampIniLabel.TabIndex = 12
		Me.DampIniLabel.Text = "減衰ファクタの初期値"
		'
		'Label_msg
		'
		Me.Label_msg.BackColor = System.Drawing.SystemColors.Window
		Me.Label_msg.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label_msg.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label_msg.Location = New System.Drawing.Point(19, 608)
		Me.Label_msg.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label_msg.Name = "Label_msg"
		Me.Label_msg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label_msg.Size = New System.Drawing.Size(625, 18)
		Me.Label_msg.TabIndex = 11
		Me.Label_msg.Text = "実行終了しました。探索回数：30"
		'
		'Label_iter
		'
		Me.Label_iter.AutoSize = True
		Me.Label_iter.BackColor = System.Drawing.SystemColors.Window
		Me.Label_iter.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label_iter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label_iter.Location = New System.Drawing.Point(10, 77)
		Me.Label_iter.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label_iter.Name = "Label_iter"
		Me.Label_iter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label_iter.Size = New System.Drawing.Size(293, 18)
		Me.Label_iter.TabIndex = 10
		Me.Label_iter.Text = "最大探索回数（逐次近似の最大回数）"
		'
		'MainMenu1
		'
		Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuClose, Me.MnuReSet, Me.Help})
		Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
		Me.MainMenu1.Name = "MainMenu1"
		Me.MainMenu1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
		Me.MainMenu1.ShowItemToolTips = True
		Me.MainMenu1.Size = New System.Drawing.Size(669, 33)
		Me.MainMenu1.TabIndex = 27
		'
		'MnuClose
		'
		Me.MnuClose.Name = "MnuClose"
		Me.MnuClose.Size = New System.Drawing.Size(75, 29)
		Me.MnuClose.Text = "閉じる"
		'
		'MnuReSet
		'
		Me.MnuReSet.Name = "MnuReSet"
		Me.MnuReSet.Size = New System.Drawing.Size(79, 29)
		Me.MnuReSet.Text = "リセット"
		'
		'Help
		'
		Me.Help.Name = "Help"
		Me.Help.Size = New System.Drawing.Size(74, 29)
		Me.Help.Text = "ヘルプ"
		'
		'EscIterMaxBox
		'
		Me.EscIterMaxBox.AcceptsReturn = True
		Me.EscIterMaxBox.BackColor = System.Drawing.SystemColors.Window
		Me.EscIterMaxBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.EscIterMaxBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.EscIterMaxBox.Location = New System.Drawing.Point(486, 283)
		Me.EscIterMaxBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.EscIterMaxBox.MaxLength = 0
		Me.EscIterMaxBox.Name = "EscIterMaxBox"
		Me.EscIterMaxBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EscIterMaxBox.Size = New System.Drawing.Size(139, 25)
		Me.EscIterMaxBox.TabIndex = 5
		Me.EscIterMaxBox.Text = "1000"
		'
		'EscIterMaxLabel
		'
		Me.EscIterMaxLabel.AutoSize = True
		Me.EscIterMaxLabel.BackColor = System.Drawing.SystemColors.Window
		Me.EscIterMaxLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.EscIterMaxLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.EscIterMaxLabel.Location = New System.Drawing.Point(12, 288)
		Me.EscIterMaxLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.EscIterMaxLabel.Name = "EscIterMaxLabel"
		Me.EscIterMaxLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EscIterMaxLabel.Size = New System.Drawing.Size(202, 18)
		Me.EscIterMaxLabel.TabIndex = 29
		Me.EscIterMaxLabel.Text = "エスケープ試行の最大回数"
		'
		'EscHscaleBox
		'
		Me.EscHscaleBox.AcceptsReturn = True
		Me.EscHscaleBox.BackColor = System.Drawing.SystemColors.Window
		Me.EscHscaleBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.EscHscaleBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.EscHscaleBox.Location = New System.Drawing.Point(486, 343)
		Me.EscHscaleBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.EscHscaleBox.MaxLength = 0
		Me.EscHscaleBox.Name = "EscHscaleBox"
		Me.EscHscaleBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EscHscaleBox.Size = New System.Drawing.Size(162, 25)
		Me.EscHscaleBox.TabIndex = 7
		Me.EscHscaleBox.Text = "2.0"
		'
		'EscHscaleLabel
		'
		Me.EscHscaleLabel.AutoSize = True
		Me.EscHscaleLabel.BackColor = System.Drawing.SystemColors.Window
		Me.EscHscaleLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.EscHscaleLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.EscHscaleLabel.Location = New System.Drawing.Point(12, 346)
		Me.EscHscaleLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.EscHscaleLabel.Name = "EscHscaleLabel"
		Me.EscHscaleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EscHscaleLabel.Size = New System.Drawing.Size(306, 18)
		Me.EscHscaleLabel.TabIndex = 31
		Me.EscHscaleLabel.Text = "エスケープ関数の高さＨのスケーリング乗数"
		'
		'EscWscaleBox
		'
		Me.EscWscaleBox.Location = New System.Drawing.Point(484, 403)
		Me.EscWscaleBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.EscWscaleBox.Name = "EscWscaleBox"
		Me.EscWscaleBox.Size = New System.Drawing.Size(164, 25)
		Me.EscWscaleBox.TabIndex = 9
		Me.EscWscaleBox.Text = "1.3"
		'
		'MuValBox
		'
		Me.MuValBox.AcceptsReturn = True
		Me.MuValBox.BackColor = System.Drawing.SystemColors.Window
		Me.MuValBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.MuValBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.MuValBox.Location = New System.Drawing.Point(484, 157)
		Me.MuValBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.MuValBox.MaxLength = 0
		Me.MuValBox.Name = "MuValBox"
		Me.MuValBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MuValBox.Size = New System.Drawing.Size(162, 25)
		Me.MuValBox.TabIndex = 3
		Me.MuValBox.Text = "1.0"
		'
		'MuvalLabel
		'
		Me.MuvalLabel.AutoSize = True
		Me.MuvalLabel.BackColor = System.Drawing.SystemColors.Window
		Me.MuvalLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.MuvalLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MuvalLabel.Location = New System.Drawing.Point(12, 166)
		Me.MuvalLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.MuvalLabel.Name = "MuvalLabel"
		Me.MuvalLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MuvalLabel.Size = New System.Drawing.Size(180, 18)
		Me.MuvalLabel.TabIndex = 33
		Me.MuvalLabel.Text = "DFスケーリングの制御値"
		'
		'LevenMarqOptim
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 18.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.ClientSize = New System.Drawing.Size(669, 683)
		Me.Controls.Add(Me.MuValBox)
		Me.Controls.Add(Me.MuvalLabel)
		Me.Controls.Add(Me.EscWscaleBox)
		Me.Controls.Add(Me.EscHscaleBox)
		Me.Controls.Add(Me.EscHscaleLabel)
		Me.Controls.Add(Me.EscIterMaxBox)
		Me.Controls.Add(Me.EscIterMaxLabel)
		Me.Controls.Add(Me.EscapeDtTBox)
		Me.Controls.Add(Me.EscButton)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.IterImproveBox)
		Me.Controls.Add(Me.EscapeWsBox)
		Me.Controls.Add(Me.EscapeHsBox)
		Me.Controls.Add(Me.DampScaleBox)
		Me.Controls.Add(Me.DampIniBox)
		Me.Controls.Add(Me.DlsIterMax)
		Me.Controls.Add(Me.CloseButton)
		Me.Controls.Add(Me.LMexeButton)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.EscapeDtTLabel)
		Me.Controls.Add(Me.EscWscaleLabel)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Line1)
		Me.Controls.Add(Me.IterImproveLabel)
		Me.Controls.Add(Me.EscapeWsLabel)
		Me.Controls.Add(Me.EscapeHsLabel)
		Me.Controls.Add(Me.DLSlabel)
		Me.Controls.Add(Me.DampScaleLabel)
		Me.Controls.Add(Me.DampIniLabel)
		Me.Controls.Add(Me.Label_msg)
		Me.Controls.Add(Me.Label_iter)
		Me.Controls.Add(Me.MainMenu1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(10, 63)
		Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(494, 56)
		Me.Name = "LevenMarqOptim"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "DLS自動補正の実行設定"
		Me.Frame1.ResumeLayout(False)
		CType(Me.RanButton, System.ComponentModel.ISupportInitialize).EndInit()
		Me.MainMenu1.ResumeLayout(False)
		Me.MainMenu1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
