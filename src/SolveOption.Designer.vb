<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class SolveOption
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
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
	Public WithEvents SetteiButton As System.Windows.Forms.Button
	Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
	Public WithEvents EntryNbrBox As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents MIdashiLabel As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Close_Renamed As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SolveOption))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
Me.SetteiButton = New System.Windows.Forms.Button
Me.CancelButton_Renamed = New System.Windows.Forms.Button
Me.EntryNbrBox = New System.Windows.Forms.TextBox
Me.Label2 = New System.Windows.Forms.Label
Me.MIdashiLabel = New System.Windows.Forms.Label
Me.Label1 = New System.Windows.Forms.Label
Me.MainMenu1 = New System.Windows.Forms.MenuStrip
Me.Close_Renamed = New System.Windows.Forms.ToolStripMenuItem
Me.Help = New System.Windows.Forms.ToolStripMenuItem
Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(components)
Me.Reset = New System.Windows.Forms.Button
Me.MainMenu1.SuspendLayout()
Me.SuspendLayout()
'
'SetteiButton
'
SetteiButton.BackColor = System.Drawing.SystemColors.Control
SetteiButton.Cursor = System.Windows.Forms.Cursors.Default
SetteiButton.ForeColor = System.Drawing.SystemColors.ControlText
SetteiButton.Location = New System.Drawing.Point(29, 312)
SetteiButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
SetteiButton.Name = "SetteiButton"
SetteiButton.RightToLeft = System.Windows.Forms.RightToLeft.No
SetteiButton.Size = New System.Drawing.Size(128, 38)
SetteiButton.TabIndex = 1
SetteiButton.Text = "設  定"
SetteiButton.UseVisualStyleBackColor = False
'
'CancelButton_Renamed
'
CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
CancelButton_Renamed.Location = New System.Drawing.Point(342, 312)
CancelButton_Renamed.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
CancelButton_Renamed.Name = "CancelButton_Renamed"
CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
CancelButton_Renamed.Size = New System.Drawing.Size(128, 38)
CancelButton_Renamed.TabIndex = 3
CancelButton_Renamed.Text = "キャンセル"
CancelButton_Renamed.UseVisualStyleBackColor = False
'
'EntryNbrBox
'
EntryNbrBox.AcceptsReturn = True
EntryNbrBox.BackColor = System.Drawing.SystemColors.Window
EntryNbrBox.Cursor = System.Windows.Forms.Cursors.IBeam
EntryNbrBox.ForeColor = System.Drawing.SystemColors.WindowText
EntryNbrBox.Location = New System.Drawing.Point(289, 233)
EntryNbrBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
EntryNbrBox.MaxLength = 0
EntryNbrBox.Name = "EntryNbrBox"
EntryNbrBox.RightToLeft = System.Windows.Forms.RightToLeft.No
EntryNbrBox.Size = New System.Drawing.Size(214, 25)
EntryNbrBox.TabIndex = 0
EntryNbrBox.Text = "EntryNbrBox"
'
'Label2
'
Label2.AutoSize = True
Label2.BackColor = System.Drawing.SystemColors.Window
Label2.Cursor = System.Windows.Forms.Cursors.Default
Label2.ForeColor = System.Drawing.SystemColors.ControlText
Label2.Location = New System.Drawing.Point(38, 236)
Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
Label2.Name = "Label2"
Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
Label2.Size = New System.Drawing.Size(117, 18)
Label2.TabIndex = 6
Label2.Text = "ソルブパラメータ"
'
'MIdashiLabel
'
MIdashiLabel.BackColor = System.Drawing.SystemColors.Window
MIdashiLabel.Cursor = System.Windows.Forms.Cursors.Default
MIdashiLabel.ForeColor = System.Drawing.SystemColors.ControlText
MIdashiLabel.Location = New System.Drawing.Point(25, 60)
MIdashiLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
MIdashiLabel.Name = "MIdashiLabel"
MIdashiLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
MIdashiLabel.Size = New System.Drawing.Size(490, 74)
MIdashiLabel.TabIndex = 4
MIdashiLabel.Text = "第 i 面のソルブ指定"
'
'Label1
'
Label1.BackColor = System.Drawing.SystemColors.Window
Label1.Cursor = System.Windows.Forms.Cursors.Default
Label1.ForeColor = System.Drawing.SystemColors.ControlText
Label1.Location = New System.Drawing.Point(25, 145)
Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
Label1.Name = "Label1"
Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Label1.Size = New System.Drawing.Size(478, 74)
Label1.TabIndex = 5
Label1.Text = "ソルブパラメータはEnterキーで確定します。"
'
'MainMenu1
'
MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Close_Renamed, Help})
MainMenu1.Location = New System.Drawing.Point(0, 0)
MainMenu1.Name = "MainMenu1"
MainMenu1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
MainMenu1.Size = New System.Drawing.Size(528, 33)
MainMenu1.TabIndex = 6
'
'Close_Renamed
'
Close_Renamed.Name = "Close_Renamed"
Close_Renamed.Size = New System.Drawing.Size(73, 29)
Close_Renamed.Text = "閉じる"
'
'Help
'
Help.Name = "Help"
Help.Size = New System.Drawing.Size(72, 29)
Help.Text = "ヘルプ"
'
'ContextMenuStrip1
'
ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
ContextMenuStrip1.Name = "ContextMenuStrip1"
ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
'
'Reset
'
Reset.BackColor = System.Drawing.SystemColors.Control
Reset.Location = New System.Drawing.Point(200, 312)
Reset.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
Reset.Name = "Reset"
Reset.Size = New System.Drawing.Size(114, 38)
Reset.TabIndex = 2
Reset.Text = "解　除"
Reset.UseVisualStyleBackColor = False
'
'SolveOption
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 18.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.AutoSize = True
Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
Me.BackColor = System.Drawing.SystemColors.Window
Me.ClientSize = New System.Drawing.Size(528, 401)
Me.Controls.Add(Me.Reset)
Me.Controls.Add(Me.SetteiButton)
Me.Controls.Add(Me.CancelButton_Renamed)
Me.Controls.Add(Me.EntryNbrBox)
Me.Controls.Add(Me.Label2)
Me.Controls.Add(Me.MIdashiLabel)
Me.Controls.Add(Me.Label1)
Me.Controls.Add(Me.MainMenu1)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.Location = New System.Drawing.Point(10, 63)
Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.MinimumSize = New System.Drawing.Size(530, 426)
Me.Name = "SolveOption"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.ShowInTaskbar = False
Me.Text = "ソルブオプション"
Me.MainMenu1.ResumeLayout(False)
Me.MainMenu1.PerformLayout()
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
	Public WithEvents Reset As System.Windows.Forms.Button
#End Region
End Class
