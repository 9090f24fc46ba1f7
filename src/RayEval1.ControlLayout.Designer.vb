Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RayEval1))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.FFTgridFrame = New System.Windows.Forms.GroupBox
		Me._OptionButton_4 = New System.Windows.Forms.RadioButton
		Me._OptionButton_3 = New System.Windows.Forms.RadioButton
		Me._OptionButton_2 = New System.Windows.Forms.RadioButton
		Me._OptionButton_1 = New System.Windows.Forms.RadioButton
		Me._OptionButton_0 = New System.Windows.Forms.RadioButton
		Me.Arg1Box = New System.Windows.Forms.TextBox
		Me.Arg2Box = New System.Windows.Forms.TextBox
		Me.DPout = New System.Windows.Forms.PictureBox
		Me.Num3Box = New System.Windows.Forms.TextBox
		Me.Num2Box = New System.Windows.Forms.TextBox
		Me.Arg3Box = New System.Windows.Forms.TextBox
		Me.Parm3Box = New System.Windows.Forms.TextBox
		Me.Parm2Box = New System.Windows.Forms.TextBox
		Me.Parm1Box = New System.Windows.Forms.TextBox
		Me.RayObjZ = New System.Windows.Forms.TextBox
		Me.CloseButton = New System.Windows.Forms.Button
		Me.ExeButton = New System.Windows.Forms.Button
		Me.SPDwaveNbrBox = New System.Windows.Forms.TextBox
		Me.RayObjY = New System.Windows.Forms.TextBox
		Me.RayObjX = New System.Windows.Forms.TextBox
		Me.LabelN3 = New System.Windows.Forms.Label
		Me.LabelN2 = New System.Windows.Forms.Label
		Me.LabelA1 = New System.Windows.Forms.Label
		Me.LabelA2 = New System.Windows.Forms.Label
		Me.LabelA3 = New System.Windows.Forms.Label
		Me.LabelP3 = New System.Windows.Forms.Label
		Me.LabelP2 = New System.Windows.Forms.Label
		Me.LabelP1 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.ObjZLabel = New System.Windows.Forms.Label
		Me.WvNbrLabel = New System.Windows.Forms.Label
		Me.ObjYLabel = New System.Windows.Forms.Label
		Me.ObjXLabel = New System.Windows.Forms.Label
		Me.OptionButton = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.MainMenu1 = New System.Windows.Forms.MenuStrip
		Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem
		Me.Help = New System.Windows.Forms.ToolStripMenuItem
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		Me.RayObjY4 = New System.Windows.Forms.TextBox
		Me.Obj4Label = New System.Windows.Forms.Label
		Me.RayObjY5 = New System.Windows.Forms.TextBox
		Me.Obj5Label = New System.Windows.Forms.Label
		Me.FFTgridFrame.SuspendLayout()
		CType(Me.DPout, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.OptionButton, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.MainMenu1.SuspendLayout()
		Me.SuspendLayout()
		'
		'FFTgridFrame
		'
		Me.FFTgridFrame.BackColor = System.Drawing.SystemColors.Window
		Me.FFTgridFrame.Controls.Add(Me._OptionButton_4)
		Me.FFTgridFrame.Controls.Add(Me._OptionButton_3)
		Me.FFTgridFrame.Controls.Add(Me._OptionButton_2)
		Me.FFTgridFrame.Controls.Add(Me._OptionButton_1)
		Me.FFTgridFrame.Controls.Add(Me._OptionButton_0)
		Me.FFTgridFrame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FFTgridFrame.Location = New System.Drawing.Point(12, 372)
		Me.FFTgridFrame.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.FFTgridFrame.Name = "FFTgridFrame"
		Me.FFTgridFrame.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.FFTgridFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FFTgridFrame.Size = New System.Drawing.Size(362, 59)
		Me.FFTgridFrame.TabIndex = 11
		Me.FFTgridFrame.TabStop = False
		Me.FFTgridFrame.Text = "FFTグリッド"
		Me.FFTgridFrame.Visible = False
		'
		'_OptionButton_4
		'
		Me._OptionButton_4.BackColor = System.Drawing.SystemColors.Window
		Me._OptionButton_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptionButton_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionButton.SetIndex(Me._OptionButton_4, CType(4, Short))
		Me._OptionButton_4.Location = New System.Drawing.Point(281, 24)
		Me._OptionButton_4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._OptionButton_4.Name = "_OptionButton_4"
		Me._OptionButton_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptionButton_4.Size = New System.Drawing.Size(74, 26)
		Me._OptionButton_4.TabIndex = 16
		Me._OptionButton_4.TabStop = True
		Me._OptionButton_4.Text = "256"
		Me._OptionButton_4.UseVisualStyleBackColor = False
		'
		'_OptionButton_3
		'
		Me._OptionButton_3.BackColor = System.Drawing.SystemColors.Window
		Me._OptionButton_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptionButton_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionButton.SetIndex(Me._OptionButton_3, CType(3, Short))
		Me._OptionButton_3.Location = New System.Drawing.Point(206, 24)
		Me._OptionButton_3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._OptionButton_3.Name = "_OptionButton_3"
		Me._OptionButton_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptionButton_3.Size = New System.Drawing.Size(90, 26)
		Me._OptionButton_3.TabIndex = 15
		Me._OptionButton_3.TabStop = True
		Me._OptionButton_3.Text = "128"
		Me._OptionButton_3.UseVisualStyleBackColor = False
		'
		'_OptionButton_2
		'
		Me._OptionButton_2.BackColor = System.Drawing.SystemColors.Window
		Me._OptionButton_2.Checked = True
		Me._OptionButton_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptionButton_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionButton.SetIndex(Me._OptionButton_2, CType(2, Short))
		Me._OptionButton_2.Location = New System.Drawing.Point(142, 24)
		Me._OptionButton_2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._OptionButton_2.Name = "_OptionButton_2"
		Me._OptionButton_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptionButton_2.Size = New System.Drawing.Size(78, 26)
		Me._OptionButton_2.TabIndex = 14
		Me._OptionButton_2.TabStop = True
		Me._OptionButton_2.Text = "64"
		Me._OptionButton_2.UseVisualStyleBackColor = False
		'
		'_OptionButton_1
		'
		Me._OptionButton_1.BackColor = System.Drawing.SystemColors.Window
		Me._OptionButton_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptionButton_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionButton.SetIndex(Me._OptionButton_1, CType(1, Short))
		Me._OptionButton_1.Location = New System.Drawing.Point(76, 25)
		Me._OptionButton_1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._OptionButton_1.Name = "_OptionButton_1"
		Me._OptionButton_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptionButton_1.Size = New System.Drawing.Size(78, 26)
		Me._OptionButton_1.TabIndex = 13
		Me._OptionButton_1.TabStop = True
		Me._OptionButton_1.Text = "32"
		Me._OptionButton_1.UseVisualStyleBackColor = False
		'
		'_OptionButton_0
		'
		Me._OptionButton_0.BackColor = System.Drawing.SystemColors.Window
		Me._OptionButton_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptionButton_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionButton.SetIndex(Me._OptionButton_0, CType(0, Short))
		Me._OptionButton_0.Location = New System.Drawing.Point(12, 24)
		Me._OptionButton_0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._OptionButton_0.Name = "_OptionButton_0"
		Me._OptionButton_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptionButton_0.Size = New System.Drawing.Size(66, 26)
		Me._OptionButton_0.TabIndex = 12
		Me._OptionButton_0.TabStop = True
		Me._OptionButton_0.Text = "16"
		Me._OptionButton_0.UseVisualStyleBackColor = False
		'
		'Arg1Box
		'
		Me.Arg1Box.AcceptsReturn = True
		Me.Arg1Box.BackColor = System.Drawing.SystemColors.Window
		Me.Arg1Box.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Arg1Box.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Arg1Box.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Arg1Box.Location = New System.Drawing.Point(386, 346)
		Me.Arg1Box.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Arg1Box.MaxLength = 0
		Me.Arg1Box.Name = "Arg1Box"
		Me.Arg1Box.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Arg1Box.Size = New System.Drawing.Size(119, 28)
		Me.Arg1Box.TabIndex = 18
		Me.Arg1Box.Text = "Arg1Box"
		Me.Arg1Box.Visible = False
		'
		'Arg2Box
		'
		Me.Arg2Box.AcceptsReturn = True
		Me.Arg2Box.BackColor = System.Drawing.SystemColors.Window
		Me.Arg2Box.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Arg2Box.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Arg2Box.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Arg2Box.Location = New System.Drawing.Point(382, 397)
		Me.Arg2Box.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Arg2Box.MaxLength = 0
		Me.Arg2Box.Name = "Arg2Box"
		Me.Arg2Box.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Arg2Box.Size = New System.Drawing.Size(149, 28)
		Me.Arg2Box.TabIndex = 19
		Me.Arg2Box.Text = "Arg2Box"
		Me.Arg2Box.Visible = False
		'
		'DPout
		'
		Me.DPout.BackColor = System.Drawing.SystemColors.Window
		Me.DPout.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.DPout.Cursor = System.Windows.Forms.Cursors.Default
		Me.DPout.ForeColor = System.Drawing.SystemColors.WindowText
		Me.HelpProvider1.SetHelpKeyword(Me.DPout, "\hlp\MIVIRO.chm")
		Me.HelpProvider1.SetHelpNavigator(Me.DPout, System.Windows.Forms.HelpNavigator.TableOfContents)
		Me.DPout.Location = New System.Drawing.Point(15, 76)
		Me.DPout.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.DPout.Name = "DPout"
		Me.DPout.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpProvider1.SetShowHelp(Me.DPout, True)
		Me.DPout.Size = New System.Drawing.Size(302, 42)
		Me.DPout.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.DPout.TabIndex = 30
		Me.DPout.TabStop = False
		Me.DPout.Visible = False
		'
		'Num3Box
		'
		Me.Num3Box.AcceptsReturn = True
		Me.Num3Box.BackColor = System.Drawing.SystemColors.Window
		Me.Num3Box.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Num3Box.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Num3Box.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Num3Box.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.Num3Box.Location = New System.Drawing.Point(502, 304)
		Me.Num3Box.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Num3Box.MaxLength = 0
		Me.Num3Box.Name = "Num3Box"
		Me.Num3Box.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Num3Box.Size = New System.Drawing.Size(214, 28)
		Me.Num3Box.TabIndex = 10
		Me.Num3Box.Text = "Num3Box"
		Me.Num3Box.Visible = False
		'
		'Num2Box
		'
		Me.Num2Box.AcceptsReturn = True
		Me.Num2Box.BackColor = System.Drawing.SystemColors.Window
		Me.Num2Box.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Num2Box.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Num2Box.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Num2Box.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.Num2Box.Location = New System.Drawing.Point(265, 304)
		Me.Num2Box.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Num2Box.MaxLength = 0
		Me.Num2Box.Name = "Num2Box"
		Me.Num2Box.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Num2Box.Size = New System.Drawing.Size(214, 28)
		Me.Num2Box.TabIndex = 9
		Me.Num2Box.Text = "Num2Box"
		Me.Num2Box.Visible = False
		'
		'Arg3Box
		'
		Me.Arg3Box.AcceptsReturn = True
		Me.Arg3Box.BackColor = System.Drawing.SystemColors.Window
		Me.Arg3Box.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Arg3Box.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Arg3Box.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Arg3Box.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.Arg3Box.Location = New System.Drawing.Point(540, 396)
		Me.Arg3Box.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Arg3Box.MaxLength = 0
		Me.Arg3Box.Name = "Arg3Box"
		Me.Arg3Box.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Arg3Box.Size = New System.Drawing.Size(176, 28)
		Me.Arg3Box.TabIndex = 17
		Me.Arg3Box.Text = "Arg3Box"
		Me.Arg3Box.Visible = False
		'
		'Parm3Box
		'
		Me.Parm3Box.AcceptsReturn = True
		Me.Parm3Box.BackColor = System.Drawing.SystemColors.Window
		Me.Parm3Box.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Parm3Box.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Parm3Box.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Parm3Box.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.Parm3Box.Location = New System.Drawing.Point(502, 232)
		Me.Parm3Box.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Parm3Box.MaxLength = 0
		Me.Parm3Box.Name = "Parm3Box"
		Me.Parm3Box.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Parm3Box.Size = New System.Drawing.Size(214, 28)
		Me.Parm3Box.TabIndex = 7
		Me.Parm3Box.Text = "Parm3Box"
		Me.Parm3Box.Visible = False
		'
		'Parm2Box
		'
		Me.Parm2Box.AcceptsReturn = True
		Me.Parm2Box.BackColor = System.Drawing.SystemColors.Window
		Me.Parm2Box.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Parm2Box.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Parm2Box.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Parm2Box.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.Parm2Box.Location = New System.Drawing.Point(265, 232)
		Me.Parm2Box.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Parm2Box.MaxLength = 0
		Me.Parm2Box.Name = "Parm2Box"
		Me.Parm2Box.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Parm2Box.Size = New System.Drawing.Size(214, 28)
		Me.Parm2Box.TabIndex = 6
		Me.Parm2Box.Text = "Parm2Box"
		Me.Parm2Box.Visible = False
		'
		'Parm1Box
		'
		Me.Parm1Box.AcceptsReturn = True
		Me.Parm1Box.BackColor = System.Drawing.SystemColors.Window
		Me.Parm1Box.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Parm1Box.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Parm1Box.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Parm1Box.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.Parm1Box.Location = New System.Drawing.Point(15, 232)
		Me.Parm1Box.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Parm1Box.MaxLength = 0
		Me.Parm1Box.Name = "Parm1Box"
		Me.Parm1Box.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Parm1Box.Size = New System.Drawing.Size(214, 28)
		Me.Parm1Box.TabIndex = 5
		Me.Parm1Box.Text = "Parm1box"
		'
		'RayObjZ
		'
		Me.RayObjZ.AcceptsReturn = True
		Me.RayObjZ.BackColor = System.Drawing.SystemColors.Window
		Me.RayObjZ.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.RayObjZ.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.RayObjZ.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RayObjZ.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayObjZ.Location = New System.Drawing.Point(296, 160)
		Me.RayObjZ.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.RayObjZ.MaxLength = 0
		Me.RayObjZ.Name = "RayObjZ"
		Me.RayObjZ.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayObjZ.Size = New System.Drawing.Size(136, 28)
		Me.RayObjZ.TabIndex = 2
		Me.RayObjZ.Visible = False
		'
		'CloseButton
		'
		Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
		Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CloseButton.Location = New System.Drawing.Point(400, 451)
		Me.CloseButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.CloseButton.Name = "CloseButton"
		Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CloseButton.Size = New System.Drawing.Size(128, 50)
		Me.CloseButton.TabIndex = 21
		Me.CloseButton.Text = "閉じる"
		Me.CloseButton.UseVisualStyleBackColor = False
		'
		'ExeButton
		'
		Me.ExeButton.BackColor = System.Drawing.SystemColors.Control
		Me.ExeButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.ExeButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ExeButton.Location = New System.Drawing.Point(200, 451)
		Me.ExeButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.ExeButton.Name = "ExeButton"
		Me.ExeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ExeButton.Size = New System.Drawing.Size(140, 50)
		Me.ExeButton.TabIndex = 20
		Me.ExeButton.Text = "実行"
		Me.ExeButton.UseVisualStyleBackColor = False
		'
		'SPDwaveNbrBox
		'
		Me.SPDwaveNbrBox.AcceptsReturn = True
		Me.SPDwaveNbrBox.BackColor = System.Drawing.SystemColors.Window
		Me.SPDwaveNbrBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.SPDwaveNbrBox.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.SPDwaveNbrBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.SPDwaveNbrBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.SPDwaveNbrBox.Location = New System.Drawing.Point(15, 304)
		Me.SPDwaveNbrBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.SPDwaveNbrBox.MaxLength = 0
		Me.SPDwaveNbrBox.Name = "SPDwaveNbrBox"
		Me.SPDwaveNbrBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SPDwaveNbrBox.Size = New System.Drawing.Size(214, 28)
		Me.SPDwaveNbrBox.TabIndex = 8
		Me.SPDwaveNbrBox.Text = "SpdWaveNbrBox"
		'
		'RayObjY
		'
		Me.RayObjY.AcceptsReturn = True
		Me.RayObjY.BackColor = System.Drawing.SystemColors.Window
		Me.RayObjY.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.RayObjY.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.RayObjY.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RayObjY.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayObjY.Location = New System.Drawing.Point(15, 160)
		Me.RayObjY.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.RayObjY.MaxLength = 0
		Me.RayObjY.Name = "RayObjY"
		Me.RayObjY.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayObjY.Size = New System.Drawing.Size(136, 28)
		Me.RayObjY.TabIndex = 0
		Me.RayObjY.Text = "RayObjY" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		'
		'RayObjX
		'
		Me.RayObjX.AcceptsReturn = True
		Me.RayObjX.BackColor = System.Drawing.SystemColors.Window
		Me.RayObjX.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.RayObjX.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.RayObjX.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RayObjX.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayObjX.Location = New System.Drawing.Point(155, 160)
		Me.RayObjX.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.RayObjX.MaxLength = 0
		Me.RayObjX.Name = "RayObjX"
		Me.RayObjX.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayObjX.Size = New System.Drawing.Size(136, 28)
		Me.RayObjX.TabIndex = 1
		Me.RayObjX.Visible = False
		'
		'LabelN3
		'
		Me.LabelN3.BackColor = System.Drawing.SystemColors.Window
		Me.LabelN3.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelN3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelN3.Location = New System.Drawing.Point(502, 280)
		Me.LabelN3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.LabelN3.Name = "LabelN3"
		Me.LabelN3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelN3.Size = New System.Drawing.Size(202, 26)
		Me.LabelN3.TabIndex = 29
		Me.LabelN3.Text = "LabelN3"
		Me.LabelN3.Visible = False
		'
		'LabelN2
		'
		Me.LabelN2.BackColor = System.Drawing.SystemColors.Window
		Me.LabelN2.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelN2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelN2.Location = New System.Drawing.Point(265, 280)
		Me.LabelN2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.LabelN2.Name = "LabelN2"
		Me.LabelN2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelN2.Size = New System.Drawing.Size(215, 26)
		Me.LabelN2.TabIndex = 28
		Me.LabelN2.Text = "LabelN2"
		Me.LabelN2.Visible = False
		'
		'LabelA1
		'
		Me.LabelA1.BackColor = System.Drawing.SystemColors.Window
		Me.LabelA1.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelA1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelA1.Location = New System.Drawing.Point(269, 346)
		Me.LabelA1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.LabelA1.Name = "LabelA1"
		Me.LabelA1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelA1.Size = New System.Drawing.Size(124, 26)
		Me.LabelA1.TabIndex = 31
		Me.LabelA1.Text = "LabelA1"
		Me.LabelA1.Visible = False
		'
		'LabelA2
		'
		Me.LabelA2.AutoSize = True
		Me.LabelA2.BackColor = System.Drawing.SystemColors.Window
		Me.LabelA2.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelA2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelA2.Location = New System.Drawing.Point(382, 376)
		Me.LabelA2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.LabelA2.Name = "LabelA2"
		Me.LabelA2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelA2.Size = New System.Drawing.Size(69, 18)
		Me.LabelA2.TabIndex = 32
		Me.LabelA2.Text = "LabelA2"
		Me.LabelA2.Visible = False
		'
		'LabelA3
		'
		Me.LabelA3.AutoSize = True
		Me.LabelA3.BackColor = System.Drawing.SystemColors.Window
		Me.LabelA3.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelA3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelA3.Location = New System.Drawing.Point(536, 374)
		Me.LabelA3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.LabelA3.Name = "LabelA3"
		Me.LabelA3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelA3.Size = New System.Drawing.Size(69, 18)
		Me.LabelA3.TabIndex = 33
		Me.LabelA3.Text = "LabelA3"
		Me.LabelA3.Visible = False
		'
		'LabelP3
		'
		Me.LabelP3.BackColor = System.Drawing.SystemColors.Window
		Me.LabelP3.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelP3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelP3.Location = New System.Drawing.Point(502, 208)
		Me.LabelP3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.LabelP3.Name = "LabelP3"
		Me.LabelP3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelP3.Size = New System.Drawing.Size(190, 26)
		Me.LabelP3.TabIndex = 27
		Me.LabelP3.Text = "LabelP3"
		Me.LabelP3.Visible = False
		'
		'LabelP2
		'
		Me.LabelP2.BackColor = System.Drawing.SystemColors.Window
		Me.LabelP2.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelP2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelP2.Location = New System.Drawing.Point(265, 208)
		Me.LabelP2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.LabelP2.Name = "LabelP2"
		Me.LabelP2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelP2.Size = New System.Drawing.Size(202, 26)
		Me.LabelP2.TabIndex = 26
		Me.LabelP2.Text = "LabelP2"
		Me.LabelP2.Visible = False
		'
		'LabelP1
		'
		Me.LabelP1.BackColor = System.Drawing.SystemColors.Window
		Me.LabelP1.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelP1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelP1.Location = New System.Drawing.Point(15, 208)
		Me.LabelP1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.LabelP1.Name = "LabelP1"
		Me.LabelP1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelP1.Size = New System.Drawing.Size(202, 26)
		Me.LabelP1.TabIndex = 25
		Me.LabelP1.Text = "LabelP1"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Window
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(40, 52)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(602, 74)
		Me.Label1.TabIndex = 24
		Me.Label1.Text = "Label1"
		'
		'ObjZLabel
		'
		Me.ObjZLabel.AutoSize = True
		Me.ObjZLabel.BackColor = System.Drawing.SystemColors.Window
		Me.ObjZLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ObjZLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ObjZLabel.Location = New System.Drawing.Point(308, 126)
		Me.ObjZLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.ObjZLabel.Name = "ObjZLabel"
		Me.ObjZLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObjZLabel.Size = New System.Drawing.Size(94, 18)
		Me.ObjZLabel.TabIndex = 23
		Me.ObjZLabel.Text = "物点座標 ｚ"
		Me.ObjZLabel.Visible = False
		'
		'WvNbrLabel
		'
		Me.WvNbrLabel.AutoSize = True
		Me.WvNbrLabel.BackColor = System.Drawing.SystemColors.Window
		Me.WvNbrLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.WvNbrLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.WvNbrLabel.Location = New System.Drawing.Point(15, 280)
		Me.WvNbrLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.WvNbrLabel.Name = "WvNbrLabel"
		Me.WvNbrLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.WvNbrLabel.Size = New System.Drawing.Size(80, 18)
		Me.WvNbrLabel.TabIndex = 22
		Me.WvNbrLabel.Text = "波長番号"
		'
		'ObjYLabel
		'
		Me.ObjYLabel.AutoSize = True
		Me.ObjYLabel.BackColor = System.Drawing.SystemColors.Window
		Me.ObjYLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ObjYLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ObjYLabel.Location = New System.Drawing.Point(15, 126)
		Me.ObjYLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.ObjYLabel.Name = "ObjYLabel"
		Me.ObjYLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObjYLabel.Size = New System.Drawing.Size(73, 18)
		Me.ObjYLabel.TabIndex = 21
		Me.ObjYLabel.Text = "Y物体高"
		'
		'ObjXLabel
		'
		Me.ObjXLabel.AutoSize = True
		Me.ObjXLabel.BackColor = System.Drawing.SystemColors.Window
		Me.ObjXLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ObjXLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ObjXLabel.Location = New System.Drawing.Point(159, 126)
		Me.ObjXLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.ObjXLabel.Name = "ObjXLabel"
		Me.ObjXLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObjXLabel.Size = New System.Drawing.Size(94, 18)
		Me.ObjXLabel.TabIndex = 20
		Me.ObjXLabel.Text = "物点座標 ｘ"
		Me.ObjXLabel.Visible = False
		'
		'MainMenu1
		'
		Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuClose, Me.Help})
		Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
		Me.MainMenu1.Name = "MainMenu1"
		Me.MainMenu1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
		Me.MainMenu1.Size = New System.Drawing.Size(759, 33)
		Me.MainMenu1.TabIndex = 34
		'
		'MenuClose
		'
		Me.MenuClose.Name = "MenuClose"
		Me.MenuClose.Size = New System.Drawing.Size(75, 29)
		Me.MenuClose.Text = "閉じる"
		'
		'Help
		'
		Me.Help.Name = "Help"
		Me.Help.Size = New System.Drawing.Size(74, 29)
		Me.Help.Text = "ヘルプ"
		'
		'HelpProvider1
		'
		Me.HelpProvider1.HelpNamespace = "\hlp\MIVIRO.chm"
		'
		'RayObjY4
		'
		Me.RayObjY4.AcceptsReturn = True
		Me.RayObjY4.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.RayObjY4.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayObjY4.Location = New System.Drawing.Point(439, 160)
		Me.RayObjY4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.RayObjY4.MaxLength = 0
		Me.RayObjY4.Name = "RayObjY4"
		Me.RayObjY4.Size = New System.Drawing.Size(136, 28)
		Me.RayObjY4.TabIndex = 3
		Me.RayObjY4.Visible = False
		'
		'Obj4Label
		'
		Me.Obj4Label.AutoSize = True
		Me.Obj4Label.Location = New System.Drawing.Point(439, 126)
		Me.Obj4Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Obj4Label.Name = "Obj4Label"
		Me.Obj4Label.Size = New System.Drawing.Size(82, 18)
		Me.Obj4Label.TabIndex = 36
		Me.Obj4Label.Text = "Y物体高4"
		Me.Obj4Label.Visible = False
		'
		'RayObjY5
		'
		Me.RayObjY5.AcceptsReturn = True
		Me.RayObjY5.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.RayObjY5.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayObjY5.Location = New System.Drawing.Point(579, 160)
		Me.RayObjY5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.RayObjY5.MaxLength = 0
		Me.RayObjY5.Name = "RayObjY5"
		Me.RayObjY5.Size = New System.Drawing.Size(136, 28)
		Me.RayObjY5.TabIndex = 4
		Me.RayObjY5.Visible = False
		'
		'Obj5Label
		'
		Me.Obj5Label.AutoSize = True
		Me.Obj5Label.Location = New System.Drawing.Point(578, 127)
		Me.Obj5Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Obj5Label.Name = "Obj5Label"
		Me.Obj5Label.Size = New System.Drawing.Size(82, 18)
		Me.Obj5Label.TabIndex = 38
		Me.Obj5Label.Text = "Y物体高5"
		Me.Obj5Label.Visible = False
		'
		'RayEval1
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 18.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.ClientSize = New System.Drawing.Size(759, 520)
		Me.Controls.Add(Me.Obj5Label)
		Me.Controls.Add(Me.RayObjY5)
		Me.Controls.Add(Me.Obj4Label)
		Me.Controls.Add(Me.RayObjY4)
		Me.Controls.Add(Me.Arg1Box)
		Me.Controls.Add(Me.FFTgridFrame)
		Me.Controls.Add(Me.DPout)
		Me.Controls.Add(Me.Arg2Box)
		Me.Controls.Add(Me.Num3Box)
		Me.Controls.Add(Me.Num2Box)
		Me.Controls.Add(Me.Arg3Box)
		Me.Controls.Add(Me.Parm3Box)
		Me.Controls.Add(Me.Parm2Box)
		Me.Controls.Add(Me.Parm1Box)
		Me.Controls.Add(Me.RayObjZ)
		Me.Controls.Add(Me.CloseButton)
		Me.Controls.Add(Me.ExeButton)
		Me.Controls.Add(Me.SPDwaveNbrBox)
		Me.Controls.Add(Me.RayObjY)
		Me.Controls.Add(Me.RayObjX)
		Me.Controls.Add(Me.LabelN3)
		Me.Controls.Add(Me.LabelN2)
		Me.Controls.Add(Me.LabelA1)
		Me.Controls.Add(Me.LabelA2)
		Me.Controls.Add(Me.LabelA3)
		Me.Controls.Add(Me.LabelP3)
		Me.Controls.Add(Me.LabelP2)
		Me.Controls.Add(Me.LabelP1)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.ObjZLabel)
		Me.Controls.Add(Me.WvNbrLabel)
		Me.Controls.Add(Me.ObjYLabel)
		Me.Controls.Add(Me.ObjXLabel)
		Me.Controls.Add(Me.MainMenu1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.HelpProvider1.SetHelpKeyword(Me, "\hlp\MIVIRO.chm")
		Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(10, 63)
		Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(728, 544)
		Me.Name = "RayEval1"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpProvider1.SetShowHelp(Me, True)
		Me.ShowInTaskbar = False
		Me.Text = "RayEval1"
		Me.FFTgridFrame.ResumeLayout(False)
		CType(Me.DPout, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.OptionButton, System.ComponentModel.ISupportInitialize).EndInit()
		Me.MainMenu1.ResumeLayout(False)
		Me.MainMenu1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
