<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SolCal
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form は Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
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
	Public WithEvents CalExeButton As System.Windows.Forms.Button
	Public WithEvents SolCalb As System.Windows.Forms.TextBox
	Public WithEvents CloseButton As System.Windows.Forms.Button
	Public WithEvents SolCalFx As System.Windows.Forms.TextBox
	Public WithEvents SolCalx As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SolCal))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.CalExeButton = New System.Windows.Forms.Button
		Me.SolCalb = New System.Windows.Forms.TextBox
		Me.CloseButton = New System.Windows.Forms.Button
		Me.SolCalFx = New System.Windows.Forms.TextBox
		Me.SolCalx = New System.Windows.Forms.TextBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'CalExeButton
		'
		Me.CalExeButton.BackColor = System.Drawing.SystemColors.Control
		Me.CalExeButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.CalExeButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.CalExeButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CalExeButton.Location = New System.Drawing.Point(390, 90)
		Me.CalExeButton.Name = "CalExeButton"
		Me.CalExeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CalExeButton.Size = New System.Drawing.Size(122, 42)
		Me.CalExeButton.TabIndex = 2
		Me.CalExeButton.Text = "計算実行"
		Me.CalExeButton.UseVisualStyleBackColor = False
		'
		'SolCalb
		'
		Me.SolCalb.AcceptsReturn = True
		Me.SolCalb.BackColor = System.Drawing.SystemColors.Window
		Me.SolCalb.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.SolCalb.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.SolCalb.ForeColor = System.Drawing.SystemColors.WindowText
		Me.SolCalb.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.SolCalb.Location = New System.Drawing.Point(168, 120)
		Me.SolCalb.MaxLength = 0
		Me.SolCalb.Name = "SolCalb"
		Me.SolCalb.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SolCalb.Size = New System.Drawing.Size(192, 22)
		Me.SolCalb.TabIndex = 1
		'
		'CloseButton
		'
		Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
		Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.CloseButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CloseButton.Location = New System.Drawing.Point(390, 150)
		Me.CloseButton.Name = "CloseButton"
		Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CloseButton.Size = New System.Drawing.Size(122, 42)
		Me.CloseButton.TabIndex = 3
		Me.CloseButton.Text = "閉じる"
		Me.CloseButton.UseVisualStyleBackColor = False
		'
		'SolCalFx
		'
		Me.SolCalFx.AcceptsReturn = True
		Me.SolCalFx.BackColor = System.Drawing.SystemColors.Window
		Me.SolCalFx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.SolCalFx.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.SolCalFx.Enabled = False
		Me.SolCalFx.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.SolCalFx.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.SolCalFx.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.SolCalFx.Location = New System.Drawing.Point(168, 162)
		Me.SolCalFx.MaxLength = 0
		Me.SolCalFx.Name = "SolCalFx"
		Me.SolCalFx.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SolCalFx.Size = New System.Drawing.Size(192, 22)
		Me.SolCalFx.TabIndex = 7
		Me.SolCalFx.TabStop = False
		'
		'SolCalx
		'
		Me.SolCalx.AcceptsReturn = True
		Me.SolCalx.BackColor = System.Drawing.SystemColors.Window
		Me.SolCalx.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.SolCalx.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.SolCalx.ForeColor = System.Drawing.SystemColors.WindowText
		Me.SolCalx.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.SolCalx.Location = New System.Drawing.Point(168, 80)
		Me.SolCalx.MaxLength = 0
		Me.SolCalx.Name = "SolCalx"
		Me.SolCalx.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SolCalx.Size = New System.Drawing.Size(192, 22)
		Me.SolCalx.TabIndex = 0
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Window
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(20, 120)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(142, 22)
		Me.Label4.TabIndex = 8
		Me.Label4.Text = "x2の値"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Window
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(20, 160)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(142, 22)
		Me.Label3.TabIndex = 6
		Me.Label3.Text = "F( x, y ）の値"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Window
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(20, 80)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(142, 22)
		Me.Label2.TabIndex = 5
		Me.Label2.Text = "ｘ1の値"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Window
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.DarkBlue
		Me.Label1.Location = New System.Drawing.Point(10, 20)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(482, 32)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "データ変数の座標値を指定して［計算実行］ボタンをクリックすると解係数を用いて関数値を計算し" & _
		"ます。"
		'
		'SolCal
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.ClientSize = New System.Drawing.Size(538, 214)
		Me.Controls.Add(Me.CalExeButton)
		Me.Controls.Add(Me.SolCalb)
		Me.Controls.Add(Me.CloseButton)
		Me.Controls.Add(Me.SolCalFx)
		Me.Controls.Add(Me.SolCalx)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(214, 260)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(544, 247)
		Me.Name = "SolCal"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "解係数で計算"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
