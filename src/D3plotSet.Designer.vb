<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class D3plotSet
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントのクリーンアップを実行するために dispose をオーバーライドします。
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
	Public WithEvents D3AxisOption1 As System.Windows.Forms.RadioButton
	Public WithEvents D3AxisOption2 As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents MwireThick As System.Windows.Forms.TextBox
	Public WithEvents NwireThick As System.Windows.Forms.TextBox
	Public WithEvents ColorDispOption2 As System.Windows.Forms.RadioButton
	Public WithEvents ColorDispOption1 As System.Windows.Forms.RadioButton
	Public WithEvents ColorOptionFrame As System.Windows.Forms.GroupBox
	Public WithEvents Mwire As System.Windows.Forms.TextBox
	Public WithEvents Nwire As System.Windows.Forms.TextBox
	Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
	Public WithEvents OKbutton As System.Windows.Forms.Button
	Public WithEvents DataDispOption2 As System.Windows.Forms.RadioButton
	Public WithEvents DataDispOption1 As System.Windows.Forms.RadioButton
	Public WithEvents DataOptionFrame As System.Windows.Forms.GroupBox
	Public WithEvents yBetaBox As System.Windows.Forms.TextBox
	Public WithEvents xAlphaBox As System.Windows.Forms.TextBox
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(D3plotSet))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.D3AxisOption1 = New System.Windows.Forms.RadioButton
		Me.D3AxisOption2 = New System.Windows.Forms.RadioButton
		Me.MwireThick = New System.Windows.Forms.TextBox
		Me.NwireThick = New System.Windows.Forms.TextBox
		Me.ColorOptionFrame = New System.Windows.Forms.GroupBox
		Me.ColorDispOption2 = New System.Windows.Forms.RadioButton
		Me.ColorDispOption1 = New System.Windows.Forms.RadioButton
		Me.Mwire = New System.Windows.Forms.TextBox
		Me.Nwire = New System.Windows.Forms.TextBox
		Me.CancelButton_Renamed = New System.Windows.Forms.Button
		Me.OKbutton = New System.Windows.Forms.Button
		Me.DataOptionFrame = New System.Windows.Forms.GroupBox
		Me.DataDispOption2 = New System.Windows.Forms.RadioButton
		Me.DataDispOption1 = New System.Windows.Forms.RadioButton
		Me.yBetaBox = New System.Windows.Forms.TextBox
		Me.xAlphaBox = New System.Windows.Forms.TextBox
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Frame1.SuspendLayout()
		Me.ColorOptionFrame.SuspendLayout()
		Me.DataOptionFrame.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Window
		Me.Frame1.Controls.Add(Me.D3AxisOption1)
		Me.Frame1.Controls.Add(Me.D3AxisOption2)
		Me.Frame1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(240, 310)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(202, 52)
		Me.Frame1.TabIndex = 9
		Me.Frame1.TabStop = False
		'
		'D3AxisOption1
		'
		Me.D3AxisOption1.BackColor = System.Drawing.SystemColors.Window
		Me.D3AxisOption1.Checked = True
		Me.D3AxisOption1.Cursor = System.Windows.Forms.Cursors.Default
		Me.D3AxisOption1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.D3AxisOption1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.D3AxisOption1.Location = New System.Drawing.Point(20, 20)
		Me.D3AxisOption1.Name = "D3AxisOption1"
		Me.D3AxisOption1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.D3AxisOption1.Size = New System.Drawing.Size(62, 22)
		Me.D3AxisOption1.TabIndex = 10
		Me.D3AxisOption1.TabStop = True
		Me.D3AxisOption1.Text = "する"
		Me.D3AxisOption1.UseVisualStyleBackColor = False
		'
		'D3AxisOption2
		'
		Me.D3AxisOption2.BackColor = System.Drawing.SystemColors.Window
		Me.D3AxisOption2.Cursor = System.Windows.Forms.Cursors.Default
		Me.D3AxisOption2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.D3AxisOption2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.D3AxisOption2.Location = New System.Drawing.Point(100, 20)
		Me.D3AxisOption2.Name = "D3AxisOption2"
		Me.D3AxisOption2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.D3AxisOption2.Size = New System.Drawing.Size(72, 22)
		Me.D3AxisOption2.TabIndex = 11
		Me.D3AxisOption2.TabStop = True
		Me.D3AxisOption2.Text = "しない"
		Me.D3AxisOption2.UseVisualStyleBackColor = False
		'
		'MwireThick
		'
		Me.MwireThick.AcceptsReturn = True
		Me.MwireThick.BackColor = System.Drawing.SystemColors.Window
		Me.MwireThick.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.MwireThick.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.MwireThick.ForeColor = System.Drawing.SystemColors.WindowText
		Me.MwireThick.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.MwireThick.Location = New System.Drawing.Point(280, 180)
		Me.MwireThick.MaxLength = 0
		Me.MwireThick.Name = "MwireThick"
		Me.MwireThick.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MwireThick.Size = New System.Drawing.Size(212, 22)
		Me.MwireThick.TabIndex = 4
		'
		'NwireThick
		'
		Me.NwireThick.AcceptsReturn = True
		Me.NwireThick.BackColor = System.Drawing.SystemColors.Window
		Me.NwireThick.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NwireThick.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.NwireThick.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NwireThick.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.NwireThick.Location = New System.Drawing.Point(280, 220)
		Me.NwireThick.MaxLength = 0
		Me.NwireThick.Name = "NwireThick"
		Me.NwireThick.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NwireThick.Size = New System.Drawing.Size(212, 22)
		Me.NwireThick.TabIndex = 5
		'
		'ColorOptionFrame
		'
		Me.ColorOptionFrame.BackColor = System.Drawing.SystemColors.Window
		Me.ColorOptionFrame.Controls.Add(Me.ColorDispOption2)
		Me.ColorOptionFrame.Controls.Add(Me.ColorDispOption1)
		Me.ColorOptionFrame.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.ColorOptionFrame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ColorOptionFrame.Location = New System.Drawing.Point(240, 360)
		Me.ColorOptionFrame.Name = "ColorOptionFrame"
		Me.ColorOptionFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ColorOptionFrame.Size = New System.Drawing.Size(202, 52)
		Me.ColorOptionFrame.TabIndex = 12
		Me.ColorOptionFrame.TabStop = False
		'
		'ColorDispOption2
		'
		Me.ColorDispOption2.BackColor = System.Drawing.SystemColors.Window
		Me.ColorDispOption2.Checked = True
		Me.ColorDispOption2.Cursor = System.Windows.Forms.Cursors.Default
		Me.ColorDispOption2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.ColorDispOption2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ColorDispOption2.Location = New System.Drawing.Point(100, 20)
		Me.ColorDispOption2.Name = "ColorDispOption2"
		Me.ColorDispOption2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ColorDispOption2.Size = New System.Drawing.Size(82, 22)
		Me.ColorDispOption2.TabIndex = 14
		Me.ColorDispOption2.TabStop = True
		Me.ColorDispOption2.Text = "しない"
		Me.ColorDispOption2.UseVisualStyleBackColor = False
		'
		'ColorDispOption1
		'
		Me.ColorDispOption1.BackColor = System.Drawing.SystemColors.Window
		Me.ColorDispOption1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ColorDispOption1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.ColorDispOption1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ColorDispOption1.Location = New System.Drawing.Point(20, 20)
		Me.ColorDispOption1.Name = "ColorDispOption1"
		Me.ColorDispOption1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ColorDispOption1.Size = New System.Drawing.Size(72, 22)
		Me.ColorDispOption1.TabIndex = 13
		Me.ColorDispOption1.TabStop = True
		Me.ColorDispOption1.Text = "する"
		Me.ColorDispOption1.UseVisualStyleBackColor = False
		'
		'Mwire
		'
		Me.Mwire.AcceptsReturn = True
		Me.Mwire.BackColor = System.Drawing.SystemColors.Window
		Me.Mwire.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mwire.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Mwire.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mwire.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.Mwire.Location = New System.Drawing.Point(280, 100)
		Me.Mwire.MaxLength = 0
		Me.Mwire.Name = "Mwire"
		Me.Mwire.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mwire.Size = New System.Drawing.Size(212, 22)
		Me.Mwire.TabIndex = 2
		'
		'Nwire
		'
		Me.Nwire.AcceptsReturn = True
		Me.Nwire.BackColor = System.Drawing.SystemColors.Window
		Me.Nwire.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nwire.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Nwire.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nwire.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.Nwire.Location = New System.Drawing.Point(280, 140)
		Me.Nwire.MaxLength = 0
		Me.Nwire.Name = "Nwire"
		Me.Nwire.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nwire.Size = New System.Drawing.Size(212, 22)
		Me.Nwire.TabIndex = 3
		'
		'CancelButton_Renamed
		'
		Me.CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
		Me.CancelButton_Renamed.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CancelButton_Renamed.Location = New System.Drawing.Point(290, 440)
		Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
		Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CancelButton_Renamed.Size = New System.Drawing.Size(92, 42)
		Me.CancelButton_Renamed.TabIndex = 16
		Me.CancelButton_Renamed.Text = "閉じる"
		Me.CancelButton_Renamed.UseVisualStyleBackColor = False
		'
		'OKbutton
		'
		Me.OKbutton.BackColor = System.Drawing.SystemColors.Control
		Me.OKbutton.Cursor = System.Windows.Forms.Cursors.Default
		Me.OKbutton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.OKbutton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OKbutton.Location = New System.Drawing.Point(110, 440)
		Me.OKbutton.Name = "OKbutton"
		Me.OKbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OKbutton.Size = New System.Drawing.Size(92, 42)
		Me.OKbutton.TabIndex = 15
		Me.OKbutton.Text = "OK"
		Me.OKbutton.UseVisualStyleBackColor = False
		'
		'DataOptionFrame
		'
		Me.DataOptionFrame.BackColor = System.Drawing.SystemColors.Window
		Me.DataOptionFrame.Controls.Add(Me.DataDispOption2)
		Me.DataOptionFrame.Controls.Add(Me.DataDispOption1)
		Me.DataOptionFrame.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.DataOptionFrame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DataOptionFrame.Location = New System.Drawing.Point(240, 260)
		Me.DataOptionFrame.Name = "DataOptionFrame"
		Me.DataOptionFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataOptionFrame.Size = New System.Drawing.Size(202, 52)
		Me.DataOptionFrame.TabIndex = 6
		Me.DataOptionFrame.TabStop = False
		'
		'DataDispOption2
		'
		Me.DataDispOption2.BackColor = System.Drawing.SystemColors.Window
		Me.DataDispOption2.Cursor = System.Windows.Forms.Cursors.Default
		Me.DataDispOption2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.DataDispOption2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DataDispOption2.Location = New System.Drawing.Point(100, 20)
		Me.DataDispOption2.Name = "DataDispOption2"
		Me.DataDispOption2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataDispOption2.Size = New System.Drawing.Size(72, 22)
		Me.DataDispOption2.TabIndex = 8
		Me.DataDispOption2.TabStop = True
		Me.DataDispOption2.Text = "しない"
		Me.DataDispOption2.UseVisualStyleBackColor = False
		'
		'DataDispOption1
		'
		Me.DataDispOption1.BackColor = System.Drawing.SystemColors.Window
		Me.DataDispOption1.Checked = True
		Me.DataDispOption1.Cursor = System.Windows.Forms.Cursors.Default
		Me.DataDispOption1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.DataDispOption1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DataDispOption1.Location = New System.Drawing.Point(20, 20)
		Me.DataDispOption1.Name = "DataDispOption1"
		Me.DataDispOption1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataDispOption1.Size = New System.Drawing.Size(62, 22)
		Me.DataDispOption1.TabIndex = 7
		Me.DataDispOption1.TabStop = True
		Me.DataDispOption1.Text = "する"
		Me.DataDispOption1.UseVisualStyleBackColor = False
		'
		'yBetaBox
		'
		Me.yBetaBox.AcceptsReturn = True
		Me.yBetaBox.BackColor = System.Drawing.SystemColors.Window
		Me.yBetaBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.yBetaBox.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.yBetaBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.yBetaBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.yBetaBox.Location = New System.Drawing.Point(280, 60)
		Me.yBetaBox.MaxLength = 0
		Me.yBetaBox.Name = "yBetaBox"
		Me.yBetaBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.yBetaBox.Size = New System.Drawing.Size(212, 22)
		Me.yBetaBox.TabIndex = 1
		'
		'xAlphaBox
		'
		Me.xAlphaBox.AcceptsReturn = True
		Me.xAlphaBox.BackColor = System.Drawing.SystemColors.Window
		Me.xAlphaBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.xAlphaBox.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.xAlphaBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.xAlphaBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.xAlphaBox.Location = New System.Drawing.Point(280, 20)
		Me.xAlphaBox.MaxLength = 0
		Me.xAlphaBox.Name = "xAlphaBox"
		Me.xAlphaBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.xAlphaBox.Size = New System.Drawing.Size(212, 22)
		Me.xAlphaBox.TabIndex = 0
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Window
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(30, 330)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(202, 22)
		Me.Label8.TabIndex = 24
		Me.Label8.Text = "座標軸も表示"
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Window
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(30, 220)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(232, 32)
		Me.Label6.TabIndex = 22
		Me.Label6.Text = "x2方向の格子線幅（ピクセル数）"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Window
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(30, 180)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(232, 32)
		Me.Label5.TabIndex = 21
		Me.Label5.Text = "x1方向の格子線幅（ピクセル数）"
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Window
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(30, 380)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(202, 22)
		Me.Label9.TabIndex = 25
		Me.Label9.Text = "カラー表示"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Window
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(30, 140)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(192, 32)
		Me.Label4.TabIndex = 20
		Me.Label4.Text = "x2方向の格子線数"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Window
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(30, 100)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(202, 32)
		Me.Label3.TabIndex = 19
		Me.Label3.Text = "ｘ1方向の格子線数"
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Window
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(30, 280)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(202, 22)
		Me.Label7.TabIndex = 23
		Me.Label7.Text = "データ点も表示"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Window
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(30, 60)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(252, 32)
		Me.Label2.TabIndex = 18
		Me.Label2.Text = "投影表示のF軸回転角（度）"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Window
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(30, 20)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(252, 32)
		Me.Label1.TabIndex = 17
		Me.Label1.Text = "投影表示の x1軸回転角（度）"
		'
		'D3plotSet
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.ClientSize = New System.Drawing.Size(524, 509)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.MwireThick)
		Me.Controls.Add(Me.NwireThick)
		Me.Controls.Add(Me.ColorOptionFrame)
		Me.Controls.Add(Me.Mwire)
		Me.Controls.Add(Me.Nwire)
		Me.Controls.Add(Me.CancelButton_Renamed)
		Me.Controls.Add(Me.OKbutton)
		Me.Controls.Add(Me.DataOptionFrame)
		Me.Controls.Add(Me.yBetaBox)
		Me.Controls.Add(Me.xAlphaBox)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(114, 119)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(530, 542)
		Me.Name = "D3plotSet"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "3D表示指定"
		Me.Frame1.ResumeLayout(False)
		Me.ColorOptionFrame.ResumeLayout(False)
		Me.DataOptionFrame.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
