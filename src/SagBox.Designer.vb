<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class SagBox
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
	Public WithEvents SurfNbrBox As System.Windows.Forms.TextBox
	Public WithEvents Ybox As System.Windows.Forms.TextBox
	Public WithEvents Xbox As System.Windows.Forms.TextBox
	Public WithEvents NsagStepBox As System.Windows.Forms.TextBox
	Public WithEvents ExeButton As System.Windows.Forms.Button
	Public WithEvents SurfLabel As System.Windows.Forms.Label
	Public WithEvents YLabel As System.Windows.Forms.Label
	Public WithEvents XLabel As System.Windows.Forms.Label
	Public WithEvents StepLabel As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.SurfNbrBox = New System.Windows.Forms.TextBox
		Me.Ybox = New System.Windows.Forms.TextBox
		Me.Xbox = New System.Windows.Forms.TextBox
		Me.NsagStepBox = New System.Windows.Forms.TextBox
		Me.ExeButton = New System.Windows.Forms.Button
		Me.SurfLabel = New System.Windows.Forms.Label
		Me.YLabel = New System.Windows.Forms.Label
		Me.XLabel = New System.Windows.Forms.Label
		Me.StepLabel = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'SurfLabel
		'
		Me.SurfLabel.Location = New System.Drawing.Point(16, 18)
		Me.SurfLabel.Name = "SurfLabel"
		Me.SurfLabel.Size = New System.Drawing.Size(120, 20)
		Me.SurfLabel.Text = "面番号"
		'
		'SurfNbrBox
		'
		Me.SurfNbrBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.SurfNbrBox.Location = New System.Drawing.Point(140, 15)
		Me.SurfNbrBox.Name = "SurfNbrBox"
		Me.SurfNbrBox.Size = New System.Drawing.Size(60, 22)
		Me.SurfNbrBox.TabIndex = 0
		'
		'YLabel
		'
		Me.YLabel.Location = New System.Drawing.Point(16, 48)
		Me.YLabel.Name = "YLabel"
		Me.YLabel.Size = New System.Drawing.Size(120, 20)
		Me.YLabel.Text = "Y座標(最大)"
		'
		'Ybox
		'
		Me.Ybox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.Ybox.Location = New System.Drawing.Point(140, 45)
		Me.Ybox.Name = "Ybox"
		Me.Ybox.Size = New System.Drawing.Size(140, 22)
		Me.Ybox.TabIndex = 1
		'
		'XLabel
		'
		Me.XLabel.Location = New System.Drawing.Point(16, 78)
		Me.XLabel.Name = "XLabel"
		Me.XLabel.Size = New System.Drawing.Size(120, 20)
		Me.XLabel.Text = "X座標"
		'
		'Xbox
		'
		Me.Xbox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.Xbox.Location = New System.Drawing.Point(140, 75)
		Me.Xbox.Name = "Xbox"
		Me.Xbox.Size = New System.Drawing.Size(140, 22)
		Me.Xbox.TabIndex = 2
		'
		'StepLabel
		'
		Me.StepLabel.Location = New System.Drawing.Point(16, 108)
		Me.StepLabel.Name = "StepLabel"
		Me.StepLabel.Size = New System.Drawing.Size(120, 20)
		Me.StepLabel.Text = "ｽﾃｯﾌﾟ数"
		'
		'NsagStepBox
		'
		Me.NsagStepBox.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.NsagStepBox.Location = New System.Drawing.Point(140, 105)
		Me.NsagStepBox.Name = "NsagStepBox"
		Me.NsagStepBox.Size = New System.Drawing.Size(60, 22)
		Me.NsagStepBox.TabIndex = 3
		'
		'ExeButton
		'
		Me.ExeButton.Location = New System.Drawing.Point(100, 142)
		Me.ExeButton.Name = "ExeButton"
		Me.ExeButton.Size = New System.Drawing.Size(90, 30)
		Me.ExeButton.TabIndex = 4
		Me.ExeButton.Text = "実  行"
		'
		'SagBox
		'
		Me.AcceptButton = Me.ExeButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(300, 186)
		Me.Controls.Add(Me.SurfLabel)
		Me.Controls.Add(Me.SurfNbrBox)
		Me.Controls.Add(Me.YLabel)
		Me.Controls.Add(Me.Ybox)
		Me.Controls.Add(Me.XLabel)
		Me.Controls.Add(Me.Xbox)
		Me.Controls.Add(Me.StepLabel)
		Me.Controls.Add(Me.NsagStepBox)
		Me.Controls.Add(Me.ExeButton)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "SagBox"
		Me.ShowInTaskbar = False
		Me.Text = "サグ計算"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
