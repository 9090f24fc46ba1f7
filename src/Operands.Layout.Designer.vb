Partial Class Operands
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Operands))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OpeRefXBox = New System.Windows.Forms.TextBox
        Me.OpeTgtModeComboBox = New System.Windows.Forms.ComboBox
        Me.OpeNbrBox = New System.Windows.Forms.TextBox
        Me.OpeObjBox = New System.Windows.Forms.TextBox
        Me.CloseButton = New System.Windows.Forms.Button
        Me.ChangeButton = New System.Windows.Forms.Button
        Me.AddButton = New System.Windows.Forms.Button
        Me.DelButton = New System.Windows.Forms.Button
        Me.OpeWeightBox = New System.Windows.Forms.TextBox
        Me.OpeTargetBox = New System.Windows.Forms.TextBox
        Me.jsOpeBox = New System.Windows.Forms.TextBox
        Me.jeOpeBox = New System.Windows.Forms.TextBox
        Me.OpeRefYBox = New System.Windows.Forms.TextBox
        Me.OpeTypComboBox = New System.Windows.Forms.ComboBox
        Me.LabelX = New System.Windows.Forms.Label
        Me.LabelY = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Line3 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.jeCommentLabel = New System.Windows.Forms.Label
        Me.jsCommentLabel = New System.Windows.Forms.Label
        Me.ObjCommentLabel = New System.Windows.Forms.Label
        Me.WeightComment = New System.Windows.Forms.Label
        Me.WeightLabel = New System.Windows.Forms.Label
        Me.TargetLabel = New System.Windows.Forms.Label
        Me.jsLabel = New System.Windows.Forms.Label
        Me.jeLabel = New System.Windows.Forms.Label
        Me.ObjLabel = New System.Windows.Forms.Label
        Me.RefLabel = New System.Windows.Forms.Label
        Me.TypeLabel = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuClear = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuTemplate = New System.Windows.Forms.ToolStripMenuItem
        Me.Help = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Label2 = New System.Windows.Forms.Label
        Me.OperandMessage = New System.Windows.Forms.Label
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpeRefXBox
        '
        Me.OpeRefXBox.AcceptsReturn = True
        Me.OpeRefXBox.BackColor = System.Drawing.SystemColors.Window
        Me.OpeRefXBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OpeRefXBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OpeRefXBox.Location = New System.Drawing.Point(272, 223)
        Me.OpeRefXBox.MaxLength = 0
        Me.OpeRefXBox.Name = "OpeRefXBox"
        Me.OpeRefXBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OpeRefXBox.Size = New System.Drawing.Size(132, 22)
        Me.OpeRefXBox.TabIndex = 4
        Me.OpeRefXBox.Text = "OpeRefXBox"
        Me.OpeRefXBox.Visible = False
        '
        'OpeTgtModeComboBox
        '
        Me.OpeTgtModeComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.OpeTgtModeComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.OpeTgtModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OpeTgtModeComboBox.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OpeTgtModeComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OpeTgtModeComboBox.Location = New System.Drawing.Point(292, 353)
        Me.OpeTgtModeComboBox.Name = "OpeTgtModeComboBox"
        Me.OpeTgtModeComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OpeTgtModeComboBox.Size = New System.Drawing.Size(132, 24)
        Me.OpeTgtModeComboBox.TabIndex = 8
        '
        'OpeNbrBox
        '
        Me.OpeNbrBox.AcceptsReturn = True
        Me.OpeNbrBox.BackColor = System.Drawing.SystemColors.Window
        Me.OpeNbrBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OpeNbrBox.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OpeNbrBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OpeNbrBox.Location = New System.Drawing.Point(93, 41)
        Me.OpeNbrBox.MaxLength = 0
        Me.OpeNbrBox.Name = "OpeNbrBox"
        Me.OpeNbrBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OpeNbrBox.Size = New System.Drawing.Size(69, 23)
        Me.OpeNbrBox.TabIndex = 0
        Me.OpeNbrBox.Text = "OpeNbrBox"
        '
        'OpeObjBox
        '
        Me.OpeObjBox.AcceptsReturn = True
        Me.OpeObjBox.BackColor = System.Drawing.SystemColors.Window
        Me.OpeObjBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OpeObjBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OpeObjBox.Location = New System.Drawing.Point(203, 164)
        Me.OpeObjBox.MaxLength = 0
        Me.OpeObjBox.Name = "OpeObjBox"
        Me.OpeObjBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OpeObjBox.Size = New System.Drawing.Size(112, 22)
        Me.OpeObjBox.TabIndex = 2
        Me.OpeObjBox.Text = "OpeObjBox"
        Me.OpeObjBox.Visible = False
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
        Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Location = New System.Drawing.Point(329, 448)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseButton.Size = New System.Drawing.Size(72, 32)
        Me.CloseButton.TabIndex = 13
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'ChangeButton
        '
        Me.ChangeButton.BackColor = System.Drawing.SystemColors.Control
        Me.ChangeButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChangeButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChangeButton.Location = New System.Drawing.Point(239, 448)
        Me.ChangeButton.Name = "ChangeButton"
        Me.ChangeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChangeButton.Size = New System.Drawing.Size(72, 32)
        Me.ChangeButton.TabIndex = 12
        Me.ChangeButton.Text = "変更"
        Me.ChangeButton.UseVisualStyleBackColor = False
        '
        'AddButton
        '
        Me.AddButton.BackColor = System.Drawing.SystemColors.Control
        Me.AddButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddButton.Location = New System.Drawing.Point(34, 448)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddButton.Size = New System.Drawing.Size(92, 32)
        Me.AddButton.TabIndex = 10
        Me.AddButton.Text = "追加"
        Me.AddButton.UseVisualStyleBackColor = False
        '
        'DelButton
        '
        Me.DelButton.BackColor = System.Drawing.SystemColors.Control
        Me.DelButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.DelButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DelButton.Location = New System.Drawing.Point(139, 448)
        Me.DelButton.Name = "DelButton"
        Me.DelButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DelButton.Size = New System.Drawing.Size(82, 32)
        Me.DelButton.TabIndex = 11
        Me.DelButton.Text = "削除"
        Me.DelButton.UseVisualStyleBackColor = False
        '
        'OpeWeightBox
        '
        Me.OpeWeightBox.AcceptsReturn = True
        Me.OpeWeightBox.BackColor = System.Drawing.SystemColors.Window
        Me.OpeWeightBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OpeWeightBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OpeWeightBox.Location = New System.Drawing.Point(80, 396)
        Me.OpeWeightBox.MaxLength = 0
        Me.OpeWeightBox.Name = "OpeWeightBox"
        Me.OpeWeightBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OpeWeightBox.Size = New System.Drawing.Size(122, 22)
        Me.OpeWeightBox.TabIndex = 9
        Me.OpeWeightBox.Text = "OpeWeightBox"
        '
        'OpeTargetBox
        '
        Me.OpeTargetBox.AcceptsReturn = True
        Me.OpeTargetBox.BackColor = System.Drawing.SystemColors.Window
        Me.OpeTargetBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OpeTargetBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OpeTargetBox.Location = New System.Drawing.Point(88, 355)
        Me.OpeTargetBox.MaxLength = 0
        Me.OpeTargetBox.Name = "OpeTargetBox"
        Me.OpeTargetBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OpeTargetBox.Size = New System.Drawing.Size(133, 22)
        Me.OpeTargetBox.TabIndex = 7
        Me.OpeTargetBox.Text = "OpeTargetBox"
        '
        'jsOpeBox
        '
        Me.jsOpeBox.AcceptsReturn = True
        Me.jsOpeBox.BackColor = System.Drawing.SystemColors.Window
        Me.jsOpeBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.jsOpeBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.jsOpeBox.Location = New System.Drawing.Point(121, 272)
        Me.jsOpeBox.MaxLength = 0
        Me.jsOpeBox.Name = "jsOpeBox"
        Me.jsOpeBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.jsOpeBox.Size = New System.Drawing.Size(92, 22)
        Me.jsOpeBox.TabIndex = 5
        Me.jsOpeBox.Text = "jsOpeBox"
        Me.jsOpeBox.Visible = False
        '
        'jeOpeBox
        '
        Me.jeOpeBox.AcceptsReturn = True
        Me.jeOpeBox.BackColor = System.Drawing.SystemColors.Window
        Me.jeOpeBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.jeOpeBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.jeOpeBox.Location = New System.Drawing.Point(117, 312)
        Me.jeOpeBox.MaxLength = 0
        Me.jeOpeBox.Name = "jeOpeBox"
        Me.jeOpeBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.jeOpeBox.Size = New System.Drawing.Size(92, 22)
        Me.jeOpeBox.TabIndex = 6
        Me.jeOpeBox.Text = "jeOpeBox"
        Me.jeOpeBox.Visible = False
        '
        'OpeRefYBox
        '
        Me.OpeRefYBox.AcceptsReturn = True
        Me.OpeRefYBox.BackColor = System.Drawing.SystemColors.Window
        Me.OpeRefYBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OpeRefYBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OpeRefYBox.Location = New System.Drawing.Point(120, 223)
        Me.OpeRefYBox.MaxLength = 0
        Me.OpeRefYBox.Name = "OpeRefYBox"
        Me.OpeRefYBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OpeRefYBox.Size = New System.Drawing.Size(136, 22)
        Me.OpeRefYBox.TabIndex = 3
        Me.OpeRefYBox.Text = "OpeRefYBox"
        Me.OpeRefYBox.Visible = False
        '
        'OpeTypComboBox
        '
        Me.OpeTypComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.OpeTypComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.OpeTypComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OpeTypComboBox.DropDownWidth = 500
        Me.OpeTypComboBox.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OpeTypComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OpeTypComboBox.Location = New System.Drawing.Point(16, 125)
        Me.OpeTypComboBox.MaxDropDownItems = 15
        Me.OpeTypComboBox.Name = "OpeTypComboBox"
        Me.OpeTypComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OpeTypComboBox.Size = New System.Drawing.Size(408, 24)
        Me.OpeTypComboBox.TabIndex = 1
        '
        'LabelX
        '
        Me.LabelX.AutoSize = True
        Me.LabelX.BackColor = System.Drawing.SystemColors.Window
        Me.LabelX.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelX.Location = New System.Drawing.Point(262, 202)
        Me.LabelX.Name = "LabelX"
        Me.LabelX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelX.Size = New System.Drawing.Size(16, 15)
        Me.LabelX.TabIndex = 30
        Me.LabelX.Text = "X"
        Me.LabelX.Visible = False
        '
        'LabelY
        '
        Me.LabelY.AutoSize = True
        Me.LabelY.BackColor = System.Drawing.SystemColors.Window
        Me.LabelY.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelY.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelY.Location = New System.Drawing.Point(110, 202)
        Me.LabelY.Name = "LabelY"
        Me.LabelY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelY.Size = New System.Drawing.Size(16, 15)
        Me.LabelY.TabIndex = 29
        Me.LabelY.Text = "Y"
        Me.LabelY.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(238, 355)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(56, 22)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "モード"
        '
        'Line3
        '
        Me.Line3.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line3.Location = New System.Drawing.Point(18, 434)
        Me.Line3.Name = "Line3"
        Me.Line3.Size = New System.Drawing.Size(390, 1)
        Me.Line3.TabIndex = 31
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Window
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(117, 79)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(246, 33)
        Me.Label15.TabIndex = 27
        Me.Label15.Text = "以下、[追加]、[変更]に使われる"
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(344, 79)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(73, 1)
        Me.Line1.TabIndex = 33
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Window
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(171, 42)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(253, 35)
        Me.Label14.TabIndex = 26
        Me.Label14.Text = "[削除] または [変更] に使われる"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.Window
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(0, 45)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(67, 15)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "要素番号"
        '
        'jeCommentLabel
        '
        Me.jeCommentLabel.AutoSize = True
        Me.jeCommentLabel.BackColor = System.Drawing.SystemColors.Window
        Me.jeCommentLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.jeCommentLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.jeCommentLabel.Location = New System.Drawing.Point(217, 315)
        Me.jeCommentLabel.Name = "jeCommentLabel"
        Me.jeCommentLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.jeCommentLabel.Size = New System.Drawing.Size(145, 15)
        Me.jeCommentLabel.TabIndex = 24
        Me.jeCommentLabel.Text = "SYSLEN に対して使用"
        Me.jeCommentLabel.Visible = False
        '
        'jsCommentLabel
        '
        Me.jsCommentLabel.BackColor = System.Drawing.SystemColors.Window
        Me.jsCommentLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.jsCommentLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.jsCommentLabel.Location = New System.Drawing.Point(221, 272)
        Me.jsCommentLabel.Name = "jsCommentLabel"
        Me.jsCommentLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.jsCommentLabel.Size = New System.Drawing.Size(142, 32)
        Me.jsCommentLabel.TabIndex = 23
        Me.jsCommentLabel.Text = "SYSLEN、RAYLEN に 対して使用"
        Me.jsCommentLabel.Visible = False
        '
        'ObjCommentLabel
        '
        Me.ObjCommentLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ObjCommentLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ObjCommentLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjCommentLabel.Location = New System.Drawing.Point(322, 164)
        Me.ObjCommentLabel.Name = "ObjCommentLabel"
        Me.ObjCommentLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjCommentLabel.Size = New System.Drawing.Size(82, 32)
        Me.ObjCommentLabel.TabIndex = 22
        Me.ObjCommentLabel.Text = "RAY･･･要素に対して使用"
        Me.ObjCommentLabel.Visible = False
        '
        'WeightComment
        '
        Me.WeightComment.BackColor = System.Drawing.SystemColors.Window
        Me.WeightComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.WeightComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WeightComment.Location = New System.Drawing.Point(210, 400)
        Me.WeightComment.Name = "WeightComment"
        Me.WeightComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WeightComment.Size = New System.Drawing.Size(52, 22)
        Me.WeightComment.TabIndex = 21
        Me.WeightComment.Text = ">= 0"
        '
        'WeightLabel
        '
        Me.WeightLabel.BackColor = System.Drawing.SystemColors.Window
        Me.WeightLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.WeightLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WeightLabel.Location = New System.Drawing.Point(10, 396)
        Me.WeightLabel.Name = "WeightLabel"
        Me.WeightLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WeightLabel.Size = New System.Drawing.Size(82, 22)
        Me.WeightLabel.TabIndex = 20
        Me.WeightLabel.Text = "要素荷重"
        '
        'TargetLabel
        '
        Me.TargetLabel.BackColor = System.Drawing.SystemColors.Window
        Me.TargetLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TargetLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TargetLabel.Location = New System.Drawing.Point(10, 353)
        Me.TargetLabel.Name = "TargetLabel"
        Me.TargetLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TargetLabel.Size = New System.Drawing.Size(62, 29)
        Me.TargetLabel.TabIndex = 19
        Me.TargetLabel.Text = "目標値"
        '
        'jsLabel
        '
        Me.jsLabel.BackColor = System.Drawing.SystemColors.Window
        Me.jsLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.jsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.jsLabel.Location = New System.Drawing.Point(10, 272)
        Me.jsLabel.Name = "jsLabel"
        Me.jsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.jsLabel.Size = New System.Drawing.Size(102, 22)
        Me.jsLabel.TabIndex = 18
        Me.jsLabel.Text = "開始面番号 i"
        Me.jsLabel.Visible = False
        '
        'jeLabel
        '
        Me.jeLabel.BackColor = System.Drawing.SystemColors.Window
        Me.jeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.jeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.jeLabel.Location = New System.Drawing.Point(10, 312)
        Me.jeLabel.Name = "jeLabel"
        Me.jeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.jeLabel.Size = New System.Drawing.Size(102, 22)
        Me.jeLabel.TabIndex = 17
        Me.jeLabel.Text = "終了面番号 ｊ"
        Me.jeLabel.Visible = False
        '
        'ObjLabel
        '
        Me.ObjLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ObjLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ObjLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjLabel.Location = New System.Drawing.Point(10, 164)
        Me.ObjLabel.Name = "ObjLabel"
        Me.ObjLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjLabel.Size = New System.Drawing.Size(187, 32)
        Me.ObjLabel.TabIndex = 16
        Me.ObjLabel.Text = "物体高比 （視野指定の物体高定義を基準とした比率）"
        Me.ObjLabel.Visible = False
        '
        'RefLabel
        '
        Me.RefLabel.BackColor = System.Drawing.SystemColors.Window
        Me.RefLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.RefLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RefLabel.Location = New System.Drawing.Point(10, 223)
        Me.RefLabel.Name = "RefLabel"
        Me.RefLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RefLabel.Size = New System.Drawing.Size(111, 32)
        Me.RefLabel.TabIndex = 15
        Me.RefLabel.Text = "入射座標（開口半径比率）"
        Me.RefLabel.Visible = False
        '
        'TypeLabel
        '
        Me.TypeLabel.BackColor = System.Drawing.SystemColors.Window
        Me.TypeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TypeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TypeLabel.Location = New System.Drawing.Point(13, 103)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TypeLabel.Size = New System.Drawing.Size(144, 22)
        Me.TypeLabel.TabIndex = 14
        Me.TypeLabel.Text = "要素タイプ"
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuClose, Me.MnuClear, Me.MnuTemplate, Me.Help})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(436, 24)
        Me.MainMenu1.TabIndex = 34
        '
        'MenuClose
        '
        Me.MenuClose.Name = "MenuClose"
        Me.MenuClose.Size = New System.Drawing.Size(58, 20)
        Me.MenuClose.Text = "閉じる"
        '
        'MnuClear
        '
        Me.MnuClear.Name = "MnuClear"
        Me.MnuClear.Size = New System.Drawing.Size(51, 20)
        Me.MnuClear.Text = "クリア"
        '
        'MnuTemplate
        '
        Me.MnuTemplate.Name = "MnuTemplate"
        Me.MnuTemplate.Size = New System.Drawing.Size(88, 20)
        Me.MnuTemplate.Text = "テンプレート"
        '
        'Help
        '
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(56, 20)
        Me.Help.Text = "ヘルプ"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(19, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 1)
        Me.Label2.TabIndex = 35
        '
        'OperandMessage
        '
        Me.OperandMessage.AutoSize = True
        Me.OperandMessage.Location = New System.Drawing.Point(13, 202)
        Me.OperandMessage.MaximumSize = New System.Drawing.Size(400, 0)
        Me.OperandMessage.Name = "OperandMessage"
        Me.OperandMessage.Size = New System.Drawing.Size(115, 15)
        Me.OperandMessage.TabIndex = 36
        Me.OperandMessage.Text = "OperandMessage"
        Me.OperandMessage.Visible = False
        '
        'Operands
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(436, 501)
        Me.Controls.Add(Me.OperandMessage)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.OpeRefXBox)
        Me.Controls.Add(Me.OpeTgtModeComboBox)
        Me.Controls.Add(Me.OpeNbrBox)
        Me.Controls.Add(Me.OpeObjBox)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ChangeButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.DelButton)
        Me.Controls.Add(Me.OpeWeightBox)
        Me.Controls.Add(Me.OpeTargetBox)
        Me.Controls.Add(Me.jsOpeBox)
        Me.Controls.Add(Me.jeOpeBox)
        Me.Controls.Add(Me.OpeRefYBox)
        Me.Controls.Add(Me.OpeTypComboBox)
        Me.Controls.Add(Me.LabelX)
        Me.Controls.Add(Me.LabelY)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Line3)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.jeCommentLabel)
        Me.Controls.Add(Me.jsCommentLabel)
        Me.Controls.Add(Me.ObjCommentLabel)
        Me.Controls.Add(Me.WeightComment)
        Me.Controls.Add(Me.WeightLabel)
        Me.Controls.Add(Me.TargetLabel)
        Me.Controls.Add(Me.jsLabel)
        Me.Controls.Add(Me.jeLabel)
        Me.Controls.Add(Me.ObjLabel)
        Me.Controls.Add(Me.RefLabel)
        Me.Controls.Add(Me.TypeLabel)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(19, 79)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(432, 523)
        Me.Name = "Operands"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "評価関数の構成エディタ"
        Me.TopMost = True
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Label2 As System.Windows.Forms.Label
End Class
