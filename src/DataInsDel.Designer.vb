<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class DataInsDel
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows フォーム デザイナで必要です。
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
	Public WithEvents InsDelOKButton As System.Windows.Forms.Button
	Public WithEvents InsDelCancel As System.Windows.Forms.Button
	Public WithEvents InsDelNbr As System.Windows.Forms.TextBox
	Public WithEvents InsDelStart As System.Windows.Forms.TextBox
	Public WithEvents InsDelComment As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは、Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更してください。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataInsDel))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.InsDelOKButton = New System.Windows.Forms.Button
        Me.InsDelCancel = New System.Windows.Forms.Button
        Me.InsDelNbr = New System.Windows.Forms.TextBox
        Me.InsDelStart = New System.Windows.Forms.TextBox
        Me.InsDelComment = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'InsDelOKButton
        '
        Me.InsDelOKButton.BackColor = System.Drawing.SystemColors.Control
        Me.InsDelOKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.InsDelOKButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.InsDelOKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InsDelOKButton.Location = New System.Drawing.Point(40, 110)
        Me.InsDelOKButton.Name = "InsDelOKButton"
        Me.InsDelOKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InsDelOKButton.Size = New System.Drawing.Size(77, 32)
        Me.InsDelOKButton.TabIndex = 2
        Me.InsDelOKButton.Text = "OK"
        Me.InsDelOKButton.UseVisualStyleBackColor = False
        '
        'InsDelCancel
        '
        Me.InsDelCancel.BackColor = System.Drawing.SystemColors.Control
        Me.InsDelCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.InsDelCancel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.InsDelCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InsDelCancel.Location = New System.Drawing.Point(140, 110)
        Me.InsDelCancel.Name = "InsDelCancel"
        Me.InsDelCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InsDelCancel.Size = New System.Drawing.Size(77, 32)
        Me.InsDelCancel.TabIndex = 3
        Me.InsDelCancel.Text = "閉じる"
        Me.InsDelCancel.UseVisualStyleBackColor = False
        '
        'InsDelNbr
        '
        Me.InsDelNbr.AcceptsReturn = True
        Me.InsDelNbr.BackColor = System.Drawing.SystemColors.Window
        Me.InsDelNbr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InsDelNbr.Enabled = False
        Me.InsDelNbr.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.InsDelNbr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InsDelNbr.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.InsDelNbr.Location = New System.Drawing.Point(104, 63)
        Me.InsDelNbr.MaxLength = 3
        Me.InsDelNbr.Name = "InsDelNbr"
        Me.InsDelNbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InsDelNbr.Size = New System.Drawing.Size(48, 22)
        Me.InsDelNbr.TabIndex = 1
        Me.InsDelNbr.Text = "Text2"
        '
        'InsDelStart
        '
        Me.InsDelStart.AcceptsReturn = True
        Me.InsDelStart.BackColor = System.Drawing.SystemColors.Window
        Me.InsDelStart.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InsDelStart.Enabled = False
        Me.InsDelStart.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.InsDelStart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InsDelStart.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.InsDelStart.Location = New System.Drawing.Point(104, 15)
        Me.InsDelStart.MaxLength = 3
        Me.InsDelStart.Name = "InsDelStart"
        Me.InsDelStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InsDelStart.Size = New System.Drawing.Size(51, 22)
        Me.InsDelStart.TabIndex = 0
        Me.InsDelStart.Text = "Text1"
        '
        'InsDelComment
        '
        Me.InsDelComment.AutoSize = True
        Me.InsDelComment.BackColor = System.Drawing.SystemColors.Window
        Me.InsDelComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.InsDelComment.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.InsDelComment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InsDelComment.Location = New System.Drawing.Point(160, 70)
        Me.InsDelComment.Name = "InsDelComment"
        Me.InsDelComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InsDelComment.Size = New System.Drawing.Size(79, 15)
        Me.InsDelComment.TabIndex = 6
        Me.InsDelComment.Text = "面分を挿入"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(20, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(84, 22)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "        第"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(163, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(49, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "面から"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(20, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(84, 22)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "        第"
        '
        'DataInsDel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(244, 173)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.InsDelOKButton)
        Me.Controls.Add(Me.InsDelCancel)
        Me.Controls.Add(Me.InsDelNbr)
        Me.Controls.Add(Me.InsDelStart)
        Me.Controls.Add(Me.InsDelComment)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(420, 163)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(250, 203)
        Me.Name = "DataInsDel"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "面の挿入"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Label3 As System.Windows.Forms.Label
#End Region
End Class
