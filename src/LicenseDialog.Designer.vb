<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseDialog
	Inherits System.Windows.Forms.Form

	'Form はコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents Access As System.Windows.Forms.TextBox
    Public WithEvents UserID As System.Windows.Forms.TextBox
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Public WithEvents OKButton As System.Windows.Forms.Button
    Public WithEvents yu As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseDialog))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CancelButton_Renamed = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.Access = New System.Windows.Forms.TextBox
        Me.UserID = New System.Windows.Forms.TextBox
        Me.yu = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelButton_Renamed.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(270, 190)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(102, 32)
        Me.CancelButton_Renamed.TabIndex = 3
        Me.CancelButton_Renamed.Text = "閉じる"
        Me.ToolTip1.SetToolTip(Me.CancelButton_Renamed, "アクセス番号を確認せずにプログラムを終了します。")
        Me.CancelButton_Renamed.UseVisualStyleBackColor = False
        '
        'OKButton
        '
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKButton.Location = New System.Drawing.Point(130, 190)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OKButton.Size = New System.Drawing.Size(102, 32)
        Me.OKButton.TabIndex = 2
        Me.OKButton.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.OKButton, "アクセス番号が正しければプログラムを実行します。")
        Me.OKButton.UseVisualStyleBackColor = False
        '
        'Access
        '
        Me.Access.AcceptsReturn = True
        Me.Access.BackColor = System.Drawing.SystemColors.Window
        Me.Access.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Access.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Access.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Access.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.Access.Location = New System.Drawing.Point(50, 142)
        Me.Access.MaxLength = 0
        Me.Access.Name = "Access"
        Me.Access.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Access.Size = New System.Drawing.Size(412, 22)
        Me.Access.TabIndex = 1
        '
        'UserID
        '
        Me.UserID.AcceptsReturn = True
        Me.UserID.BackColor = System.Drawing.SystemColors.Window
        Me.UserID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UserID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.UserID.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UserID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.UserID.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.UserID.Location = New System.Drawing.Point(110, 20)
        Me.UserID.MaxLength = 0
        Me.UserID.Multiline = True
        Me.UserID.Name = "UserID"
        Me.UserID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserID.Size = New System.Drawing.Size(352, 86)
        Me.UserID.TabIndex = 0
        Me.UserID.TabStop = False
        '
        'yu
        '
        Me.yu.BackColor = System.Drawing.SystemColors.Window
        Me.yu.Cursor = System.Windows.Forms.Cursors.Default
        Me.yu.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.yu.ForeColor = System.Drawing.SystemColors.ControlText
        Me.yu.Location = New System.Drawing.Point(30, 122)
        Me.yu.Name = "yu"
        Me.yu.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.yu.Size = New System.Drawing.Size(272, 22)
        Me.yu.TabIndex = 5
        Me.yu.Text = "アクセス番号を入力してください。"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(30, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(82, 22)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "ユーザID："
        '
        'LicenseDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(496, 269)
        Me.ControlBox = False
        Me.Controls.Add(Me.Access)
        Me.Controls.Add(Me.UserID)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.yu)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(230, 313)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(502, 275)
        Me.Name = "LicenseDialog"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "アクセス番号入力"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
