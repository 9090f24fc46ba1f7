<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RayTraceDialog
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form は dispose をオーバーライドして、コンポーネント一覧をクリーンアップします。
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
	Public WithEvents RayObjZ As System.Windows.Forms.TextBox
	Public WithEvents CloseButton As System.Windows.Forms.Button
	Public WithEvents ExeButton As System.Windows.Forms.Button
	Public WithEvents WaveNbr As System.Windows.Forms.TextBox
	Public WithEvents RayRefY As System.Windows.Forms.TextBox
	Public WithEvents RayRefX As System.Windows.Forms.TextBox
	Public WithEvents RefSurfNbr As System.Windows.Forms.TextBox
	Public WithEvents RayObjY As System.Windows.Forms.TextBox
	Public WithEvents RayObjX As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents ObjZLabel As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents ObjYLabel As System.Windows.Forms.Label
	Public WithEvents ObjXLabel As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更可能です。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RayTraceDialog))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RayObjZ = New System.Windows.Forms.TextBox
        Me.CloseButton = New System.Windows.Forms.Button
        Me.ExeButton = New System.Windows.Forms.Button
        Me.WaveNbr = New System.Windows.Forms.TextBox
        Me.RayRefY = New System.Windows.Forms.TextBox
        Me.RayRefX = New System.Windows.Forms.TextBox
        Me.RefSurfNbr = New System.Windows.Forms.TextBox
        Me.RayObjY = New System.Windows.Forms.TextBox
        Me.RayObjX = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ObjZLabel = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ObjYLabel = New System.Windows.Forms.Label
        Me.ObjXLabel = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.CloseMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RayObjZ
        '
        Me.RayObjZ.AcceptsReturn = True
        Me.RayObjZ.BackColor = System.Drawing.SystemColors.Window
        Me.RayObjZ.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RayObjZ.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RayObjZ.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.RayObjZ.Location = New System.Drawing.Point(360, 114)
        Me.RayObjZ.MaxLength = 0
        Me.RayObjZ.Name = "RayObjZ"
        Me.RayObjZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RayObjZ.Size = New System.Drawing.Size(142, 22)
        Me.RayObjZ.TabIndex = 2
        Me.RayObjZ.Visible = False
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
        Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Location = New System.Drawing.Point(340, 280)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseButton.Size = New System.Drawing.Size(102, 42)
        Me.CloseButton.TabIndex = 8
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'ExeButton
        '
        Me.ExeButton.BackColor = System.Drawing.SystemColors.Control
        Me.ExeButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExeButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExeButton.Location = New System.Drawing.Point(180, 280)
        Me.ExeButton.Name = "ExeButton"
        Me.ExeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExeButton.Size = New System.Drawing.Size(112, 42)
        Me.ExeButton.TabIndex = 7
        Me.ExeButton.Text = "実行"
        Me.ExeButton.UseVisualStyleBackColor = False
        '
        'WaveNbr
        '
        Me.WaveNbr.AcceptsReturn = True
        Me.WaveNbr.BackColor = System.Drawing.SystemColors.Window
        Me.WaveNbr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WaveNbr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WaveNbr.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.WaveNbr.Location = New System.Drawing.Point(460, 230)
        Me.WaveNbr.MaxLength = 0
        Me.WaveNbr.Name = "WaveNbr"
        Me.WaveNbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WaveNbr.Size = New System.Drawing.Size(112, 22)
        Me.WaveNbr.TabIndex = 6
        '
        'RayRefY
        '
        Me.RayRefY.AcceptsReturn = True
        Me.RayRefY.BackColor = System.Drawing.SystemColors.Window
        Me.RayRefY.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RayRefY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RayRefY.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.RayRefY.Location = New System.Drawing.Point(30, 230)
        Me.RayRefY.MaxLength = 0
        Me.RayRefY.Name = "RayRefY"
        Me.RayRefY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RayRefY.Size = New System.Drawing.Size(192, 22)
        Me.RayRefY.TabIndex = 4
        '
        'RayRefX
        '
        Me.RayRefX.AcceptsReturn = True
        Me.RayRefX.BackColor = System.Drawing.SystemColors.Window
        Me.RayRefX.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RayRefX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RayRefX.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.RayRefX.Location = New System.Drawing.Point(240, 230)
        Me.RayRefX.MaxLength = 0
        Me.RayRefX.Name = "RayRefX"
        Me.RayRefX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RayRefX.Size = New System.Drawing.Size(202, 22)
        Me.RayRefX.TabIndex = 5
        '
        'RefSurfNbr
        '
        Me.RefSurfNbr.AcceptsReturn = True
        Me.RefSurfNbr.BackColor = System.Drawing.SystemColors.Window
        Me.RefSurfNbr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RefSurfNbr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RefSurfNbr.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.RefSurfNbr.Location = New System.Drawing.Point(510, 114)
        Me.RefSurfNbr.MaxLength = 0
        Me.RefSurfNbr.Name = "RefSurfNbr"
        Me.RefSurfNbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RefSurfNbr.Size = New System.Drawing.Size(62, 22)
        Me.RefSurfNbr.TabIndex = 3
        Me.RefSurfNbr.Visible = False
        '
        'RayObjY
        '
        Me.RayObjY.AcceptsReturn = True
        Me.RayObjY.BackColor = System.Drawing.SystemColors.Window
        Me.RayObjY.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RayObjY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RayObjY.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.RayObjY.Location = New System.Drawing.Point(30, 114)
        Me.RayObjY.MaxLength = 0
        Me.RayObjY.Name = "RayObjY"
        Me.RayObjY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RayObjY.Size = New System.Drawing.Size(152, 22)
        Me.RayObjY.TabIndex = 0
        '
        'RayObjX
        '
        Me.RayObjX.AcceptsReturn = True
        Me.RayObjX.BackColor = System.Drawing.SystemColors.Window
        Me.RayObjX.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RayObjX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RayObjX.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.RayObjX.Location = New System.Drawing.Point(200, 114)
        Me.RayObjX.MaxLength = 0
        Me.RayObjX.Name = "RayObjX"
        Me.RayObjX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RayObjX.Size = New System.Drawing.Size(142, 22)
        Me.RayObjX.TabIndex = 1
        Me.RayObjX.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(30, 150)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(542, 52)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Label2"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(27, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(542, 39)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Label1"
        '
        'ObjZLabel
        '
        Me.ObjZLabel.AutoSize = True
        Me.ObjZLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ObjZLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ObjZLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjZLabel.Location = New System.Drawing.Point(370, 94)
        Me.ObjZLabel.Name = "ObjZLabel"
        Me.ObjZLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjZLabel.Size = New System.Drawing.Size(80, 15)
        Me.ObjZLabel.TabIndex = 15
        Me.ObjZLabel.Text = "物点座標 ｚ"
        Me.ObjZLabel.Visible = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Window
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(470, 210)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(122, 22)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "波長番号"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(40, 210)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(182, 32)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Y開口比率座標"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(250, 210)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(192, 22)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "X開口比率座標"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(510, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(122, 22)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "参照面番号"
        Me.Label3.Visible = False
        '
        'ObjYLabel
        '
        Me.ObjYLabel.AutoSize = True
        Me.ObjYLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ObjYLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ObjYLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjYLabel.Location = New System.Drawing.Point(40, 94)
        Me.ObjYLabel.Name = "ObjYLabel"
        Me.ObjYLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjYLabel.Size = New System.Drawing.Size(61, 15)
        Me.ObjYLabel.TabIndex = 10
        Me.ObjYLabel.Text = "Y物体高"
        '
        'ObjXLabel
        '
        Me.ObjXLabel.AutoSize = True
        Me.ObjXLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ObjXLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ObjXLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjXLabel.Location = New System.Drawing.Point(210, 94)
        Me.ObjXLabel.Name = "ObjXLabel"
        Me.ObjXLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjXLabel.Size = New System.Drawing.Size(80, 15)
        Me.ObjXLabel.TabIndex = 9
        Me.ObjXLabel.Text = "物点座標 ｘ"
        Me.ObjXLabel.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseMenu, Me.HelpMenu})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(615, 24)
        Me.MenuStrip1.TabIndex = 18
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'CloseMenu
        '
        Me.CloseMenu.Name = "CloseMenu"
        Me.CloseMenu.Size = New System.Drawing.Size(56, 20)
        Me.CloseMenu.Text = "閉じる"
        '
        'HelpMenu
        '
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Size = New System.Drawing.Size(54, 20)
        Me.HelpMenu.Text = "ヘルプ"
        '
        'RayTraceDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(615, 345)
        Me.Controls.Add(Me.RayObjZ)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ExeButton)
        Me.Controls.Add(Me.WaveNbr)
        Me.Controls.Add(Me.RayRefY)
        Me.Controls.Add(Me.RayRefX)
        Me.Controls.Add(Me.RefSurfNbr)
        Me.Controls.Add(Me.RayObjY)
        Me.Controls.Add(Me.RayObjX)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ObjZLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ObjYLabel)
        Me.Controls.Add(Me.ObjXLabel)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 28)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(621, 375)
        Me.Name = "RayTraceDialog"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "光線追跡"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents CloseMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenu As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
