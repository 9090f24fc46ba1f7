<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class General
#Region "Windows フォーム デザイナで生成されたコード "
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents AplanaticOption1 As System.Windows.Forms.RadioButton
    Public WithEvents AplanaticOption2 As System.Windows.Forms.RadioButton
    Public WithEvents IAplanatic As System.Windows.Forms.GroupBox
    Public WithEvents _WvColorBox_4 As System.Windows.Forms.TextBox
    Public WithEvents _WvColorBox_3 As System.Windows.Forms.TextBox
    Public WithEvents _WvColorBox_2 As System.Windows.Forms.TextBox
    Public WithEvents _WvColorBox_1 As System.Windows.Forms.TextBox
    Public WithEvents _WvColorBox_0 As System.Windows.Forms.TextBox
    Public WithEvents NwaveBox As System.Windows.Forms.TextBox
    Public WithEvents _WaveWgtBox_4 As System.Windows.Forms.TextBox
    Public WithEvents _WaveWgtBox_3 As System.Windows.Forms.TextBox
    Public WithEvents _WaveWgtBox_2 As System.Windows.Forms.TextBox
    Public WithEvents _WaveWgtBox_1 As System.Windows.Forms.TextBox
    Public WithEvents _WaveLenCombo_4 As System.Windows.Forms.ComboBox
    Public WithEvents _WaveLenCombo_3 As System.Windows.Forms.ComboBox
    Public WithEvents _WaveLenCombo_2 As System.Windows.Forms.ComboBox
    Public WithEvents _WaveLenCombo_1 As System.Windows.Forms.ComboBox
    Public WithEvents _WaveLenCombo_0 As System.Windows.Forms.ComboBox
    Public WithEvents _WaveWgtBox_0 As System.Windows.Forms.TextBox
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Public WithEvents SetteiButton As System.Windows.Forms.Button
    Public WithEvents RefSphereImgPosBox As System.Windows.Forms.ComboBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents _Label3_4 As System.Windows.Forms.Label
    Public WithEvents _Label3_3 As System.Windows.Forms.Label
    Public WithEvents _Label3_2 As System.Windows.Forms.Label
    Public WithEvents _Label3_1 As System.Windows.Forms.Label
    Public WithEvents _Label3_0 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label3 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents WaveLenCombo As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
    Public WithEvents WaveWgtBox As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents WvColorBox As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents Close_Renamed As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'メモ: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(General))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.IAplanatic = New System.Windows.Forms.GroupBox
		Me.AplanaticOption1 = New System.Windows.Forms.RadioButton
		Me.AplanaticOption2 = New System.Windows.Forms.RadioButton
		Me._WvColorBox_4 = New System.Windows.Forms.TextBox
		Me._WvColorBox_3 = New System.Windows.Forms.TextBox
		Me._WvColorBox_2 = New System.Windows.Forms.TextBox
		Me._WvColorBox_1 = New System.Windows.Forms.TextBox
		Me._WvColorBox_0 = New System.Windows.Forms.TextBox
		Me.NwaveBox = New System.Windows.Forms.TextBox
		Me._WaveWgtBox_4 = New System.Windows.Forms.TextBox
		Me._WaveWgtBox_3 = New System.Windows.Forms.TextBox
		Me._WaveWgtBox_2 = New System.Windows.Forms.TextBox
		Me._WaveWgtBox_1 = New System.Windows.Forms.TextBox
		Me._WaveLenCombo_4 = New System.Windows.Forms.ComboBox
		Me._WaveLenCombo_3 = New System.Windows.Forms.ComboBox
		Me._WaveLenCombo_2 = New System.Windows.Forms.ComboBox
		Me._WaveLenCombo_1 = New System.Windows.Forms.ComboBox
		Me._WaveLenCombo_0 = New System.Windows.Forms.ComboBox
		Me._WaveWgtBox_0 = New System.Windows.Forms.TextBox
		Me.CancelButton_Renamed = New System.Windows.Forms.Button
		Me.SetteiButton = New System.Windows.Forms.Button
		Me.RefSphereImgPosBox = New System.Windows.Forms.ComboBox
		Me.Label13 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me._Label3_4 = New System.Windows.Forms.Label
		Me._Label3_3 = New System.Windows.Forms.Label
		Me._Label3_2 = New System.Windows.Forms.Label
		Me._Label3_1 = New System.Windows.Forms.Label
		Me._Label3_0 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label3 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
		Me.WaveLenCombo = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(components)
		Me.WaveWgtBox = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(components)
		Me.WvColorBox = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(components)
		Me.MainMenu1 = New System.Windows.Forms.MenuStrip
		Me.Close_Renamed = New System.Windows.Forms.ToolStripMenuItem
		Me.Help = New System.Windows.Forms.ToolStripMenuItem
		Me.RayAimingModeLabel = New System.Windows.Forms.Label
		Me.RayAimingButton1 = New System.Windows.Forms.RadioButton
		Me.RayAimingButton0 = New System.Windows.Forms.RadioButton
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		Me.comment = New System.Windows.Forms.Label
		Me.IAplanatic.SuspendLayout()
		CType(Me.Label3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.WaveLenCombo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.WaveWgtBox, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.WvColorBox, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.MainMenu1.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'IAplanatic
		'
		Me.IAplanatic.BackColor = System.Drawing.SystemColors.Window
		Me.IAplanatic.Controls.Add(Me.AplanaticOption1)
		Me.IAplanatic.Controls.Add(Me.AplanaticOption2)
		Me.IAplanatic.ForeColor = System.Drawing.SystemColors.ControlText
		Me.IAplanatic.Location = New System.Drawing.Point(225, 377)
		Me.IAplanatic.Name = "IAplanatic"
		Me.IAplanatic.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.IAplanatic.Size = New System.Drawing.Size(370, 51)
		Me.IAplanatic.TabIndex = 15
		Me.IAplanatic.TabStop = False
		'
		'AplanaticOption1
		'
		Me.AplanaticOption1.BackColor = System.Drawing.SystemColors.Window
		Me.AplanaticOption1.Checked = True
		Me.AplanaticOption1.Cursor = System.Windows.Forms.Cursors.Default
		Me.AplanaticOption1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.AplanaticOption1.Location = New System.Drawing.Point(10, 21)
		Me.AplanaticOption1.Name = "AplanaticOption1"
		Me.AplanaticOption1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AplanaticOption1.Size = New System.Drawing.Size(157, 22)
		Me.AplanaticOption1.TabIndex = 16
		Me.AplanaticOption1.TabStop = True
		Me.AplanaticOption1.Text = "光線の瞳座標比率"
		Me.AplanaticOption1.UseVisualStyleBackColor = False
		'
		'AplanaticOption2
		'
		Me.AplanaticOption2.BackColor = System.Drawing.SystemColors.Window
		Me.AplanaticOption2.Cursor = System.Windows.Forms.Cursors.Default
		Me.AplanaticOption2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.AplanaticOption2.Location = New System.Drawing.Point(173, 21)
		Me.AplanaticOption2.Name = "AplanaticOption2"
		Me.AplanaticOption2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AplanaticOption2.Size = New System.Drawing.Size(169, 22)
		Me.AplanaticOption2.TabIndex = 17
		Me.AplanaticOption2.TabStop = True
		Me.AplanaticOption2.Text = "光線の方向余弦比率"
		Me.AplanaticOption2.UseVisualStyleBackColor = False
		'
		'_WvColorBox_4
		'
		Me._WvColorBox_4.AcceptsReturn = True
		Me._WvColorBox_4.BackColor = System.Drawing.SystemColors.Window
		Me._WvColorBox_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._WvColorBox_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WvColorBox_4.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WvColorBox.SetIndex(Me._WvColorBox_4, CType(4, Short))
		Me._WvColorBox_4.Location = New System.Drawing.Point(450, 278)
		Me._WvColorBox_4.MaxLength = 0
		Me._WvColorBox_4.Name = "_WvColorBox_4"
		Me._WvColorBox_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WvColorBox_4.Size = New System.Drawing.Size(52, 22)
		Me._WvColorBox_4.TabIndex = 36
		Me._WvColorBox_4.Text = "WvColorBox"
		Me._WvColorBox_4.Visible = False
		'
		'_WvColorBox_3
		'
		Me._WvColorBox_3.AcceptsReturn = True
		Me._WvColorBox_3.BackColor = System.Drawing.SystemColors.Window
		Me._WvColorBox_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._WvColorBox_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WvColorBox_3.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WvColorBox.SetIndex(Me._WvColorBox_3, CType(3, Short))
		Me._WvColorBox_3.Location = New System.Drawing.Point(450, 248)
		Me._WvColorBox_3.MaxLength = 0
		Me._WvColorBox_3.Name = "_WvColorBox_3"
		Me._WvColorBox_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WvColorBox_3.Size = New System.Drawing.Size(52, 22)
		Me._WvColorBox_3.TabIndex = 35
		Me._WvColorBox_3.Text = "WvColorBox"
		Me._WvColorBox_3.Visible = False
		'
		'_WvColorBox_2
		'
		Me._WvColorBox_2.AcceptsReturn = True
		Me._WvColorBox_2.BackColor = System.Drawing.SystemColors.Window
		Me._WvColorBox_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._WvColorBox_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WvColorBox_2.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WvColorBox.SetIndex(Me._WvColorBox_2, CType(2, Short))
		Me._WvColorBox_2.Location = New System.Drawing.Point(450, 218)
		Me._WvColorBox_2.MaxLength = 0
		Me._WvColorBox_2.Name = "_WvColorBox_2"
		Me._WvColorBox_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WvColorBox_2.Size = New System.Drawing.Size(52, 22)
		Me._WvColorBox_2.TabIndex = 34
		Me._WvColorBox_2.Text = "WvColorBox"
		Me._WvColorBox_2.Visible = False
		'
		'_WvColorBox_1
		'
		Me._WvColorBox_1.AcceptsReturn = True
		Me._WvColorBox_1.BackColor = System.Drawing.SystemColors.Window
		Me._WvColorBox_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._WvColorBox_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WvColorBox_1.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WvColorBox.SetIndex(Me._WvColorBox_1, CType(1, Short))
		Me._WvColorBox_1.Location = New System.Drawing.Point(450, 188)
		Me._WvColorBox_1.MaxLength = 0
		Me._WvColorBox_1.Name = "_WvColorBox_1"
		Me._WvColorBox_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WvColorBox_1.Size = New System.Drawing.Size(52, 22)
		Me._WvColorBox_1.TabIndex = 33
		Me._WvColorBox_1.Text = "WvColorBox"
		Me._WvColorBox_1.Visible = False
		'
		'_WvColorBox_0
		'
		Me._WvColorBox_0.AcceptsReturn = True
		Me._WvColorBox_0.BackColor = System.Drawing.SystemColors.Window
		Me._WvColorBox_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._WvColorBox_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WvColorBox_0.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WvColorBox.SetIndex(Me._WvColorBox_0, CType(0, Short))
		Me._WvColorBox_0.Location = New System.Drawing.Point(450, 158)
		Me._WvColorBox_0.MaxLength = 0
		Me._WvColorBox_0.Name = "_WvColorBox_0"
		Me._WvColorBox_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WvColorBox_0.Size = New System.Drawing.Size(52, 22)
		Me._WvColorBox_0.TabIndex = 32
		Me._WvColorBox_0.Text = "WvColorBox"
		Me._WvColorBox_0.Visible = False
		'
		'NwaveBox
		'
		Me.NwaveBox.AcceptsReturn = True
		Me.NwaveBox.BackColor = System.Drawing.SystemColors.Window
		Me.NwaveBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NwaveBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NwaveBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.NwaveBox.Location = New System.Drawing.Point(173, 49)
		Me.NwaveBox.MaxLength = 0
		Me.NwaveBox.Name = "NwaveBox"
		Me.NwaveBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NwaveBox.Size = New System.Drawing.Size(92, 22)
		Me.NwaveBox.TabIndex = 0
		Me.NwaveBox.Text = "NwaveBox"
		'
		'_WaveWgtBox_4
		'
		Me._WaveWgtBox_4.AcceptsReturn = True
		Me._WaveWgtBox_4.BackColor = System.Drawing.SystemColors.Window
		Me._WaveWgtBox_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._WaveWgtBox_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WaveWgtBox_4.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WaveWgtBox.SetIndex(Me._WaveWgtBox_4, CType(4, Short))
		Me._WaveWgtBox_4.Location = New System.Drawing.Point(320, 278)
		Me._WaveWgtBox_4.MaxLength = 0
		Me._WaveWgtBox_4.Name = "_WaveWgtBox_4"
		Me._WaveWgtBox_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WaveWgtBox_4.Size = New System.Drawing.Size(112, 22)
		Me._WaveWgtBox_4.TabIndex = 10
		Me._WaveWgtBox_4.Text = "WaveWgtBox"
		'
		'_WaveWgtBox_3
		'
		Me._WaveWgtBox_3.AcceptsReturn = True
		Me._WaveWgtBox_3.BackColor = System.Drawing.SystemColors.Window
		Me._WaveWgtBox_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._WaveWgtBox_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WaveWgtBox_3.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WaveWgtBox.SetIndex(Me._WaveWgtBox_3, CType(3, Short))
		Me._WaveWgtBox_3.Location = New System.Drawing.Point(320, 248)
		Me._WaveWgtBox_3.MaxLength = 0
		Me._WaveWgtBox_3.Name = "_WaveWgtBox_3"
		Me._WaveWgtBox_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WaveWgtBox_3.Size = New System.Drawing.Size(112, 22)
		Me._WaveWgtBox_3.TabIndex = 9
		Me._WaveWgtBox_3.Text = "WaveWgtBox"
		'
		'_WaveWgtBox_2
		'
		Me._WaveWgtBox_2.AcceptsReturn = True
		Me._WaveWgtBox_2.BackColor = System.Drawing.SystemColors.Window
		Me._WaveWgtBox_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._WaveWgtBox_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WaveWgtBox_2.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WaveWgtBox.SetIndex(Me._WaveWgtBox_2, CType(2, Short))
		Me._WaveWgtBox_2.Location = New System.Drawing.Point(320, 218)
		Me._WaveWgtBox_2.MaxLength = 0
		Me._WaveWgtBox_2.Name = "_WaveWgtBox_2"
		Me._WaveWgtBox_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WaveWgtBox_2.Size = New System.Drawing.Size(112, 22)
		Me._WaveWgtBox_2.TabIndex = 8
		Me._WaveWgtBox_2.Text = "WaveWgtBox"
		'
		'_WaveWgtBox_1
		'
		Me._WaveWgtBox_1.AcceptsReturn = True
		Me._WaveWgtBox_1.BackColor = System.Drawing.SystemColors.Window
		Me._WaveWgtBox_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._WaveWgtBox_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WaveWgtBox_1.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WaveWgtBox.SetIndex(Me._WaveWgtBox_1, CType(1, Short))
		Me._WaveWgtBox_1.Location = New System.Drawing.Point(320, 188)
		Me._WaveWgtBox_1.MaxLength = 0
		Me._WaveWgtBox_1.Name = "_WaveWgtBox_1"
		Me._WaveWgtBox_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WaveWgtBox_1.Size = New System.Drawing.Size(112, 22)
		Me._WaveWgtBox_1.TabIndex = 7
		Me._WaveWgtBox_1.Text = "WaveWgtBox"
		'
		'_WaveLenCombo_4
		'
		Me._WaveLenCombo_4.BackColor = System.Drawing.SystemColors.Window
		Me._WaveLenCombo_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._WaveLenCombo_4.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._WaveLenCombo_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WaveLenCombo_4.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WaveLenCombo.SetIndex(Me._WaveLenCombo_4, CType(4, Short))
		Me._WaveLenCombo_4.Location = New System.Drawing.Point(110, 278)
		Me._WaveLenCombo_4.Name = "_WaveLenCombo_4"
		Me._WaveLenCombo_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WaveLenCombo_4.Size = New System.Drawing.Size(192, 23)
		Me._WaveLenCombo_4.TabIndex = 5
		Me._WaveLenCombo_4.Text = "WaveLenCombo"
		'
		'_WaveLenCombo_3
		'
		Me._WaveLenCombo_3.BackColor = System.Drawing.SystemColors.Window
		Me._WaveLenCombo_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._WaveLenCombo_3.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._WaveLenCombo_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WaveLenCombo_3.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WaveLenCombo.SetIndex(Me._WaveLenCombo_3, CType(3, Short))
		Me._WaveLenCombo_3.Location = New System.Drawing.Point(110, 248)
		Me._WaveLenCombo_3.Name = "_WaveLenCombo_3"
		Me._WaveLenCombo_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WaveLenCombo_3.Size = New System.Drawing.Size(192, 23)
		Me._WaveLenCombo_3.TabIndex = 4
		Me._WaveLenCombo_3.Text = "WaveLenCombo"
		'
		'_WaveLenCombo_2
		'
		Me._WaveLenCombo_2.BackColor = System.Drawing.SystemColors.Window
		Me._WaveLenCombo_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._WaveLenCombo_2.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._WaveLenCombo_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WaveLenCombo_2.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WaveLenCombo.SetIndex(Me._WaveLenCombo_2, CType(2, Short))
		Me._WaveLenCombo_2.Location = New System.Drawing.Point(110, 218)
		Me._WaveLenCombo_2.Name = "_WaveLenCombo_2"
		Me._WaveLenCombo_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WaveLenCombo_2.Size = New System.Drawing.Size(192, 23)
		Me._WaveLenCombo_2.TabIndex = 3
		Me._WaveLenCombo_2.Text = "WaveLenCombo"
		'
		'_WaveLenCombo_1
		'
		Me._WaveLenCombo_1.BackColor = System.Drawing.SystemColors.Window
		Me._WaveLenCombo_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._WaveLenCombo_1.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._WaveLenCombo_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WaveLenCombo_1.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WaveLenCombo.SetIndex(Me._WaveLenCombo_1, CType(1, Short))
		Me._WaveLenCombo_1.Location = New System.Drawing.Point(110, 188)
		Me._WaveLenCombo_1.Name = "_WaveLenCombo_1"
		Me._WaveLenCombo_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WaveLenCombo_1.Size = New System.Drawing.Size(192, 23)
		Me._WaveLenCombo_1.TabIndex = 2
		Me._WaveLenCombo_1.Text = "WaveLenCombo"
		'
		'_WaveLenCombo_0
		'
		Me._WaveLenCombo_0.BackColor = System.Drawing.SystemColors.Window
		Me._WaveLenCombo_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._WaveLenCombo_0.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._WaveLenCombo_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WaveLenCombo_0.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WaveLenCombo.SetIndex(Me._WaveLenCombo_0, CType(0, Short))
		Me._WaveLenCombo_0.Location = New System.Drawing.Point(110, 158)
		Me._WaveLenCombo_0.Name = "_WaveLenCombo_0"
		Me._WaveLenCombo_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WaveLenCombo_0.Size = New System.Drawing.Size(192, 23)
		Me._WaveLenCombo_0.TabIndex = 1
		Me._WaveLenCombo_0.Text = "WaveLenCombo"
		'
		'_WaveWgtBox_0
		'
		Me._WaveWgtBox_0.AcceptsReturn = True
		Me._WaveWgtBox_0.BackColor = System.Drawing.SystemColors.Window
		Me._WaveWgtBox_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._WaveWgtBox_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._WaveWgtBox_0.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.WaveWgtBox.SetIndex(Me._WaveWgtBox_0, CType(0, Short))
		Me._WaveWgtBox_0.Location = New System.Drawing.Point(320, 158)
		Me._WaveWgtBox_0.MaxLength = 0
		Me._WaveWgtBox_0.Name = "_WaveWgtBox_0"
		Me._WaveWgtBox_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._WaveWgtBox_0.Size = New System.Drawing.Size(112, 22)
		Me._WaveWgtBox_0.TabIndex = 6
		Me._WaveWgtBox_0.Text = "WaveWgtBox"
		'
		'CancelButton_Renamed
		'
		Me.CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
		Me.CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CancelButton_Renamed.Location = New System.Drawing.Point(343, 453)
		Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
		Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CancelButton_Renamed.Size = New System.Drawing.Size(134, 48)
		Me.CancelButton_Renamed.TabIndex = 19
		Me.CancelButton_Renamed.Text = "閉じる(取消)"
		Me.CancelButton_Renamed.UseVisualStyleBackColor = False
		'
		'SetteiButton
		'
		Me.SetteiButton.BackColor = System.Drawing.SystemColors.Control
		Me.SetteiButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.SetteiButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SetteiButton.Location = New System.Drawing.Point(173, 453)
		Me.SetteiButton.Name = "SetteiButton"
		Me.SetteiButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SetteiButton.Size = New System.Drawing.Size(129, 48)
		Me.SetteiButton.TabIndex = 18
		Me.SetteiButton.Text = "設 定"
		Me.SetteiButton.UseVisualStyleBackColor = False
		'
		'RefSphereImgPosBox
		'
		Me.RefSphereImgPosBox.BackColor = System.Drawing.SystemColors.Window
		Me.RefSphereImgPosBox.Cursor = System.Windows.Forms.Cursors.Default
		Me.RefSphereImgPosBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.RefSphereImgPosBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RefSphereImgPosBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.RefSphereImgPosBox.Location = New System.Drawing.Point(210, 348)
		Me.RefSphereImgPosBox.Name = "RefSphereImgPosBox"
		Me.RefSphereImgPosBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RefSphereImgPosBox.Size = New System.Drawing.Size(302, 23)
		Me.RefSphereImgPosBox.TabIndex = 15
		'
		'Label13
		'
		Me.Label13.BackColor = System.Drawing.SystemColors.Window
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(12, 385)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(208, 53)
		Me.Label13.TabIndex = 37
		Me.Label13.Text = "入射光の開口比率座標の定義　(上記'標準'の入射光線照準モードに適用)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		'
		'Label12
		'
		Me.Label12.BackColor = System.Drawing.SystemColors.Window
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label12.Location = New System.Drawing.Point(440, 138)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(82, 22)
		Me.Label12.TabIndex = 31
		Me.Label12.Text = "収差描画色"
		Me.Label12.Visible = False
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.BackColor = System.Drawing.SystemColors.Window
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(30, 49)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(52, 15)
		Me.Label7.TabIndex = 30
		Me.Label7.Text = "波長数"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Window
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(340, 138)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(52, 22)
		Me.Label5.TabIndex = 28
		Me.Label5.Text = "荷重"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Window
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(140, 138)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(131, 22)
		Me.Label4.TabIndex = 27
		Me.Label4.Text = "波長(ﾐｸﾛﾝ単位)"
		'
		'_Label3_4
		'
		Me._Label3_4.BackColor = System.Drawing.SystemColors.Window
		Me._Label3_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label3_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.SetIndex(Me._Label3_4, CType(4, Short))
		Me._Label3_4.Location = New System.Drawing.Point(40, 278)
		Me._Label3_4.Name = "_Label3_4"
		Me._Label3_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label3_4.Size = New System.Drawing.Size(22, 22)
		Me._Label3_4.TabIndex = 26
		Me._Label3_4.Text = "5"
		'
		'_Label3_3
		'
		Me._Label3_3.BackColor = System.Drawing.SystemColors.Window
		Me._Label3_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label3_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.SetIndex(Me._Label3_3, CType(3, Short))
		Me._Label3_3.Location = New System.Drawing.Point(40, 248)
		Me._Label3_3.Name = "_Label3_3"
		Me._Label3_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label3_3.Size = New System.Drawing.Size(22, 22)
		Me._Label3_3.TabIndex = 25
		Me._Label3_3.Text = "4"
		'
		'_Label3_2
		'
		Me._Label3_2.BackColor = System.Drawing.SystemColors.Window
		Me._Label3_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label3_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.SetIndex(Me._Label3_2, CType(2, Short))
		Me._Label3_2.Location = New System.Drawing.Point(40, 218)
		Me._Label3_2.Name = "_Label3_2"
		Me._Label3_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label3_2.Size = New System.Drawing.Size(22, 22)
		Me._Label3_2.TabIndex = 24
		Me._Label3_2.Text = "3"
		'
		'_Label3_1
		'
		Me._Label3_1.BackColor = System.Drawing.SystemColors.Window
		Me._Label3_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label3_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.SetIndex(Me._Label3_1, CType(1, Short))
		Me._Label3_1.Location = New System.Drawing.Point(40, 188)
		Me._Label3_1.Name = "_Label3_1"
		Me._Label3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label3_1.Size = New System.Drawing.Size(22, 22)
		Me._Label3_1.TabIndex = 23
		Me._Label3_1.Text = "2"
		'
		'_Label3_0
		'
		Me._Label3_0.BackColor = System.Drawing.SystemColors.Window
		Me._Label3_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label3_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.SetIndex(Me._Label3_0, CType(0, Short))
		Me._Label3_0.Location = New System.Drawing.Point(40, 158)
		Me._Label3_0.Name = "_Label3_0"
		Me._Label3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label3_0.Size = New System.Drawing.Size(22, 22)
		Me._Label3_0.TabIndex = 22
		Me._Label3_0.Text = "1"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Window
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(20, 138)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(82, 22)
		Me.Label2.TabIndex = 21
		Me.Label2.Text = "波長No."
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Window
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(11, 348)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(193, 22)
		Me.Label1.TabIndex = 20
		Me.Label1.Text = "像側参照球面位置の指定"
		'
		'MainMenu1
		'
		Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Close_Renamed, Me.Help})
		Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
		Me.MainMenu1.Name = "MainMenu1"
		Me.MainMenu1.Size = New System.Drawing.Size(643, 24)
		Me.MainMenu1.TabIndex = 38
		'
		'Close_Renamed
		'
		Me.Close_Renamed.Name = "Close_Renamed"
		Me.Close_Renamed.Size = New System.Drawing.Size(56, 20)
		Me.Close_Renamed.Text = "閉じる"
		'
		'Help
		'
		Me.Help.Name = "Help"
		Me.Help.Size = New System.Drawing.Size(54, 20)
		Me.Help.Text = "ヘルプ"
		'
		'RayAimingModeLabel
		'
		Me.RayAimingModeLabel.BackColor = System.Drawing.SystemColors.Window
		Me.RayAimingModeLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.RayAimingModeLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RayAimingModeLabel.Location = New System.Drawing.Point(11, 317)
		Me.RayAimingModeLabel.Name = "RayAimingModeLabel"
		Me.RayAimingModeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayAimingModeLabel.Size = New System.Drawing.Size(202, 19)
		Me.RayAimingModeLabel.TabIndex = 39
		Me.RayAimingModeLabel.Text = "入射光線照準モード"
		'
		'RayAimingButton1
		'
		Me.RayAimingButton1.BackColor = System.Drawing.SystemColors.Window
		Me.RayAimingButton1.Cursor = System.Windows.Forms.Cursors.Default
		Me.RayAimingButton1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RayAimingButton1.Location = New System.Drawing.Point(166, 12)
		Me.RayAimingButton1.Name = "RayAimingButton1"
		Me.RayAimingButton1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayAimingButton1.Size = New System.Drawing.Size(113, 19)
		Me.RayAimingButton1.TabIndex = 12
		Me.RayAimingButton1.Text = "広角"
		Me.RayAimingButton1.UseVisualStyleBackColor = False
		'
		'RayAimingButton0
		'
		Me.RayAimingButton0.BackColor = System.Drawing.SystemColors.Window
		Me.RayAimingButton0.Checked = True
		Me.RayAimingButton0.Cursor = System.Windows.Forms.Cursors.Default
		Me.RayAimingButton0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RayAimingButton0.Location = New System.Drawing.Point(20, 12)
		Me.RayAimingButton0.Name = "RayAimingButton0"
		Me.RayAimingButton0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RayAimingButton0.Size = New System.Drawing.Size(134, 19)
		Me.RayAimingButton0.TabIndex = 11
		Me.RayAimingButton0.TabStop = True
		Me.RayAimingButton0.Text = "標準"
		Me.RayAimingButton0.UseVisualStyleBackColor = False
		'
		'GroupBox1
		'
		Me.GroupBox1.BackColor = System.Drawing.SystemColors.Window
		Me.GroupBox1.Controls.Add(Me.RayAimingButton1)
		Me.GroupBox1.Controls.Add(Me.RayAimingButton0)
		Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupBox1.Location = New System.Drawing.Point(210, 306)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupBox1.Size = New System.Drawing.Size(292, 35)
		Me.GroupBox1.TabIndex = 40
		Me.GroupBox1.TabStop = False
		'
		'comment
		'
		Me.comment.AutoSize = True
		Me.comment.BackColor = System.Drawing.SystemColors.Window
		Me.comment.Cursor = System.Windows.Forms.Cursors.Default
		Me.comment.ForeColor = System.Drawing.Color.Blue
		Me.comment.Location = New System.Drawing.Point(20, 90)
		Me.comment.Name = "comment"
		Me.comment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comment.Size = New System.Drawing.Size(535, 30)
		Me.comment.TabIndex = 42
		Me.comment.Text = "(注意)自動補正でアッベ数NVを変数にする場合は、波長数が3以上で、波長は順にｄ" & _
		",F,C" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " またはe,F',C'が前提です。"
		'
		'General
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.ClientSize = New System.Drawing.Size(643, 538)
		Me.Controls.Add(Me.comment)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.RayAimingModeLabel)
		Me.Controls.Add(Me.IAplanatic)
		Me.Controls.Add(Me._WvColorBox_4)
		Me.Controls.Add(Me._WvColorBox_3)
		Me.Controls.Add(Me._WvColorBox_2)
		Me.Controls.Add(Me._WvColorBox_1)
		Me.Controls.Add(Me._WvColorBox_0)
		Me.Controls.Add(Me.NwaveBox)
		Me.Controls.Add(Me._WaveWgtBox_4)
		Me.Controls.Add(Me._WaveWgtBox_3)
		Me.Controls.Add(Me._WaveWgtBox_2)
		Me.Controls.Add(Me._WaveWgtBox_1)
		Me.Controls.Add(Me._WaveLenCombo_4)
		Me.Controls.Add(Me._WaveLenCombo_3)
		Me.Controls.Add(Me._WaveLenCombo_2)
		Me.Controls.Add(Me._WaveLenCombo_1)
		Me.Controls.Add(Me._WaveLenCombo_0)
		Me.Controls.Add(Me._WaveWgtBox_0)
		Me.Controls.Add(Me.CancelButton_Renamed)
		Me.Controls.Add(Me.SetteiButton)
		Me.Controls.Add(Me.RefSphereImgPosBox)
		Me.Controls.Add(Me.Label13)
		Me.Controls.Add(Me.Label12)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me._Label3_4)
		Me.Controls.Add(Me._Label3_3)
		Me.Controls.Add(Me._Label3_2)
		Me.Controls.Add(Me._Label3_1)
		Me.Controls.Add(Me._Label3_0)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.MainMenu1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(10, 63)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(649, 502)
		Me.Name = "General"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.Text = "評価条件の設定"
		Me.IAplanatic.ResumeLayout(False)
		CType(Me.Label3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.WaveLenCombo, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.WaveWgtBox, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.WvColorBox, System.ComponentModel.ISupportInitialize).EndInit()
		Me.MainMenu1.ResumeLayout(False)
		Me.MainMenu1.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Public WithEvents RayAimingModeLabel As System.Windows.Forms.Label
    Public WithEvents RayAimingButton1 As System.Windows.Forms.RadioButton
    Public WithEvents RayAimingButton0 As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents comment As System.Windows.Forms.Label
#End Region 
End Class
