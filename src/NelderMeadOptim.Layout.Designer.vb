Partial Class NelderMeadOptim
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NelderMeadOptim))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.N1ScopeBox = New System.Windows.Forms.TextBox
        Me.NVScopeBox = New System.Windows.Forms.TextBox
        Me.EscButton = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me._RanButton_1 = New System.Windows.Forms.RadioButton
        Me._RanButton_0 = New System.Windows.Forms.RadioButton
        Me.ThScopeBox = New System.Windows.Forms.TextBox
        Me.CoefScopeBox = New System.Windows.Forms.TextBox
        Me.ConicScopeBox = New System.Windows.Forms.TextBox
        Me.CvScopeBox = New System.Windows.Forms.TextBox
        Me.VariScopeBox = New System.Windows.Forms.TextBox
        Me.TextBox_Iters = New System.Windows.Forms.TextBox
        Me.CloseButton = New System.Windows.Forms.Button
        Me.NMexeButton = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.N1ScopeLabel = New System.Windows.Forms.Label
        Me.NVScopeLabel = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.Label
        Me.ThScopeLabel = New System.Windows.Forms.Label
        Me.CoefScopeLabel = New System.Windows.Forms.Label
        Me.ConicScopeLabel = New System.Windows.Forms.Label
        Me.ScopeLabel = New System.Windows.Forms.Label
        Me.CvScopeLabel = New System.Windows.Forms.Label
        Me.VariScopeLabel = New System.Windows.Forms.Label
        Me.Label_msg = New System.Windows.Forms.Label
        Me.Label_iter = New System.Windows.Forms.Label
        Me.RanButton = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuClose = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuReSet = New System.Windows.Forms.ToolStripMenuItem
        Me.Help = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.EscHscaleBox = New System.Windows.Forms.TextBox
        Me.EscHscaleLabel = New System.Windows.Forms.Label
        Me.EscIterMaxBox = New System.Windows.Forms.TextBox
        Me.EscIterMaxLabel = New System.Windows.Forms.Label
        Me.EscapeDtTBox = New System.Windows.Forms.TextBox
        Me.EscWscaleBox = New System.Windows.Forms.TextBox
        Me.EscapeWsBox = New System.Windows.Forms.TextBox
        Me.EscapeHsBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.EscapeDtTLabel = New System.Windows.Forms.Label
        Me.EscWscaleLabel = New System.Windows.Forms.Label
        Me.EscapeWsLabel = New System.Windows.Forms.Label
        Me.EscapeHsLabel = New System.Windows.Forms.Label
        Me.Frame1.SuspendLayout()
        CType(Me.RanButton, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'N1ScopeBox
        '
        Me.N1ScopeBox.AcceptsReturn = True
        Me.N1ScopeBox.BackColor = System.Drawing.SystemColors.Window
        Me.N1ScopeBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N1ScopeBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N1ScopeBox.Location = New System.Drawing.Point(462, 256)
        Me.N1ScopeBox.Margin = New System.Windows.Forms.Padding(4)
        Me.N1ScopeBox.MaxLength = 0
        Me.N1ScopeBox.Name = "N1ScopeBox"
        Me.N1ScopeBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N1ScopeBox.Size = New System.Drawing.Size(143, 25)
        Me.N1ScopeBox.TabIndex = 6
        Me.N1ScopeBox.Text = "0.1"
        '
        'NVScopeBox
        '
        Me.NVScopeBox.AcceptsReturn = True
        Me.NVScopeBox.BackColor = System.Drawing.SystemColors.Window
        Me.NVScopeBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NVScopeBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NVScopeBox.Location = New System.Drawing.Point(462, 283)
        Me.NVScopeBox.Margin = New System.Windows.Forms.Padding(4)
        Me.NVScopeBox.MaxLength = 0
        Me.NVScopeBox.Name = "NVScopeBox"
        Me.NVScopeBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NVScopeBox.Size = New System.Drawing.Size(144, 25)
        Me.NVScopeBox.TabIndex = 7
        Me.NVScopeBox.Text = "1.5"
        '
        'EscButton
        '
        Me.EscButton.BackColor = System.Drawing.SystemColors.Control
        Me.EscButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.EscButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EscButton.Location = New System.Drawing.Point(75, 552)
        Me.EscButton.Margin = New System.Windows.Forms.Padding(4)
        Me.EscButton.Name = "EscButton"
        Me.EscButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscButton.Size = New System.Drawing.Size(128, 38)
        Me.EscButton.TabIndex = 20
        Me.EscButton.Text = "中止"
        Me.EscButton.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Window
        Me.Frame1.Controls.Add(Me._RanButton_0)
        Me.Frame1.Controls.Add(Me._RanButton_1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(462, 309)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(4)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(250, 46)
        Me.Frame1.TabIndex = 18
        Me.Frame1.TabStop = False
        '
        '_RanButton_1
        '
        Me._RanButton_1.BackColor = System.Drawing.SystemColors.Window
        Me._RanButton_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._RanButton_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RanButton.SetIndex(Me._RanButton_1, CType(1, Short))
        Me._RanButton_1.Location = New System.Drawing.Point(139, 13)
        Me._RanButton_1.Margin = New System.Windows.Forms.Padding(4)
        Me._RanButton_1.Name = "_RanButton_1"
        Me._RanButton_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._RanButton_1.Size = New System.Drawing.Size(89, 26)
        Me._RanButton_1.TabIndex = 9
        Me._RanButton_1.TabStop = True
        Me._RanButton_1.Text = "OFF"
        Me._RanButton_1.UseVisualStyleBackColor = False
        '
        '_RanButton_0
        '
        Me._RanButton_0.BackColor = System.Drawing.SystemColors.Window
        Me._RanButton_0.Checked = True
        Me._RanButton_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._RanButton_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RanButton.SetIndex(Me._RanButton_0, CType(0, Short))
        Me._RanButton_0.Location = New System.Drawing.Point(19, 13)
        Me._RanButton_0.Margin = New System.Windows.Forms.Padding(4)
        Me._RanButton_0.Name = "_RanButton_0"
        Me._RanButton_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._RanButton_0.Size = New System.Drawing.Size(112, 27)
        Me._RanButton_0.TabIndex = 8
        Me._RanButton_0.TabStop = True
        Me._RanButton_0.Text = "ON"
        Me._RanButton_0.UseVisualStyleBackColor = False
        '
        'ThScopeBox
        '
        Me.ThScopeBox.AcceptsReturn = True
        Me.ThScopeBox.BackColor = System.Drawing.SystemColors.Window
        Me.ThScopeBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ThScopeBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ThScopeBox.Location = New System.Drawing.Point(462, 172)
        Me.ThScopeBox.Margin = New System.Windows.Forms.Padding(4)
        Me.ThScopeBox.MaxLength = 0
        Me.ThScopeBox.Name = "ThScopeBox"
        Me.ThScopeBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ThScopeBox.Size = New System.Drawing.Size(143, 25)
        Me.ThScopeBox.TabIndex = 3
        Me.ThScopeBox.Text = "0.01"
        '
        'CoefScopeBox
        '
        Me.CoefScopeBox.AcceptsReturn = True
        Me.CoefScopeBox.BackColor = System.Drawing.SystemColors.Window
        Me.CoefScopeBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CoefScopeBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CoefScopeBox.Location = New System.Drawing.Point(462, 229)
        Me.CoefScopeBox.Margin = New System.Windows.Forms.Padding(4)
        Me.CoefScopeBox.MaxLength = 0
        Me.CoefScopeBox.Name = "CoefScopeBox"
        Me.CoefScopeBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CoefScopeBox.Size = New System.Drawing.Size(143, 25)
        Me.CoefScopeBox.TabIndex = 5
        Me.CoefScopeBox.Text = "0.01"
        '
        'ConicScopeBox
        '
        Me.ConicScopeBox.AcceptsReturn = True
        Me.ConicScopeBox.BackColor = System.Drawing.SystemColors.Window
        Me.ConicScopeBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ConicScopeBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ConicScopeBox.Location = New System.Drawing.Point(462, 199)
        Me.ConicScopeBox.Margin = New System.Windows.Forms.Padding(4)
        Me.ConicScopeBox.MaxLength = 0
        Me.ConicScopeBox.Name = "ConicScopeBox"
        Me.ConicScopeBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConicScopeBox.Size = New System.Drawing.Size(143, 25)
        Me.ConicScopeBox.TabIndex = 4
        Me.ConicScopeBox.Text = "0.1"
        '
        'CvScopeBox
        '
        Me.CvScopeBox.AcceptsReturn = True
        Me.CvScopeBox.BackColor = System.Drawing.SystemColors.Window
        Me.CvScopeBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CvScopeBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CvScopeBox.Location = New System.Drawing.Point(462, 142)
        Me.CvScopeBox.Margin = New System.Windows.Forms.Padding(4)
        Me.CvScopeBox.MaxLength = 0
        Me.CvScopeBox.Name = "CvScopeBox"
        Me.CvScopeBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CvScopeBox.Size = New System.Drawing.Size(143, 25)
        Me.CvScopeBox.TabIndex = 2
        Me.CvScopeBox.Text = "0.01"
        '
        'VariScopeBox
        '
        Me.VariScopeBox.AcceptsReturn = True
        Me.VariScopeBox.BackColor = System.Drawing.SystemColors.Window
        Me.VariScopeBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VariScopeBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VariScopeBox.Location = New System.Drawing.Point(462, 109)
        Me.VariScopeBox.Margin = New System.Windows.Forms.Padding(4)
        Me.VariScopeBox.MaxLength = 0
        Me.VariScopeBox.Name = "VariScopeBox"
        Me.VariScopeBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VariScopeBox.Size = New System.Drawing.Size(143, 25)
        Me.VariScopeBox.TabIndex = 1
        Me.VariScopeBox.Text = "0.5"
        '
        'TextBox_Iters
        '
        Me.TextBox_Iters.AcceptsReturn = True
        Me.TextBox_Iters.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox_Iters.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox_Iters.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox_Iters.Location = New System.Drawing.Point(361, 40)
        Me.TextBox_Iters.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox_Iters.MaxLength = 0
        Me.TextBox_Iters.Name = "TextBox_Iters"
        Me.TextBox_Iters.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox_Iters.Size = New System.Drawing.Size(139, 25)
        Me.TextBox_Iters.TabIndex = 0
        Me.TextBox_Iters.Text = "1000"
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
        Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Location = New System.Drawing.Point(250, 552)
        Me.CloseButton.Margin = New System.Windows.Forms.Padding(4)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseButton.Size = New System.Drawing.Size(152, 38)
        Me.CloseButton.TabIndex = 17
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'NMexeButton
        '
        Me.NMexeButton.BackColor = System.Drawing.SystemColors.Control
        Me.NMexeButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.NMexeButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NMexeButton.Location = New System.Drawing.Point(62, 552)
        Me.NMexeButton.Margin = New System.Windows.Forms.Padding(4)
        Me.NMexeButton.Name = "NMexeButton"
        Me.NMexeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NMexeButton.Size = New System.Drawing.Size(152, 38)
        Me.NMexeButton.TabIndex = 16
        Me.NMexeButton.Text = "実 行"
        Me.NMexeButton.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(321, 118)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(165, 26)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "（N1,NV以外）"
        '
        'N1ScopeLabel
        '
        Me.N1ScopeLabel.AutoSize = True
        Me.N1ScopeLabel.BackColor = System.Drawing.SystemColors.Window
        Me.N1ScopeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.N1ScopeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.N1ScopeLabel.Location = New System.Drawing.Point(19, 260)
        Me.N1ScopeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.N1ScopeLabel.Name = "N1ScopeLabel"
        Me.N1ScopeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N1ScopeLabel.Size = New System.Drawing.Size(116, 18)
        Me.N1ScopeLabel.TabIndex = 24
        Me.N1ScopeLabel.Text = "N1の±変数域"
        '
        'NVScopeLabel
        '
        Me.NVScopeLabel.AutoSize = True
        Me.NVScopeLabel.BackColor = System.Drawing.SystemColors.Window
        Me.NVScopeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.NVScopeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NVScopeLabel.Location = New System.Drawing.Point(18, 288)
        Me.NVScopeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.NVScopeLabel.Name = "NVScopeLabel"
        Me.NVScopeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NVScopeLabel.Size = New System.Drawing.Size(118, 18)
        Me.NVScopeLabel.TabIndex = 23
        Me.NVScopeLabel.Text = "NVの±変数域"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(18, 317)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(210, 18)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "疑似乱数シード値の初期化"
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(28, 72)
        Me.Line1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(475, 1)
        Me.Line1.TabIndex = 26
        '
        'ThScopeLabel
        '
        Me.ThScopeLabel.AutoSize = True
        Me.ThScopeLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ThScopeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ThScopeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ThScopeLabel.Location = New System.Drawing.Point(15, 180)
        Me.ThScopeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ThScopeLabel.Name = "ThScopeLabel"
        Me.ThScopeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ThScopeLabel.Size = New System.Drawing.Size(211, 18)
        Me.ThScopeLabel.TabIndex = 17
        Me.ThScopeLabel.Text = "現在値が0のTHの±変数域"
        '
        'CoefScopeLabel
        '
        Me.CoefScopeLabel.AutoSize = True
        Me.CoefScopeLabel.BackColor = System.Drawing.SystemColors.Window
        Me.CoefScopeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CoefScopeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CoefScopeLabel.Location = New System.Drawing.Point(15, 233)
        Me.CoefScopeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.CoefScopeLabel.Name = "CoefScopeLabel"
        Me.CoefScopeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CoefScopeLabel.Size = New System.Drawing.Size(278, 18)
        Me.CoefScopeLabel.TabIndex = 16
        Me.CoefScopeLabel.Text = "現在値が0の非球面係数の±変数域"
        '
        'ConicScopeLabel
        '
        Me.ConicScopeLabel.AutoSize = True
        Me.ConicScopeLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ConicScopeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ConicScopeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ConicScopeLabel.Location = New System.Drawing.Point(14, 208)
        Me.ConicScopeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ConicScopeLabel.Name = "ConicScopeLabel"
        Me.ConicScopeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConicScopeLabel.Size = New System.Drawing.Size(212, 18)
        Me.ConicScopeLabel.TabIndex = 15
        Me.ConicScopeLabel.Text = "現在値が0のCCの±変数域"
        '
        'ScopeLabel
        '
        Me.ScopeLabel.AutoSize = True
        Me.ScopeLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ScopeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScopeLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ScopeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ScopeLabel.Location = New System.Drawing.Point(12, 85)
        Me.ScopeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ScopeLabel.Name = "ScopeLabel"
        Me.ScopeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScopeLabel.Size = New System.Drawing.Size(497, 18)
        Me.ScopeLabel.TabIndex = 14
        Me.ScopeLabel.Text = "初期探索点は以下の変数域内で、疑似乱数を使って探索されます。"
        '
        'CvScopeLabel
        '
        Me.CvScopeLabel.AutoSize = True
        Me.CvScopeLabel.BackColor = System.Drawing.SystemColors.Window
        Me.CvScopeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CvScopeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CvScopeLabel.Location = New System.Drawing.Point(12, 150)
        Me.CvScopeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.CvScopeLabel.Name = "CvScopeLabel"
        Me.CvScopeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CvScopeLabel.Size = New System.Drawing.Size(211, 18)
        Me.CvScopeLabel.TabIndex = 13
        Me.CvScopeLabel.Text = "現在値が0のCVの±変数域"
        '
        'VariScopeLabel
        '
        Me.VariScopeLabel.AutoSize = True
        Me.VariScopeLabel.BackColor = System.Drawing.SystemColors.Window
        Me.VariScopeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.VariScopeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VariScopeLabel.Location = New System.Drawing.Point(12, 118)
        Me.VariScopeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.VariScopeLabel.Name = "VariScopeLabel"
        Me.VariScopeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VariScopeLabel.Size = New System.Drawing.Size(290, 18)
        Me.VariScopeLabel.TabIndex = 12
        Me.VariScopeLabel.Text = "現在値が0でない変数の±変数域比率"
        '
        'Label_msg
        '
        Me.Label_msg.AutoSize = True
        Me.Label_msg.BackColor = System.Drawing.SystemColors.Window
        Me.Label_msg.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_msg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_msg.Location = New System.Drawing.Point(19, 607)
        Me.Label_msg.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_msg.Name = "Label_msg"
        Me.Label_msg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_msg.Size = New System.Drawing.Size(245, 18)
        Me.Label_msg.TabIndex = 11
        Me.Label_msg.Text = "実行終了しました。探索回数：30"
        Me.Label_msg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label_iter
        '
        Me.Label_iter.AutoSize = True
        Me.Label_iter.BackColor = System.Drawing.SystemColors.Window
        Me.Label_iter.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_iter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_iter.Location = New System.Drawing.Point(12, 40)
        Me.Label_iter.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_iter.Name = "Label_iter"
        Me.Label_iter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_iter.Size = New System.Drawing.Size(225, 18)
        Me.Label_iter.TabIndex = 10
        Me.Label_iter.Text = "Simplex逐次近似の最大回数"
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuClose, Me.MnuReSet, Me.Help})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MainMenu1.ShowItemToolTips = True
        Me.MainMenu1.Size = New System.Drawing.Size(726, 33)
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
        'EscHscaleBox
        '
        Me.EscHscaleBox.AcceptsReturn = True
        Me.EscHscaleBox.BackColor = System.Drawing.SystemColors.Window
        Me.EscHscaleBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EscHscaleBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EscHscaleBox.Location = New System.Drawing.Point(454, 437)
        Me.EscHscaleBox.Margin = New System.Windows.Forms.Padding(4)
        Me.EscHscaleBox.MaxLength = 0
        Me.EscHscaleBox.Name = "EscHscaleBox"
        Me.EscHscaleBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscHscaleBox.Size = New System.Drawing.Size(162, 25)
        Me.EscHscaleBox.TabIndex = 12
        Me.EscHscaleBox.Text = "2.0"
        '
        'EscHscaleLabel
        '
        Me.EscHscaleLabel.AutoSize = True
        Me.EscHscaleLabel.BackColor = System.Drawing.SystemColors.Window
        Me.EscHscaleLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.EscHscaleLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EscHscaleLabel.Location = New System.Drawing.Point(19, 439)
        Me.EscHscaleLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.EscHscaleLabel.Name = "EscHscaleLabel"
        Me.EscHscaleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscHscaleLabel.Size = New System.Drawing.Size(306, 18)
        Me.EscHscaleLabel.TabIndex = 44
        Me.EscHscaleLabel.Text = "エスケープ関数の高さＨのスケーリング乗数"
        '
        'EscIterMaxBox
        '
        Me.EscIterMaxBox.AcceptsReturn = True
        Me.EscIterMaxBox.BackColor = System.Drawing.SystemColors.Window
        Me.EscIterMaxBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EscIterMaxBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EscIterMaxBox.Location = New System.Drawing.Point(454, 379)
        Me.EscIterMaxBox.Margin = New System.Windows.Forms.Padding(4)
        Me.EscIterMaxBox.MaxLength = 0
        Me.EscIterMaxBox.Name = "EscIterMaxBox"
        Me.EscIterMaxBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscIterMaxBox.Size = New System.Drawing.Size(139, 25)
        Me.EscIterMaxBox.TabIndex = 10
        Me.EscIterMaxBox.Text = "1000"
        '
        'EscIterMaxLabel
        '
        Me.EscIterMaxLabel.AutoSize = True
        Me.EscIterMaxLabel.BackColor = System.Drawing.SystemColors.Window
        Me.EscIterMaxLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.EscIterMaxLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EscIterMaxLabel.Location = New System.Drawing.Point(19, 384)
        Me.EscIterMaxLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.EscIterMaxLabel.Name = "EscIterMaxLabel"
        Me.EscIterMaxLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscIterMaxLabel.Size = New System.Drawing.Size(202, 18)
        Me.EscIterMaxLabel.TabIndex = 43
        Me.EscIterMaxLabel.Text = "エスケープ試行の最大回数"
        '
        'EscapeDtTBox
        '
        Me.EscapeDtTBox.AcceptsReturn = True
        Me.EscapeDtTBox.BackColor = System.Drawing.SystemColors.Window
        Me.EscapeDtTBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EscapeDtTBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EscapeDtTBox.Location = New System.Drawing.Point(454, 518)
        Me.EscapeDtTBox.Margin = New System.Windows.Forms.Padding(4)
        Me.EscapeDtTBox.MaxLength = 0
        Me.EscapeDtTBox.Name = "EscapeDtTBox"
        Me.EscapeDtTBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscapeDtTBox.Size = New System.Drawing.Size(162, 25)
        Me.EscapeDtTBox.TabIndex = 15
        Me.EscapeDtTBox.Text = "0.1"
        '
        'EscWscaleBox
        '
        Me.EscWscaleBox.AcceptsReturn = True
        Me.EscWscaleBox.BackColor = System.Drawing.SystemColors.Window
        Me.EscWscaleBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EscWscaleBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EscWscaleBox.Location = New System.Drawing.Point(454, 488)
        Me.EscWscaleBox.Margin = New System.Windows.Forms.Padding(4)
        Me.EscWscaleBox.MaxLength = 0
        Me.EscWscaleBox.Name = "EscWscaleBox"
        Me.EscWscaleBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscWscaleBox.Size = New System.Drawing.Size(162, 25)
        Me.EscWscaleBox.TabIndex = 14
        Me.EscWscaleBox.Text = "1.3"
        '
        'EscapeWsBox
        '
        Me.EscapeWsBox.AcceptsReturn = True
        Me.EscapeWsBox.BackColor = System.Drawing.SystemColors.Window
        Me.EscapeWsBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EscapeWsBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EscapeWsBox.Location = New System.Drawing.Point(454, 463)
        Me.EscapeWsBox.Margin = New System.Windows.Forms.Padding(4)
        Me.EscapeWsBox.MaxLength = 0
        Me.EscapeWsBox.Name = "EscapeWsBox"
        Me.EscapeWsBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscapeWsBox.Size = New System.Drawing.Size(162, 25)
        Me.EscapeWsBox.TabIndex = 13
        Me.EscapeWsBox.Text = "0.01"
        '
        'EscapeHsBox
        '
        Me.EscapeHsBox.AcceptsReturn = True
        Me.EscapeHsBox.BackColor = System.Drawing.SystemColors.Window
        Me.EscapeHsBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EscapeHsBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EscapeHsBox.Location = New System.Drawing.Point(454, 408)
        Me.EscapeHsBox.Margin = New System.Windows.Forms.Padding(4)
        Me.EscapeHsBox.MaxLength = 0
        Me.EscapeHsBox.Name = "EscapeHsBox"
        Me.EscapeHsBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscapeHsBox.Size = New System.Drawing.Size(162, 25)
        Me.EscapeHsBox.TabIndex = 11
        Me.EscapeHsBox.Text = "0.1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(19, 350)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(267, 18)
        Me.Label3.TabIndex = 42
        Me.Label3.Text = "以下、GE最適化法の制御パラメータ"
        '
        'EscapeDtTLabel
        '
        Me.EscapeDtTLabel.AutoSize = True
        Me.EscapeDtTLabel.BackColor = System.Drawing.SystemColors.Window
        Me.EscapeDtTLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.EscapeDtTLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EscapeDtTLabel.Location = New System.Drawing.Point(19, 518)
        Me.EscapeDtTLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.EscapeDtTLabel.Name = "EscapeDtTLabel"
        Me.EscapeDtTLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscapeDtTLabel.Size = New System.Drawing.Size(256, 18)
        Me.EscapeDtTLabel.TabIndex = 41
        Me.EscapeDtTLabel.Text = "エスケープ成功判定の解距離閾値"
        '
        'EscWscaleLabel
        '
        Me.EscWscaleLabel.AutoSize = True
        Me.EscWscaleLabel.BackColor = System.Drawing.SystemColors.Window
        Me.EscWscaleLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.EscWscaleLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EscWscaleLabel.Location = New System.Drawing.Point(19, 492)
        Me.EscWscaleLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.EscWscaleLabel.Name = "EscWscaleLabel"
        Me.EscWscaleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscWscaleLabel.Size = New System.Drawing.Size(298, 18)
        Me.EscWscaleLabel.TabIndex = 40
        Me.EscWscaleLabel.Text = "エスケープ関数の幅Ｗのスケーリング乗数"
        '
        'EscapeWsLabel
        '
        Me.EscapeWsLabel.AutoSize = True
        Me.EscapeWsLabel.BackColor = System.Drawing.SystemColors.Window
        Me.EscapeWsLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.EscapeWsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EscapeWsLabel.Location = New System.Drawing.Point(19, 463)
        Me.EscapeWsLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.EscapeWsLabel.Name = "EscapeWsLabel"
        Me.EscapeWsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscapeWsLabel.Size = New System.Drawing.Size(235, 18)
        Me.EscapeWsLabel.TabIndex = 39
        Me.EscapeWsLabel.Text = "エスケープ関数の幅Ｗの初期値"
        '
        'EscapeHsLabel
        '
        Me.EscapeHsLabel.AutoSize = True
        Me.EscapeHsLabel.BackColor = System.Drawing.SystemColors.Window
        Me.EscapeHsLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.EscapeHsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EscapeHsLabel.Location = New System.Drawing.Point(19, 410)
        Me.EscapeHsLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.EscapeHsLabel.Name = "EscapeHsLabel"
        Me.EscapeHsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscapeHsLabel.Size = New System.Drawing.Size(243, 18)
        Me.EscapeHsLabel.TabIndex = 38
        Me.EscapeHsLabel.Text = "エスケープ関数の高さＨの初期値"
        '
        'NelderMeadOptim
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(726, 655)
        Me.Controls.Add(Me.EscHscaleBox)
        Me.Controls.Add(Me.EscHscaleLabel)
        Me.Controls.Add(Me.EscIterMaxBox)
        Me.Controls.Add(Me.EscIterMaxLabel)
        Me.Controls.Add(Me.EscapeDtTBox)
        Me.Controls.Add(Me.EscWscaleBox)
        Me.Controls.Add(Me.EscapeWsBox)
        Me.Controls.Add(Me.EscapeHsBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.EscapeDtTLabel)
        Me.Controls.Add(Me.EscWscaleLabel)
        Me.Controls.Add(Me.EscapeWsLabel)
        Me.Controls.Add(Me.EscapeHsLabel)
        Me.Controls.Add(Me.N1ScopeBox)
        Me.Controls.Add(Me.NVScopeBox)
        Me.Controls.Add(Me.EscButton)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.ThScopeBox)
        Me.Controls.Add(Me.CoefScopeBox)
        Me.Controls.Add(Me.ConicScopeBox)
        Me.Controls.Add(Me.CvScopeBox)
        Me.Controls.Add(Me.VariScopeBox)
        Me.Controls.Add(Me.TextBox_Iters)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.NMexeButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.N1ScopeLabel)
        Me.Controls.Add(Me.NVScopeLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.ThScopeLabel)
        Me.Controls.Add(Me.CoefScopeLabel)
        Me.Controls.Add(Me.ConicScopeLabel)
        Me.Controls.Add(Me.ScopeLabel)
        Me.Controls.Add(Me.CvScopeLabel)
        Me.Controls.Add(Me.VariScopeLabel)
        Me.Controls.Add(Me.Label_msg)
        Me.Controls.Add(Me.Label_iter)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(10, 63)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(520, 433)
        Me.Name = "NelderMeadOptim"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Simplex自動補正の実行設定"
        Me.Frame1.ResumeLayout(False)
        CType(Me.RanButton, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
