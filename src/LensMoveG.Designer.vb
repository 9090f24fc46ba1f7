<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LensMoveG
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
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
	Public WithEvents MoveP As System.Windows.Forms.PictureBox
	Public WithEvents CloseMovG As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents EFLup As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents EFLdown As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents EFLorie As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents Copy As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()>
	 Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LensMoveG))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me.MoveP = New System.Windows.Forms.PictureBox()
Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
Me.CloseMovG = New System.Windows.Forms.ToolStripMenuItem()
Me.EFLorie = New System.Windows.Forms.ToolStripMenuItem()
Me.EFLup = New System.Windows.Forms.ToolStripMenuItem()
Me.EFLdown = New System.Windows.Forms.ToolStripMenuItem()
Me.Copy = New System.Windows.Forms.ToolStripMenuItem()
CType(Me.MoveP, System.ComponentModel.ISupportInitialize).BeginInit()
Me.MainMenu1.SuspendLayout()
Me.SuspendLayout()
'
'MoveP
'
Me.MoveP.BackColor = System.Drawing.SystemColors.Window
Me.MoveP.Cursor = System.Windows.Forms.Cursors.Default
Me.MoveP.ErrorImage = Nothing
Me.MoveP.ForeColor = System.Drawing.SystemColors.ControlText
Me.MoveP.InitialImage = Nothing
Me.MoveP.Location = New System.Drawing.Point(0, 31)
Me.MoveP.Name = "MoveP"
Me.MoveP.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.MoveP.Size = New System.Drawing.Size(1942, 1102)
Me.MoveP.TabIndex = 0
Me.MoveP.TabStop = False
'
'MainMenu1
'
Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseMovG, Me.EFLorie, Me.Copy})
Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
Me.MainMenu1.Name = "MainMenu1"
Me.MainMenu1.Size = New System.Drawing.Size(1924, 24)
Me.MainMenu1.TabIndex = 1
'
'CloseMovG
'
Me.CloseMovG.Name = "CloseMovG"
Me.CloseMovG.Size = New System.Drawing.Size(56, 20)
Me.CloseMovG.Text = "閉じる"
'
'EFLorie
'
Me.EFLorie.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EFLup, Me.EFLdown})
Me.EFLorie.Name = "EFLorie"
Me.EFLorie.Size = New System.Drawing.Size(73, 20)
Me.EFLorie.Text = "EFL方向"
'
'EFLup
'
Me.EFLup.Name = "EFLup"
Me.EFLup.Size = New System.Drawing.Size(119, 26)
Me.EFLup.Text = "EFL↑"
'
'EFLdown
'
Me.EFLdown.Name = "EFLdown"
Me.EFLdown.Size = New System.Drawing.Size(119, 26)
Me.EFLdown.Text = "EFL↓"
'
'Copy
'
Me.Copy.Name = "Copy"
Me.Copy.Size = New System.Drawing.Size(52, 20)
Me.Copy.Text = "コピー"
'
'LensMoveG
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.SystemColors.Window
Me.ClientSize = New System.Drawing.Size(1924, 1057)
Me.Controls.Add(Me.MoveP)
Me.Controls.Add(Me.MainMenu1)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.Location = New System.Drawing.Point(14, 62)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.Name = "LensMoveG"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
Me.Text = "ズーム系のレンズ群移動"
CType(Me.MoveP, System.ComponentModel.ISupportInitialize).EndInit()
Me.MainMenu1.ResumeLayout(false)
Me.MainMenu1.PerformLayout
Me.ResumeLayout(false)
Me.PerformLayout
End Sub
#End Region
End Class
