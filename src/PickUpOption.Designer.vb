<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class PickUpOption
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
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
	Public WithEvents iSurfBox As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Close_Renamed As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です
	'Windows フォーム デザイナを使用して変更できます。  コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PickUpOption))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SetteiButton = New System.Windows.Forms.Button()
        Me.CancelButton_Renamed = New System.Windows.Forms.Button()
        Me.iSurfBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.Close_Renamed = New System.Windows.Forms.ToolStripMenuItem()
        Me.Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Reset = New System.Windows.Forms.Button()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SetteiButton
        '
        Me.SetteiButton.BackColor = System.Drawing.SystemColors.Control
        Me.SetteiButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SetteiButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SetteiButton.Location = New System.Drawing.Point(29, 190)
        Me.SetteiButton.Name = "SetteiButton"
        Me.SetteiButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SetteiButton.Size = New System.Drawing.Size(102, 32)
        Me.SetteiButton.TabIndex = 1
        Me.SetteiButton.Text = "設  定"
        Me.SetteiButton.UseVisualStyleBackColor = False
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(270, 190)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(102, 32)
        Me.CancelButton_Renamed.TabIndex = 3
        Me.CancelButton_Renamed.Text = "キャンセル"
        Me.CancelButton_Renamed.UseVisualStyleBackColor = False
        '
        'iSurfBox
        '
        Me.iSurfBox.AcceptsReturn = True
        Me.iSurfBox.BackColor = System.Drawing.SystemColors.Window
        Me.iSurfBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.iSurfBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.iSurfBox.Location = New System.Drawing.Point(230, 145)
        Me.iSurfBox.MaxLength = 0
        Me.iSurfBox.Name = "iSurfBox"
        Me.iSurfBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.iSurfBox.Size = New System.Drawing.Size(142, 22)
        Me.iSurfBox.TabIndex = 0
        Me.iSurfBox.Text = "iSurfBox"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(40, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(322, 55)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "下記面番号の入力はEnterキーで確定します。"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(40, 145)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(106, 15)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "参照する面番号"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(192, 22)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "第 i 面のピックアップ指定"
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Close_Renamed, Me.Help})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(390, 24)
        Me.MainMenu1.TabIndex = 6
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
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'Reset
        '
        Me.Reset.BackColor = System.Drawing.SystemColors.Control
        Me.Reset.Location = New System.Drawing.Point(153, 190)
        Me.Reset.Name = "Reset"
        Me.Reset.Size = New System.Drawing.Size(97, 32)
        Me.Reset.TabIndex = 2
        Me.Reset.Text = "解　除"
        Me.Reset.UseVisualStyleBackColor = False
        '
        'PickUpOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(390, 261)
        Me.Controls.Add(Me.Reset)
        Me.Controls.Add(Me.SetteiButton)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Controls.Add(Me.iSurfBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(10, 63)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(396, 291)
        Me.Name = "PickUpOption"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "ピックアップオプション"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Reset As System.Windows.Forms.Button
#End Region
End Class
