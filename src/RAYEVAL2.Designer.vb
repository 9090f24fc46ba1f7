<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RayEval2
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
		AddHandler MyBase.Load, AddressOf RayEval2_Load
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
    Public WithEvents _RayObjY_4 As System.Windows.Forms.TextBox
    Public WithEvents _RayObjY_3 As System.Windows.Forms.TextBox
    Public WithEvents _RayObjY_2 As System.Windows.Forms.TextBox
    Public WithEvents _RayObjY_1 As System.Windows.Forms.TextBox
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
    Public WithEvents RayXloBox As System.Windows.Forms.TextBox
    Public WithEvents RayXNbrBox As System.Windows.Forms.TextBox
    Public WithEvents RayYNbrBox As System.Windows.Forms.TextBox
    Public WithEvents Parm1Box As System.Windows.Forms.TextBox
    Public WithEvents RayXupBox As System.Windows.Forms.TextBox
    Public WithEvents RayYupBox As System.Windows.Forms.TextBox
    Public WithEvents RayYloBox As System.Windows.Forms.TextBox
    Public WithEvents _RayObjY_0 As System.Windows.Forms.TextBox
    Public WithEvents ExeButton As System.Windows.Forms.Button
    Public WithEvents CloseButton As System.Windows.Forms.Button
    Public WithEvents RayLabel4 As System.Windows.Forms.Label
    Public WithEvents RayLabel6 As System.Windows.Forms.Label
    Public WithEvents RayLabel3 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents LabelP1 As System.Windows.Forms.Label
    Public WithEvents RayLabel5 As System.Windows.Forms.Label
    Public WithEvents RayLabel2 As System.Windows.Forms.Label
    Public WithEvents RayLabel1 As System.Windows.Forms.Label
    Public WithEvents MidashiLabe2 As System.Windows.Forms.Label
    Public WithEvents ObjXLabel As System.Windows.Forms.Label
    Public WithEvents ObjYLabel As System.Windows.Forms.Label
    Public WithEvents Label0 As System.Windows.Forms.Label
    Public WithEvents ObjZLabel As System.Windows.Forms.Label
    Public WithEvents MidashiLabel1 As System.Windows.Forms.Label
    Public WithEvents RayObjY As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents MenuClose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RayEval2))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me._RayObjY_4 = New System.Windows.Forms.TextBox
		Me._RayObjY_3 = New System.Windows.Forms.TextBox
		Me._RayObjY_2 = New System.Windows.Forms.TextBox
		Me._RayObjY_1 = New System.Windows.Forms.TextBox
		Me.RayXloBox = New System.Windows.Forms.TextBox
		Me.RayXNbrBox = New System.Windows.Forms.TextBox
		Me.RayYNbrBox = New System.Windows.Forms.TextBox
		Me.Parm1Box = New System.Windows.Forms.TextBox
		Me.RayXupBox = New System.Windows.Forms.TextBox
		Me.RayYupBox = New System.Windows.Forms.TextBox
		Me.RayYloBox = New System.Windows.Forms.TextBox
		Me._RayObjY_0 = New System.Windows.Forms.TextBox
		Me.ExeButton = New System.Windows.Forms.Button
		Me.CloseButton = New System.Windows.Forms.Button
		Me.RayLabel4 = New System.Windows.Forms.Label
		Me.RayLabel6 = New System.Windows.Forms.Label
		Me.RayLabel3 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.LabelP1 = New System.Windows.Forms.Label
		Me.RayLabel5 = New System.Windows.Forms.Label
		Me.RayLabel2 = New System.Windows.Forms.Label
		Me.RayLabel1 = New System.Windows.Forms.Label
		Me.MidashiLabe2 = New System.Windows.Forms.Label
		Me.ObjXLabel = New System.Windows.Forms.Label
		Me.ObjYLabel = New System.Windows.Forms.Label
		Me.Label0 = New System.Windows.Forms.Label
		Me.ObjZLabel = New System.Windows.Forms.Label
		Me.MidashiLabel1 = New System.Windows.Forms.Label
		Me.RayObjY = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.MainMenu1 = New System.Windows.Forms.MenuStrip
		Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem
		Me.Help = New System.Windows.Forms.ToolStripMenuItem
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		CType(Me.RayObjY, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.MainMenu1.SuspendLayout()
		Me.SuspendLayout()
		Me._RayObjY_4.AcceptsReturn = True
		Me._RayObjY_4.BackColor = System.Drawing.SystemColors.Window
		Me._RayObjY_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._RayObjY_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me._RayObjY_4.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayObjY.SetIndex(Me._RayObjY_4, CType(4, Short))
		Me._RayObjY_4.Location = New System.Drawing.Point(500, 112)
		Me._RayObjY_4.MaxLength = 0
		Me._RayObjY_4.Name = "_RayObjY_4"
		Me._RayObjY_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._RayObjY_4.Size = New System.Drawing.Size(112, 22)
		Me._RayObjY_4.TabIndex = 28
		Me._RayObjY_4.Visible = False
		Me._RayObjY_3.AcceptsReturn = True
		Me._RayObjY_3.BackColor = System.Drawing.SystemColors.Window
		Me._RayObjY_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._RayObjY_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me._RayObjY_3.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayObjY.SetIndex(Me._RayObjY_3, CType(3, Short))
		Me._RayObjY_3.Location = New System.Drawing.Point(380, 112)
		Me._RayObjY_3.MaxLength = 0
		Me._RayObjY_3.Name = "_RayObjY_3"
		Me._RayObjY_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._RayObjY_3.Size = New System.Drawing.Size(112, 22)
		Me._RayObjY_3.TabIndex = 27
		Me._RayObjY_3.Visible = False
		Me._RayObjY_2.AcceptsReturn = True
		Me._RayObjY_2.BackColor = System.Drawing.SystemColors.Window
		Me._RayObjY_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._RayObjY_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._RayObjY_2.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayObjY.SetIndex(Me._RayObjY_2, CType(2, Short))
		Me._RayObjY_2.Location = New System.Drawing.Point(260, 112)
		Me._RayObjY_2.MaxLength = 0
		Me._RayObjY_2.Name = "_RayObjY_2"
		Me._RayObjY_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._RayObjY_2.Size = New System.Drawing.Size(112, 22)
		Me._RayObjY_2.TabIndex = 26
		Me._RayObjY_2.Visible = False
		Me._RayObjY_1.AcceptsReturn = True
		Me._RayObjY_1.BackColor = System.Drawing.SystemColors.Window
		Me._RayObjY_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._RayObjY_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._RayObjY_1.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayObjY.SetIndex(Me._RayObjY_1, CType(1, Short))
		Me._RayObjY_1.Location = New System.Drawing.Point(140, 112)
		Me._RayObjY_1.MaxLength = 0
		Me._RayObjY_1.Name = "_RayObjY_1"
		Me._RayObjY_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._RayObjY_1.Size = New System.Drawing.Size(112, 22)
		Me._RayObjY_1.TabIndex = 25
		Me._RayObjY_1.Visible = False
		Me.RayXloBox.AcceptsReturn = True
		Me.RayXloBox.BackColor = System.Drawing.SystemColors.Window
		Me.RayXloBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.RayXloBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RayXloBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayXloBox.Location = New System.Drawing.Point(122, 330)
		Me.RayXloBox.MaxLength = 0
		Me.RayXloBox.Name = "RayXloBox"
		Me.RayXloBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayXloBox.Size = New System.Drawing.Size(142, 22)
		Me.RayXloBox.TabIndex = 5
		Me.RayXNbrBox.AcceptsReturn = True
		Me.RayXNbrBox.BackColor = System.Drawing.SystemColors.Window
		Me.RayXNbrBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.RayXNbrBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RayXNbrBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayXNbrBox.Location = New System.Drawing.Point(452, 331)
		Me.RayXNbrBox.MaxLength = 0
		Me.RayXNbrBox.Name = "RayXNbrBox"
		Me.RayXNbrBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayXNbrBox.Size = New System.Drawing.Size(62, 22)
		Me.RayXNbrBox.TabIndex = 7
		Me.RayYNbrBox.AcceptsReturn = True
		Me.RayYNbrBox.BackColor = System.Drawing.SystemColors.Window
		Me.RayYNbrBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.RayYNbrBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RayYNbrBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayYNbrBox.Location = New System.Drawing.Point(452, 270)
		Me.RayYNbrBox.MaxLength = 0
		Me.RayYNbrBox.Name = "RayYNbrBox"
		Me.RayYNbrBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayYNbrBox.Size = New System.Drawing.Size(62, 22)
		Me.RayYNbrBox.TabIndex = 4
		Me.Parm1Box.AcceptsReturn = True
		Me.Parm1Box.BackColor = System.Drawing.SystemColors.Window
		Me.Parm1Box.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Parm1Box.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Parm1Box.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.Parm1Box.Location = New System.Drawing.Point(20, 173)
		Me.Parm1Box.MaxLength = 0
		Me.Parm1Box.Name = "Parm1Box"
		Me.Parm1Box.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Parm1Box.Size = New System.Drawing.Size(142, 22)
		Me.Parm1Box.TabIndex = 1
		Me.Parm1Box.Text = "Parm1box"
		Me.RayXupBox.AcceptsReturn = True
		Me.RayXupBox.BackColor = System.Drawing.SystemColors.Window
		Me.RayXupBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.RayXupBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RayXupBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayXupBox.Location = New System.Drawing.Point(282, 330)
		Me.RayXupBox.MaxLength = 0
		Me.RayXupBox.Name = "RayXupBox"
		Me.RayXupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayXupBox.Size = New System.Drawing.Size(142, 22)
		Me.RayXupBox.TabIndex = 6
		Me.RayYupBox.AcceptsReturn = True
		Me.RayYupBox.BackColor = System.Drawing.SystemColors.Window
		Me.RayYupBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.RayYupBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RayYupBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayYupBox.Location = New System.Drawing.Point(282, 270)
		Me.RayYupBox.MaxLength = 0
		Me.RayYupBox.Name = "RayYupBox"
		Me.RayYupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayYupBox.Size = New System.Drawing.Size(142, 22)
		Me.RayYupBox.TabIndex = 3
		Me.RayYloBox.AcceptsReturn = True
		Me.RayYloBox.BackColor = System.Drawing.SystemColors.Window
		Me.RayYloBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.RayYloBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RayYloBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayYloBox.Location = New System.Drawing.Point(122, 270)
		Me.RayYloBox.MaxLength = 0
		Me.RayYloBox.Name = "RayYloBox"
		Me.RayYloBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayYloBox.Size = New System.Drawing.Size(142, 22)
		Me.RayYloBox.TabIndex = 2
		Me._RayObjY_0.AcceptsReturn = True
		Me._RayObjY_0.BackColor = System.Drawing.SystemColors.Window
		Me._RayObjY_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._RayObjY_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._RayObjY_0.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RayObjY.SetIndex(Me._RayObjY_0, CType(0, Short))
		Me._RayObjY_0.Location = New System.Drawing.Point(20, 112)
		Me._RayObjY_0.MaxLength = 0
		Me._RayObjY_0.Name = "_RayObjY_0"
		Me._RayObjY_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._RayObjY_0.Size = New System.Drawing.Size(112, 22)
		Me._RayObjY_0.TabIndex = 0
		Me.ExeButton.BackColor = System.Drawing.SystemColors.Control
		Me.ExeButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.ExeButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ExeButton.Location = New System.Drawing.Point(170, 390)
		Me.ExeButton.Name = "ExeButton"
		Me.ExeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ExeButton.Size = New System.Drawing.Size(112, 42)
		Me.ExeButton.TabIndex = 8
		Me.ExeButton.Text = "実  行"
		Me.ExeButton.UseVisualStyleBackColor = False
		Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
		Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CloseButton.Location = New System.Drawing.Point(330, 390)
		Me.CloseButton.Name = "CloseButton"
		Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CloseButton.Size = New System.Drawing.Size(102, 42)
		Me.CloseButton.TabIndex = 9
		Me.CloseButton.Text = "閉じる"
		Me.CloseButton.UseVisualStyleBackColor = False
		Me.RayLabel4.AutoSize = True
		Me.RayLabel4.BackColor = System.Drawing.SystemColors.Window
		Me.RayLabel4.Cursor = System.Windows.Forms.Cursors.Default
		Me.RayLabel4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RayLabel4.Location = New System.Drawing.Point(122, 310)
		Me.RayLabel4.Name = "RayLabel4"
		Me.RayLabel4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayLabel4.Size = New System.Drawing.Size(54, 15)
		Me.RayLabel4.TabIndex = 24
		Me.RayLabel4.Text = "X-下限"
		Me.RayLabel6.BackColor = System.Drawing.SystemColors.Window
		Me.RayLabel6.Cursor = System.Windows.Forms.Cursors.Default
		Me.RayLabel6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RayLabel6.Location = New System.Drawing.Point(452, 310)
		Me.RayLabel6.Name = "RayLabel6"
		Me.RayLabel6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayLabel6.Size = New System.Drawing.Size(173, 22)
		Me.RayLabel6.TabIndex = 23
		Me.RayLabel6.Text = "光線本数(Max21)"
		Me.RayLabel3.BackColor = System.Drawing.SystemColors.Window
		Me.RayLabel3.Cursor = System.Windows.Forms.Cursors.Default
		Me.RayLabel3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RayLabel3.Location = New System.Drawing.Point(452, 250)
		Me.RayLabel3.Name = "RayLabel3"
		Me.RayLabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayLabel3.Size = New System.Drawing.Size(173, 22)
		Me.RayLabel3.TabIndex = 22
		Me.RayLabel3.Text = "光線本数(Max21)"
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Window
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(30, 330)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(78, 17)
		Me.Label3.TabIndex = 21
		Me.Label3.Text = "X-光線束"
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Window
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(30, 270)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(78, 17)
		Me.Label1.TabIndex = 20
		Me.Label1.Text = "Y-光線束"
		Me.LabelP1.BackColor = System.Drawing.SystemColors.Window
		Me.LabelP1.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelP1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelP1.Location = New System.Drawing.Point(20, 153)
		Me.LabelP1.Name = "LabelP1"
		Me.LabelP1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelP1.Size = New System.Drawing.Size(122, 22)
		Me.LabelP1.TabIndex = 19
		Me.LabelP1.Text = "デフォーカス量"
		Me.RayLabel5.AutoSize = True
		Me.RayLabel5.BackColor = System.Drawing.SystemColors.Window
		Me.RayLabel5.Cursor = System.Windows.Forms.Cursors.Default
		Me.RayLabel5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RayLabel5.Location = New System.Drawing.Point(282, 310)
		Me.RayLabel5.Name = "RayLabel5"
		Me.RayLabel5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayLabel5.Size = New System.Drawing.Size(54, 15)
		Me.RayLabel5.TabIndex = 18
		Me.RayLabel5.Text = "X-上限"
		Me.RayLabel2.AutoSize = True
		Me.RayLabel2.BackColor = System.Drawing.SystemColors.Window
		Me.RayLabel2.Cursor = System.Windows.Forms.Cursors.Default
		Me.RayLabel2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RayLabel2.Location = New System.Drawing.Point(282, 250)
		Me.RayLabel2.Name = "RayLabel2"
		Me.RayLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayLabel2.Size = New System.Drawing.Size(54, 15)
		Me.RayLabel2.TabIndex = 17
		Me.RayLabel2.Text = "Y-上限"
		Me.RayLabel1.AutoSize = True
		Me.RayLabel1.BackColor = System.Drawing.SystemColors.Window
		Me.RayLabel1.Cursor = System.Windows.Forms.Cursors.Default
		Me.RayLabel1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RayLabel1.Location = New System.Drawing.Point(122, 250)
		Me.RayLabel1.Name = "RayLabel1"
		Me.RayLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayLabel1.Size = New System.Drawing.Size(54, 15)
		Me.RayLabel1.TabIndex = 16
		Me.RayLabel1.Text = "Y-下限"
		Me.MidashiLabe2.AutoSize = True
		Me.MidashiLabe2.BackColor = System.Drawing.SystemColors.Window
		Me.MidashiLabe2.Cursor = System.Windows.Forms.Cursors.Default
		Me.MidashiLabe2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.MidashiLabe2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MidashiLabe2.Location = New System.Drawing.Point(19, 217)
		Me.MidashiLabe2.Name = "MidashiLabe2"
		Me.MidashiLabe2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MidashiLabe2.Size = New System.Drawing.Size(454, 17)
		Me.MidashiLabe2.TabIndex = 15
		Me.MidashiLabe2.Text = "光線束の範囲（下限値・上限値は、入射光線の開口比率座標）"
		Me.ObjXLabel.AutoSize = True
		Me.ObjXLabel.BackColor = System.Drawing.SystemColors.Window
		Me.ObjXLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ObjXLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ObjXLabel.Location = New System.Drawing.Point(150, 92)
		Me.ObjXLabel.Name = "ObjXLabel"
		Me.ObjXLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObjXLabel.Size = New System.Drawing.Size(80, 15)
		Me.ObjXLabel.TabIndex = 14
		Me.ObjXLabel.Text = "物点座標 ｘ"
		Me.ObjXLabel.Visible = False
		Me.ObjYLabel.AutoSize = True
		Me.ObjYLabel.BackColor = System.Drawing.SystemColors.Window
		Me.ObjYLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ObjYLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ObjYLabel.Location = New System.Drawing.Point(30, 92)
		Me.ObjYLabel.Name = "ObjYLabel"
		Me.ObjYLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObjYLabel.Size = New System.Drawing.Size(61, 15)
		Me.ObjYLabel.TabIndex = 13
		Me.ObjYLabel.Text = "Y物体高"
		Me.Label0.BackColor = System.Drawing.SystemColors.Window
		Me.Label0.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label0.Location = New System.Drawing.Point(390, 92)
		Me.Label0.Name = "Label0"
		Me.Label0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label0.Size = New System.Drawing.Size(92, 22)
		Me.Label0.TabIndex = 12
		Me.Label0.Text = "参照面番号"
		Me.Label0.Visible = False
		Me.ObjZLabel.AutoSize = True
		Me.ObjZLabel.BackColor = System.Drawing.SystemColors.Window
		Me.ObjZLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ObjZLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ObjZLabel.Location = New System.Drawing.Point(280, 92)
		Me.ObjZLabel.Name = "ObjZLabel"
		Me.ObjZLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObjZLabel.Size = New System.Drawing.Size(80, 15)
		Me.ObjZLabel.TabIndex = 11
		Me.ObjZLabel.Text = "物点座標 ｚ"
		Me.ObjZLabel.Visible = False
		Me.MidashiLabel1.AutoSize = True
		Me.MidashiLabel1.BackColor = System.Drawing.SystemColors.Window
		Me.MidashiLabel1.Cursor = System.Windows.Forms.Cursors.Default
		Me.MidashiLabel1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.MidashiLabel1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MidashiLabel1.Location = New System.Drawing.Point(17, 39)
		Me.MidashiLabel1.Name = "MidashiLabel1"
		Me.MidashiLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MidashiLabel1.Size = New System.Drawing.Size(388, 17)
		Me.MidashiLabel1.TabIndex = 10
		Me.MidashiLabel1.Text = "物体高の指定（視野定義の物体高を基準とした比率）" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuClose, Me.Help})
		Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
		Me.MainMenu1.Name = "MainMenu1"
		Me.MainMenu1.Size = New System.Drawing.Size(637, 31)
		Me.MainMenu1.TabIndex = 29
		Me.MenuClose.Name = "MenuClose"
		Me.MenuClose.Size = New System.Drawing.Size(67, 27)
		Me.MenuClose.Text = "閉じる"
		Me.Help.Name = "Help"
		Me.Help.Size = New System.Drawing.Size(67, 27)
		Me.Help.Text = "ヘルプ"
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.ClientSize = New System.Drawing.Size(637, 451)
		Me.Controls.Add(Me._RayObjY_4)
		Me.Controls.Add(Me._RayObjY_3)
		Me.Controls.Add(Me._RayObjY_2)
		Me.Controls.Add(Me._RayObjY_1)
		Me.Controls.Add(Me.RayXloBox)
		Me.Controls.Add(Me.RayXNbrBox)
		Me.Controls.Add(Me.RayYNbrBox)
		Me.Controls.Add(Me.Parm1Box)
		Me.Controls.Add(Me.RayXupBox)
		Me.Controls.Add(Me.RayYupBox)
		Me.Controls.Add(Me.RayYloBox)
		Me.Controls.Add(Me._RayObjY_0)
		Me.Controls.Add(Me.ExeButton)
		Me.Controls.Add(Me.CloseButton)
		Me.Controls.Add(Me.RayLabel4)
		Me.Controls.Add(Me.RayLabel6)
		Me.Controls.Add(Me.RayLabel3)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.LabelP1)
		Me.Controls.Add(Me.RayLabel5)
		Me.Controls.Add(Me.RayLabel2)
		Me.Controls.Add(Me.RayLabel1)
		Me.Controls.Add(Me.MidashiLabe2)
		Me.Controls.Add(Me.ObjXLabel)
		Me.Controls.Add(Me.ObjYLabel)
		Me.Controls.Add(Me.Label0)
		Me.Controls.Add(Me.ObjZLabel)
		Me.Controls.Add(Me.MidashiLabel1)
		Me.Controls.Add(Me.MainMenu1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(10, 63)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(643, 484)
		Me.Name = "RayEval2"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.Text = " 指定物体高の収差"
		CType(Me.RayObjY, System.ComponentModel.ISupportInitialize).EndInit()
		Me.MainMenu1.ResumeLayout(False)
		Me.MainMenu1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
#End Region
End Class
