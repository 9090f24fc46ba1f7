<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EntryDialog
#Region "Windows フォーム デザイナによって生成されたコード "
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
	Public WithEvents EntryNbr3 As System.Windows.Forms.TextBox
	Public WithEvents EntryNbr2 As System.Windows.Forms.TextBox
	Public WithEvents DeleteButton As System.Windows.Forms.Button
	Public WithEvents EntryNbr As System.Windows.Forms.TextBox
	Public WithEvents TojiruButton As System.Windows.Forms.Button
	Public WithEvents SetButton As System.Windows.Forms.Button
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents MidashiLabel As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EntryDialog))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.EntryNbr3 = New System.Windows.Forms.TextBox
        Me.EntryNbr2 = New System.Windows.Forms.TextBox
        Me.DeleteButton = New System.Windows.Forms.Button
        Me.EntryNbr = New System.Windows.Forms.TextBox
        Me.TojiruButton = New System.Windows.Forms.Button
        Me.SetButton = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.MidashiLabel = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.HelpButton = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'EntryNbr3
        '
        Me.EntryNbr3.AcceptsReturn = True
        Me.EntryNbr3.BackColor = System.Drawing.SystemColors.Window
        Me.EntryNbr3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EntryNbr3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EntryNbr3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EntryNbr3.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.EntryNbr3.Location = New System.Drawing.Point(350, 120)
        Me.EntryNbr3.MaxLength = 0
        Me.EntryNbr3.Name = "EntryNbr3"
        Me.EntryNbr3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EntryNbr3.Size = New System.Drawing.Size(142, 22)
        Me.EntryNbr3.TabIndex = 2
        Me.EntryNbr3.Visible = False
        '
        'EntryNbr2
        '
        Me.EntryNbr2.AcceptsReturn = True
        Me.EntryNbr2.BackColor = System.Drawing.SystemColors.Window
        Me.EntryNbr2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EntryNbr2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EntryNbr2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EntryNbr2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.EntryNbr2.Location = New System.Drawing.Point(190, 120)
        Me.EntryNbr2.MaxLength = 0
        Me.EntryNbr2.Name = "EntryNbr2"
        Me.EntryNbr2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EntryNbr2.Size = New System.Drawing.Size(142, 22)
        Me.EntryNbr2.TabIndex = 1
        Me.EntryNbr2.Visible = False
        '
        'DeleteButton
        '
        Me.DeleteButton.BackColor = System.Drawing.SystemColors.Control
        Me.DeleteButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.DeleteButton.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DeleteButton.Location = New System.Drawing.Point(148, 180)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DeleteButton.Size = New System.Drawing.Size(102, 32)
        Me.DeleteButton.TabIndex = 4
        Me.DeleteButton.Text = "削除"
        Me.DeleteButton.UseVisualStyleBackColor = False
        Me.DeleteButton.Visible = False
        '
        'EntryNbr
        '
        Me.EntryNbr.AcceptsReturn = True
        Me.EntryNbr.BackColor = System.Drawing.SystemColors.Window
        Me.EntryNbr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EntryNbr.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EntryNbr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EntryNbr.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.EntryNbr.Location = New System.Drawing.Point(30, 120)
        Me.EntryNbr.MaxLength = 0
        Me.EntryNbr.Name = "EntryNbr"
        Me.EntryNbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EntryNbr.Size = New System.Drawing.Size(142, 22)
        Me.EntryNbr.TabIndex = 0
        '
        'TojiruButton
        '
        Me.TojiruButton.BackColor = System.Drawing.SystemColors.Control
        Me.TojiruButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.TojiruButton.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TojiruButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TojiruButton.Location = New System.Drawing.Point(269, 180)
        Me.TojiruButton.Name = "TojiruButton"
        Me.TojiruButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TojiruButton.Size = New System.Drawing.Size(102, 32)
        Me.TojiruButton.TabIndex = 5
        Me.TojiruButton.Text = "閉じる"
        Me.TojiruButton.UseVisualStyleBackColor = False
        '
        'SetButton
        '
        Me.SetButton.BackColor = System.Drawing.SystemColors.Control
        Me.SetButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SetButton.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SetButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SetButton.Location = New System.Drawing.Point(30, 180)
        Me.SetButton.Name = "SetButton"
        Me.SetButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SetButton.Size = New System.Drawing.Size(102, 32)
        Me.SetButton.TabIndex = 3
        Me.SetButton.Text = "実行"
        Me.SetButton.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(360, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(102, 22)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Label4"
        Me.Label4.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(200, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(102, 22)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Label3"
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(40, 100)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(102, 22)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'MidashiLabel
        '
        Me.MidashiLabel.BackColor = System.Drawing.SystemColors.Window
        Me.MidashiLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.MidashiLabel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MidashiLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.MidashiLabel.Location = New System.Drawing.Point(10, 10)
        Me.MidashiLabel.Name = "MidashiLabel"
        Me.MidashiLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MidashiLabel.Size = New System.Drawing.Size(342, 32)
        Me.MidashiLabel.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(20, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(279, 15)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "セットしたい倍率を指定してください"
        '
        'HelpButton
        '
        Me.HelpButton.BackColor = System.Drawing.SystemColors.Control
        Me.HelpButton.Enabled = False
        Me.HelpButton.Location = New System.Drawing.Point(389, 182)
        Me.HelpButton.Name = "HelpButton"
        Me.HelpButton.Size = New System.Drawing.Size(93, 29)
        Me.HelpButton.TabIndex = 11
        Me.HelpButton.Text = "ヘルプ [F1]"
        Me.HelpButton.UseVisualStyleBackColor = False
        Me.HelpButton.Visible = False
        '
        'EntryDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(523, 235)
        Me.Controls.Add(Me.HelpButton)
        Me.Controls.Add(Me.EntryNbr3)
        Me.Controls.Add(Me.EntryNbr2)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.EntryNbr)
        Me.Controls.Add(Me.TojiruButton)
        Me.Controls.Add(Me.SetButton)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.MidashiLabel)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(100, 150)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(529, 265)
        Me.Name = "EntryDialog"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "倍率調整"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpButton As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
#End Region
End Class
