Partial Class ParaxialSetup
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParaxialSetup))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.P_ExitPupil = New System.Windows.Forms.TextBox
		Me.P_EntPupil = New System.Windows.Forms.TextBox
		Me.ParaCloseButton = New System.Windows.Forms.Button
		Me.ParaSetButton = New System.Windows.Forms.Button
		Me.P_Snp = New System.Windows.Forms.TextBox
		Me.P_Fnp = New System.Windows.Forms.TextBox
		Me.P_Back = New System.Windows.Forms.TextBox
		Me.P_Obj = New System.Windows.Forms.TextBox
		Me.P_SysMag = New System.Windows.Forms.TextBox
		Me.ObjectNA = New System.Windows.Forms.TextBox
		Me.AstopNbr = New System.Windows.Forms.TextBox
		Me.GaussImHeight = New System.Windows.Forms.TextBox
		Me.ObjectHeight = New System.Windows.Forms.TextBox
		Me.SemiFieldAngle = New System.Windows.Forms.TextBox
		Me.WorkFnbr = New System.Windows.Forms.TextBox
		Me.ImageNA = New System.Windows.Forms.TextBox
		Me.EntBeamRad = New System.Windows.Forms.TextBox
		Me.Label13 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Line3 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.MK2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.MK7 = New System.Windows.Forms.Label
		Me.MK6 = New System.Windows.Forms.Label
		Me.MK5 = New System.Windows.Forms.Label
		Me.MK4 = New System.Windows.Forms.Label
		Me.MK3 = New System.Windows.Forms.Label
		Me.Mk1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Line2 = New System.Windows.Forms.Label
		Me.Line1 = New System.Windows.Forms.Label
		Me.GaussImHeightLabel = New System.Windows.Forms.Label
		Me.ObjectHeightLabel = New System.Windows.Forms.Label
		Me.WorkFnbrLabel = New System.Windows.Forms.Label
		Me.ImageNALabel = New System.Windows.Forms.Label
		Me.SemiFieldAngleLabel = New System.Windows.Forms.Label
		Me.EntBeamRadLabel = New System.Windows.Forms.Label
		Me.HelpButton = New System.Windows.Forms.Button
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		Me.SuspendLayout()
		'
		'P_ExitPupil
		'
		Me.P_ExitPupil.AcceptsReturn = True
		Me.P_ExitPupil.BackColor = System.Drawing.SystemColors.Window
		Me.P_ExitPupil.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.P_ExitPupil.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.P_ExitPupil.Enabled = False
		Me.P_ExitPupil.ForeColor = System.Drawing.SystemColors.WindowText
		Me.P_ExitPupil.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.P_ExitPupil.Location = New System.Drawing.Point(630, 420)
		Me.P_ExitPupil.MaxLength = 0
		Me.P_ExitPupil.Name = "P_ExitPupil"
		Me.P_ExitPupil.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.P_ExitPupil.Size = New System.Drawing.Size(182, 22)
		Me.P_ExitPupil.TabIndex = 14
		Me.P_ExitPupil.TabStop = False
		Me.P_ExitPupil.Text = "Text8"
		'
		'P_EntPupil
		'
		Me.P_EntPupil.AcceptsReturn = True
		Me.P_EntPupil.BackColor = System.Drawing.SystemColors.Window
		Me.P_EntPupil.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.P_EntPupil.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.P_EntPupil.Enabled = False
		Me.P_EntPupil.ForeColor = System.Drawing.SystemColors.WindowText
		Me.P_EntPupil.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.P_EntPupil.Location = New System.Drawing.Point(630, 380)
		Me.P_EntPupil.MaxLength = 0
		Me.P_EntPupil.Name = "P_EntPupil"
		Me.P_EntPupil.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.P_EntPupil.Size = New System.Drawing.Size(182, 22)
		Me.P_EntPupil.TabIndex = 13
		Me.P_EntPupil.TabStop = False
		Me.P_EntPupil.Text = "Text7"
		'
		'ParaCloseButton
		'
		Me.ParaCloseButton.BackColor = System.Drawing.SystemColors.Control
		Me.ParaCloseButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.ParaCloseButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ParaCloseButton.Location = New System.Drawing.Point(365, 480)
		Me.ParaCloseButton.Name = "ParaCloseButton"
		Me.ParaCloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ParaCloseButton.Size = New System.Drawing.Size(168, 32)
		Me.ParaCloseButton.TabIndex = 16
		Me.ParaCloseButton.Text = "閉じる（更新しない）"
		Me.ParaCloseButton.UseVisualStyleBackColor = False
		'
		'ParaSetButton
		'
		Me.ParaSetButton.BackColor = System.Drawing.SystemColors.Control
		Me.ParaSetButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.ParaSetButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ParaSetButton.Location = New System.Drawing.Point(201, 480)
		Me.ParaSetButton.Name = "ParaSetButton"
		Me.ParaSetButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ParaSetButton.Size = New System.Drawing.Size(121, 32)
		Me.ParaSetButton.TabIndex = 15
		Me.ParaSetButton.Text = "設定更新"
		Me.ParaSetButton.UseVisualStyleBackColor = False
		'
		'P_Snp
		'
		Me.P_Snp.AcceptsReturn = True
		Me.P_Snp.BackColor = System.Drawing.SystemColors.Window
		Me.P_Snp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.P_Snp.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.P_Snp.Enabled = False
		Me.P_Snp.ForeColor = System.Drawing.SystemColors.WindowText
		Me.P_Snp.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.P_Snp.Location = New System.Drawing.Point(630, 220)
		Me.P_Snp.MaxLength = 0
		Me.P_Snp.Name = "P_Snp"
		Me.P_Snp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.P_Snp.Size = New System.Drawing.Size(182, 22)
		Me.P_Snp.TabIndex = 11
		Me.P_Snp.TabStop = False
		Me.P_Snp.Text = "Text6"
		'
		'P_Fnp
		'
		Me.P_Fnp.AcceptsReturn = True
		Me.P_Fnp.BackColor = System.Drawing.SystemColors.Window
		Me.P_Fnp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.P_Fnp.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.P_Fnp.Enabled = False
		Me.P_Fnp.ForeColor = System.Drawing.SystemColors.WindowText
		Me.P_Fnp.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.P_Fnp.Location = New System.Drawing.Point(630, 180)
		Me.P_Fnp.MaxLength = 0
		Me.P_Fnp.Name = "P_Fnp"
		Me.P_Fnp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.P_Fnp.Size = New System.Drawing.Size(182, 22)
		Me.P_Fnp.TabIndex = 10
		Me.P_Fnp.TabStop = False
		Me.P_Fnp.Text = "Text5"
		'
		'P_Back
		'
		Me.P_Back.AcceptsReturn = True
		Me.P_Back.BackColor = System.Drawing.SystemColors.Window
		Me.P_Back.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.P_Back.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.P_Back.Enabled = False
		Me.P_Back.ForeColor = System.Drawing.SystemColors.WindowText
		Me.P_Back.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.P_Back.Location = New System.Drawing.Point(630, 140)
		Me.P_Back.MaxLength = 0
		Me.P_Back.Name = "P_Back"
		Me.P_Back.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.P_Back.Size = New System.Drawing.Size(182, 22)
		Me.P_Back.TabIndex = 9
		Me.P_Back.TabStop = False
		Me.P_Back.Text = "Text4"
		'
		'P_Obj
		'
		Me.P_Obj.AcceptsReturn = True
		Me.P_Obj.BackColor = System.Drawing.SystemColors.Window
		Me.P_Obj.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.P_Obj.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.P_Obj.Enabled = False
		Me.P_Obj.ForeColor = System.Drawing.SystemColors.WindowText
		Me.P_Obj.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.P_Obj.Location = New System.Drawing.Point(630, 100)
		Me.P_Obj.MaxLength = 0
		Me.P_Obj.Name = "P_Obj"
		Me.P_Obj.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.P_Obj.Size = New System.Drawing.Size(182, 22)
		Me.P_Obj.TabIndex = 8
		Me.P_Obj.TabStop = False
		Me.P_Obj.Text = "Text3"
		'
		'P_SysMag
		'
		Me.P_SysMag.AcceptsReturn = True
		Me.P_SysMag.BackColor = System.Drawing.SystemColors.Window
		Me.P_SysMag.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.P_SysMag.ForeColor = System.Drawing.SystemColors.WindowText
		Me.P_SysMag.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.P_SysMag.Location = New System.Drawing.Point(630, 60)
		Me.P_SysMag.MaxLength = 0
		Me.P_SysMag.Name = "P_SysMag"
		Me.P_SysMag.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.P_SysMag.Size = New System.Drawing.Size(182, 22)
		Me.P_SysMag.TabIndex = 7
		Me.P_SysMag.Text = "Text2"
		'
		'ObjectNA
		'
		Me.ObjectNA.AcceptsReturn = True
		Me.ObjectNA.BackColor = System.Drawing.SystemColors.Window
		Me.ObjectNA.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ObjectNA.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ObjectNA.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ObjectNA.Location = New System.Drawing.Point(230, 100)
		Me.ObjectNA.MaxLength = 0
		Me.ObjectNA.Name = "ObjectNA"
		Me.ObjectNA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObjectNA.Size = New System.Drawing.Size(172, 22)
		Me.ObjectNA.TabIndex = 1
		Me.ObjectNA.Text = "Text1"
		'
		'AstopNbr
		'
		Me.AstopNbr.AcceptsReturn = True
		Me.AstopNbr.BackColor = System.Drawing.SystemColors.Window
		Me.AstopNbr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.AstopNbr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.AstopNbr.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.AstopNbr.Location = New System.Drawing.Point(630, 340)
		Me.AstopNbr.MaxLength = 0
		Me.AstopNbr.Name = "AstopNbr"
		Me.AstopNbr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AstopNbr.Size = New System.Drawing.Size(182, 22)
		Me.AstopNbr.TabIndex = 12
		Me.AstopNbr.Text = "Text7"
		'
		'GaussImHeight
		'
		Me.GaussImHeight.AcceptsReturn = True
		Me.GaussImHeight.BackColor = System.Drawing.SystemColors.Window
		Me.GaussImHeight.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.GaussImHeight.ForeColor = System.Drawing.SystemColors.WindowText
		Me.GaussImHeight.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.GaussImHeight.Location = New System.Drawing.Point(230, 420)
		Me.GaussImHeight.MaxLength = 16
		Me.GaussImHeight.Name = "GaussImHeight"
		Me.GaussImHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GaussImHeight.Size = New System.Drawing.Size(172, 22)
		Me.GaussImHeight.TabIndex = 6
		Me.GaussImHeight.Text = "Text6"
		'
		'ObjectHeight
		'
		Me.ObjectHeight.AcceptsReturn = True
		Me.ObjectHeight.BackColor = System.Drawing.SystemColors.Window
		Me.ObjectHeight.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ObjectHeight.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ObjectHeight.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ObjectHeight.Location = New System.Drawing.Point(230, 380)
		Me.ObjectHeight.MaxLength = 16
		Me.ObjectHeight.Name = "ObjectHeight"
		Me.ObjectHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObjectHeight.Size = New System.Drawing.Size(172, 22)
		Me.ObjectHeight.TabIndex = 5
		Me.ObjectHeight.Text = "Text5"
		'
		'SemiFieldAngle
		'
		Me.SemiFieldAngle.AcceptsReturn = True
		Me.SemiFieldAngle.BackColor = System.Drawing.SystemColors.Window
		Me.SemiFieldAngle.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.SemiFieldAngle.ForeColor = System.Drawing.SystemColors.WindowText
		Me.SemiFieldAngle.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.SemiFieldAngle.Location = New System.Drawing.Point(230, 340)
		Me.SemiFieldAngle.MaxLength = 16
		Me.SemiFieldAngle.Name = "SemiFieldAngle"
		Me.SemiFieldAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SemiFieldAngle.Size = New System.Drawing.Size(172, 22)
		Me.SemiFieldAngle.TabIndex = 4
		Me.SemiFieldAngle.Text = "Text4"
		'
		'WorkFnbr
		'
		Me.WorkFnbr.AcceptsReturn = True
		Me.WorkFnbr.BackColor = System.Drawing.SystemColors.Window
		Me.WorkFnbr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.WorkFnbr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.WorkFnbr.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WorkFnbr.Location = New System.Drawing.Point(230, 180)
		Me.WorkFnbr.MaxLength = 0
		Me.WorkFnbr.Name = "WorkFnbr"
		Me.WorkFnbr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.WorkFnbr.Size = New System.Drawing.Size(172, 22)
		Me.WorkFnbr.TabIndex = 3
		Me.WorkFnbr.Text = "Text3"
		'
		'ImageNA
		'
		Me.ImageNA.AcceptsReturn = True
		Me.ImageNA.BackColor = System.Drawing.SystemColors.Window
		Me.ImageNA.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ImageNA.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ImageNA.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ImageNA.Location = New System.Drawing.Point(230, 140)
		Me.ImageNA.MaxLength = 0
		Me.ImageNA.Name = "ImageNA"
		Me.ImageNA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ImageNA.Size = New System.Drawing.Size(172, 22)
		Me.ImageNA.TabIndex = 2
		Me.ImageNA.Text = "Text2"
		'
		'EntBeamRad
		'
		Me.EntBeamRad.AcceptsReturn = True
		Me.EntBeamRad.BackColor = System.Drawing.SystemColors.Window
		Me.EntBeamRad.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.EntBeamRad.ForeColor = System.Drawing.SystemColors.WindowText
		Me.EntBeamRad.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.EntBeamRad.Location = New System.Drawing.Point(230, 60)
		Me.EntBeamRad.MaxLength = 0
		Me.EntBeamRad.Name = "EntBeamRad"
		Me.EntBeamRad.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EntBeamRad.Size = New System.Drawing.Size(172, 22)
		Me.EntBeamRad.TabIndex = 0
		Me.EntBeamRad.Text = "Text1"
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.BackColor = System.Drawing.SystemColors.Window
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(450, 430)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(82, 15)
		Me.Label13.TabIndex = 42
		Me.Label13.Text = "射出瞳位置"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.SystemColors.Window
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(450, 390)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(82, 15)
		Me.Label5.TabIndex = 41
		Me.Label5.Text = "入射瞳位置"
		'
		'Label12
		'
		Me.Label12.BackColor = System.Drawing.SystemColors.Window
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label12.Location = New System.Drawing.Point(440, 140)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(152, 32)
		Me.Label12.TabIndex = 40
		Me.Label12.Text = "像点距離"
		'
		'Line3
		'
		Me.Line3.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line3.Location = New System.Drawing.Point(420, 10)
		Me.Line3.Name = "Line3"
		Me.Line3.Size = New System.Drawing.Size(1, 450)
		Me.Line3.TabIndex = 43
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.SystemColors.Window
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(440, 100)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(152, 32)
		Me.Label11.TabIndex = 39
		Me.Label11.Text = "物体距離"
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Window
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(440, 220)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(152, 32)
		Me.Label10.TabIndex = 38
		Me.Label10.Text = "後側主点位置"
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Window
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(440, 180)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(152, 32)
		Me.Label9.TabIndex = 37
		Me.Label9.Text = "前側主点位置"
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Window
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(440, 60)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(152, 32)
		Me.Label6.TabIndex = 36
		Me.Label6.Text = "横倍率"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(440, 10)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(372, 32)
		Me.Label4.TabIndex = 35
		Me.Label4.Text = "横倍率の指定  （残りの値はプログラムにより算出されます。）"
		'
		'MK2
		'
		Me.MK2.BackColor = System.Drawing.SystemColors.Window
		Me.MK2.Cursor = System.Windows.Forms.Cursors.Default
		Me.MK2.Enabled = False
		Me.MK2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MK2.Location = New System.Drawing.Point(220, 100)
		Me.MK2.Name = "MK2"
		Me.MK2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MK2.Size = New System.Drawing.Size(22, 22)
		Me.MK2.TabIndex = 34
		Me.MK2.Text = "Label4"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Window
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(30, 100)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(152, 22)
		Me.Label3.TabIndex = 33
		Me.Label3.Text = "物体側の開口数（NA)"
		'
		'MK7
		'
		Me.MK7.BackColor = System.Drawing.SystemColors.Window
		Me.MK7.Cursor = System.Windows.Forms.Cursors.Default
		Me.MK7.Enabled = False
		Me.MK7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MK7.Location = New System.Drawing.Point(220, 420)
		Me.MK7.Name = "MK7"
		Me.MK7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MK7.Size = New System.Drawing.Size(22, 22)
		Me.MK7.TabIndex = 32
		Me.MK7.Text = "Label10"
		'
		'MK6
		'
		Me.MK6.BackColor = System.Drawing.SystemColors.Window
		Me.MK6.Cursor = System.Windows.Forms.Cursors.Default
		Me.MK6.Enabled = False
		Me.MK6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MK6.Location = New System.Drawing.Point(220, 380)
		Me.MK6.Name = "MK6"
		Me.MK6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MK6.Size = New System.Drawing.Size(22, 22)
		Me.MK6.TabIndex = 31
		Me.MK6.Text = "Label9"
		'
		'MK5
		'
		Me.MK5.BackColor = System.Drawing.SystemColors.Window
		Me.MK5.Cursor = System.Windows.Forms.Cursors.Default
		Me.MK5.Enabled = False
		Me.MK5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MK5.Location = New System.Drawing.Point(220, 340)
		Me.MK5.Name = "MK5"
		Me.MK5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MK5.Size = New System.Drawing.Size(22, 22)
		Me.MK5.TabIndex = 30
		Me.MK5.Text = "Label6"
		'
		'MK4
		'
		Me.MK4.BackColor = System.Drawing.SystemColors.Window
		Me.MK4.Cursor = System.Windows.Forms.Cursors.Default
		Me.MK4.Enabled = False
		Me.MK4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MK4.Location = New System.Drawing.Point(220, 180)
		Me.MK4.Name = "MK4"
		Me.MK4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MK4.Size = New System.Drawing.Size(22, 22)
		Me.MK4.TabIndex = 29
		Me.MK4.Text = "Label5"
		'
		'MK3
		'
		Me.MK3.BackColor = System.Drawing.SystemColors.Window
		Me.MK3.Cursor = System.Windows.Forms.Cursors.Default
		Me.MK3.Enabled = False
		Me.MK3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MK3.Location = New System.Drawing.Point(220, 140)
		Me.MK3.Name = "MK3"
		Me.MK3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MK3.Size = New System.Drawing.Size(22, 22)
		Me.MK3.TabIndex = 28
		Me.MK3.Text = "lab2"
		'
		'Mk1
		'
		Me.Mk1.BackColor = System.Drawing.SystemColors.Window
		Me.Mk1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Mk1.Enabled = False
		Me.Mk1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Mk1.Location = New System.Drawing.Point(220, 60)
		Me.Mk1.Name = "Mk1"
		Me.Mk1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mk1.Size = New System.Drawing.Size(22, 22)
		Me.Mk1.TabIndex = 27
		Me.Mk1.Text = "lab1"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(440, 290)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(372, 32)
		Me.Label2.TabIndex = 26
		Me.Label2.Text = "絞り面の指定（指定すると入射瞳、射出瞳位置が算出されます。暗黙には第1面が絞り面になります。）"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Window
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(450, 350)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(76, 15)
		Me.Label1.TabIndex = 25
		Me.Label1.Text = "絞り面番号"
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(10, 290)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(392, 32)
		Me.Label8.TabIndex = 24
		Me.Label8.Text = "視野の指定(下記いずれか一つを指定すると残りの値はプログラムによって算出されます。） ［指定値に*印が付きます］"
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(10, 10)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(392, 32)
		Me.Label7.TabIndex = 23
		Me.Label7.Text = "開口の指定(下記いずれか一つを指定すると残りの値はプログラムによって算出されます。） ［指定値に*印が付きます］"
		'
		'Line2
		'
		Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line2.Location = New System.Drawing.Point(20, 460)
		Me.Line2.Name = "Line2"
		Me.Line2.Size = New System.Drawing.Size(790, 1)
		Me.Line2.TabIndex = 44
		'
		'Line1
		'
		Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line1.Location = New System.Drawing.Point(20, 270)
		Me.Line1.Name = "Line1"
		Me.Line1.Size = New System.Drawing.Size(790, 1)
		Me.Line1.TabIndex = 45
		'
		'GaussImHeightLabel
		'
		Me.GaussImHeightLabel.AutoSize = True
		Me.GaussImHeightLabel.BackColor = System.Drawing.SystemColors.Window
		Me.GaussImHeightLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.GaussImHeightLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GaussImHeightLabel.Location = New System.Drawing.Point(40, 420)
		Me.GaussImHeightLabel.Name = "GaussImHeightLabel"
		Me.GaussImHeightLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GaussImHeightLabel.Size = New System.Drawing.Size(71, 15)
		Me.GaussImHeightLabel.TabIndex = 22
		Me.GaussImHeightLabel.Text = "ガウス像高"
		'
		'ObjectHeightLabel
		'
		Me.ObjectHeightLabel.AutoSize = True
		Me.ObjectHeightLabel.BackColor = System.Drawing.SystemColors.Window
		Me.ObjectHeightLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ObjectHeightLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ObjectHeightLabel.Location = New System.Drawing.Point(40, 380)
		Me.ObjectHeightLabel.Name = "ObjectHeightLabel"
		Me.ObjectHeightLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObjectHeightLabel.Size = New System.Drawing.Size(52, 15)
		Me.ObjectHeightLabel.TabIndex = 21
		Me.ObjectHeightLabel.Text = "物体高"
		'
		'WorkFnbrLabel
		'
		Me.WorkFnbrLabel.BackColor = System.Drawing.SystemColors.Window
		Me.WorkFnbrLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.WorkFnbrLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.WorkFnbrLabel.Location = New System.Drawing.Point(30, 180)
		Me.WorkFnbrLabel.Name = "WorkFnbrLabel"
		Me.WorkFnbrLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.WorkFnbrLabel.Size = New System.Drawing.Size(162, 22)
		Me.WorkFnbrLabel.TabIndex = 20
		Me.WorkFnbrLabel.Text = "有効Fナンバー"
		'
		'ImageNALabel
		'
		Me.ImageNALabel.BackColor = System.Drawing.SystemColors.Window
		Me.ImageNALabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImageNALabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ImageNALabel.Location = New System.Drawing.Point(30, 140)
		Me.ImageNALabel.Name = "ImageNALabel"
		Me.ImageNALabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ImageNALabel.Size = New System.Drawing.Size(162, 22)
		Me.ImageNALabel.TabIndex = 19
		Me.ImageNALabel.Text = "像側の開口数（NA)"
		'
		'SemiFieldAngleLabel
		'
		Me.SemiFieldAngleLabel.AutoSize = True
		Me.SemiFieldAngleLabel.BackColor = System.Drawing.SystemColors.Window
		Me.SemiFieldAngleLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.SemiFieldAngleLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SemiFieldAngleLabel.Location = New System.Drawing.Point(40, 340)
		Me.SemiFieldAngleLabel.Name = "SemiFieldAngleLabel"
		Me.SemiFieldAngleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SemiFieldAngleLabel.Size = New System.Drawing.Size(83, 15)
		Me.SemiFieldAngleLabel.TabIndex = 18
		Me.SemiFieldAngleLabel.Text = "半画角（度）"
		'
		'EntBeamRadLabel
		'
		Me.EntBeamRadLabel.AutoSize = True
		Me.EntBeamRadLabel.BackColor = System.Drawing.SystemColors.Window
		Me.EntBeamRadLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.EntBeamRadLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.EntBeamRadLabel.Location = New System.Drawing.Point(30, 60)
		Me.EntBeamRadLabel.Name = "EntBeamRadLabel"
		Me.EntBeamRadLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EntBeamRadLabel.Size = New System.Drawing.Size(147, 15)
		Me.EntBeamRadLabel.TabIndex = 17
		Me.EntBeamRadLabel.Text = "入射光束の第1面半径"
		'
		'HelpButton
		'
		Me.HelpButton.BackColor = System.Drawing.SystemColors.Control
		Me.HelpButton.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.HelpButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.HelpButton.Location = New System.Drawing.Point(572, 480)
		Me.HelpButton.Name = "HelpButton"
		Me.HelpButton.Size = New System.Drawing.Size(124, 32)
		Me.HelpButton.TabIndex = 17
		Me.HelpButton.Text = "ヘルプ [F1]"
		Me.HelpButton.UseVisualStyleBackColor = False
		'
		'ParaxialSetup
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.ClientSize = New System.Drawing.Size(828, 535)
		Me.Controls.Add(Me.HelpButton)
		Me.Controls.Add(Me.P_ExitPupil)
		Me.Controls.Add(Me.P_EntPupil)
		Me.Controls.Add(Me.ParaCloseButton)
		Me.Controls.Add(Me.ParaSetButton)
		Me.Controls.Add(Me.P_Snp)
		Me.Controls.Add(Me.P_Fnp)
		Me.Controls.Add(Me.P_Back)
		Me.Controls.Add(Me.P_Obj)
		Me.Controls.Add(Me.P_SysMag)
		Me.Controls.Add(Me.ObjectNA)
		Me.Controls.Add(Me.AstopNbr)
		Me.Controls.Add(Me.GaussImHeight)
		Me.Controls.Add(Me.ObjectHeight)
		Me.Controls.Add(Me.SemiFieldAngle)
		Me.Controls.Add(Me.WorkFnbr)
		Me.Controls.Add(Me.ImageNA)
		Me.Controls.Add(Me.EntBeamRad)
		Me.Controls.Add(Me.Label13)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label12)
		Me.Controls.Add(Me.Line3)
		Me.Controls.Add(Me.Label11)
		Me.Controls.Add(Me.Label10)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.MK2)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.MK7)
		Me.Controls.Add(Me.MK6)
		Me.Controls.Add(Me.MK5)
		Me.Controls.Add(Me.MK4)
		Me.Controls.Add(Me.MK3)
		Me.Controls.Add(Me.Mk1)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Line2)
		Me.Controls.Add(Me.Line1)
		Me.Controls.Add(Me.GaussImHeightLabel)
		Me.Controls.Add(Me.ObjectHeightLabel)
		Me.Controls.Add(Me.WorkFnbrLabel)
		Me.Controls.Add(Me.ImageNALabel)
		Me.Controls.Add(Me.SemiFieldAngleLabel)
		Me.Controls.Add(Me.EntBeamRadLabel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(13, 37)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(834, 565)
		Me.Name = "ParaxialSetup"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.Text = "近軸条件の設定"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
