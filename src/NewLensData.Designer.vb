<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class NewLensData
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
	Public WithEvents NbrWave As System.Windows.Forms.TextBox
	Public WithEvents Cancel_Button As System.Windows.Forms.Button
	Public WithEvents OK_button As System.Windows.Forms.Button
	Public WithEvents DataName As System.Windows.Forms.TextBox
	Public WithEvents NbrData As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewLensData))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me.NbrWave = New System.Windows.Forms.TextBox
Me.Cancel_Button = New System.Windows.Forms.Button
Me.OK_button = New System.Windows.Forms.Button
Me.DataName = New System.Windows.Forms.TextBox
Me.NbrData = New System.Windows.Forms.TextBox
Me.Label3 = New System.Windows.Forms.Label
Me.Label4 = New System.Windows.Forms.Label
Me.Label1 = New System.Windows.Forms.Label
Me.Label2 = New System.Windows.Forms.Label
Me.SuspendLayout()
Me.NbrWave.AcceptsReturn = True
Me.NbrWave.BackColor = System.Drawing.SystemColors.Window
Me.NbrWave.Cursor = System.Windows.Forms.Cursors.IBeam
Me.NbrWave.ForeColor = System.Drawing.SystemColors.WindowText
Me.NbrWave.ImeMode = System.Windows.Forms.ImeMode.Off
Me.NbrWave.Location = New System.Drawing.Point(161, 107)
Me.NbrWave.MaxLength = 4
Me.NbrWave.Name = "NbrWave"
Me.NbrWave.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.NbrWave.Size = New System.Drawing.Size(71, 22)
Me.NbrWave.TabIndex = 2
Me.NbrWave.Text = "NbrWave"
Me.Cancel_Button.BackColor = System.Drawing.SystemColors.Control
Me.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default
Me.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText
Me.Cancel_Button.Location = New System.Drawing.Point(280, 150)
Me.Cancel_Button.Name = "Cancel_Button"
Me.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Cancel_Button.Size = New System.Drawing.Size(112, 42)
Me.Cancel_Button.TabIndex = 4
Me.Cancel_Button.Text = "キャンセル"
Me.Cancel_Button.UseVisualStyleBackColor = False
Me.OK_button.BackColor = System.Drawing.SystemColors.Control
Me.OK_button.Cursor = System.Windows.Forms.Cursors.Default
Me.OK_button.ForeColor = System.Drawing.SystemColors.ControlText
Me.OK_button.Location = New System.Drawing.Point(140, 150)
Me.OK_button.Name = "OK_button"
Me.OK_button.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.OK_button.Size = New System.Drawing.Size(92, 42)
Me.OK_button.TabIndex = 3
Me.OK_button.Text = "OK"
Me.OK_button.UseVisualStyleBackColor = False
Me.DataName.AcceptsReturn = True
Me.DataName.BackColor = System.Drawing.SystemColors.Window
Me.DataName.Cursor = System.Windows.Forms.Cursors.IBeam
Me.DataName.ForeColor = System.Drawing.SystemColors.WindowText
Me.DataName.ImeMode = System.Windows.Forms.ImeMode.Off
Me.DataName.Location = New System.Drawing.Point(161, 20)
Me.DataName.MaxLength = 0
Me.DataName.Name = "DataName"
Me.DataName.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.DataName.Size = New System.Drawing.Size(342, 22)
Me.DataName.TabIndex = 0
Me.DataName.Text = "DataName"
Me.NbrData.AcceptsReturn = True
Me.NbrData.BackColor = System.Drawing.SystemColors.Window
Me.NbrData.Cursor = System.Windows.Forms.Cursors.IBeam
Me.NbrData.ForeColor = System.Drawing.SystemColors.WindowText
Me.NbrData.ImeMode = System.Windows.Forms.ImeMode.Off
Me.NbrData.Location = New System.Drawing.Point(161, 67)
Me.NbrData.MaxLength = 4
Me.NbrData.Name = "NbrData"
Me.NbrData.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.NbrData.Size = New System.Drawing.Size(71, 22)
Me.NbrData.TabIndex = 1
Me.NbrData.Text = "NbrData"
Me.Label3.AutoSize = True
Me.Label3.BackColor = System.Drawing.SystemColors.Window
Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label3.Location = New System.Drawing.Point(20, 110)
Me.Label3.Name = "Label3"
Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label3.Size = New System.Drawing.Size(52, 15)
Me.Label3.TabIndex = 8
Me.Label3.Text = "波長数"
Me.Label4.AutoSize = True
Me.Label4.BackColor = System.Drawing.SystemColors.Window
Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label4.Location = New System.Drawing.Point(238, 70)
Me.Label4.Name = "Label4"
Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label4.Size = New System.Drawing.Size(130, 15)
Me.Label4.TabIndex = 7
Me.Label4.Text = "(物体面、像面は別)"
Me.Label1.AutoSize = True
Me.Label1.BackColor = System.Drawing.SystemColors.Window
Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label1.Location = New System.Drawing.Point(20, 20)
Me.Label1.Name = "Label1"
Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label1.Size = New System.Drawing.Size(98, 15)
Me.Label1.TabIndex = 6
Me.Label1.Text = "レンズの識別名"
Me.Label2.AutoSize = True
Me.Label2.BackColor = System.Drawing.SystemColors.Window
Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label2.Location = New System.Drawing.Point(20, 70)
Me.Label2.Name = "Label2"
Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label2.Size = New System.Drawing.Size(83, 15)
Me.Label2.TabIndex = 5
Me.Label2.Text = "レンズの面数"
Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.AutoSize = True
Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
Me.BackColor = System.Drawing.SystemColors.Window
Me.ClientSize = New System.Drawing.Size(515, 220)
Me.Controls.Add(Me.NbrWave)
Me.Controls.Add(Me.Cancel_Button)
Me.Controls.Add(Me.OK_button)
Me.Controls.Add(Me.DataName)
Me.Controls.Add(Me.NbrData)
Me.Controls.Add(Me.Label3)
Me.Controls.Add(Me.Label4)
Me.Controls.Add(Me.Label1)
Me.Controls.Add(Me.Label2)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.Location = New System.Drawing.Point(195, 231)
Me.MinimumSize = New System.Drawing.Size(523, 252)
Me.Name = "NewLensData"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
Me.Text = "新規レンズデータの生成"
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
#End Region 
End Class
