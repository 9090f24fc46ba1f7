<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Chousei
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()
		'この呼び出しはWindows フォーム デザイナで必要です。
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
	Public WithEvents ExecButton As System.Windows.Forms.Button
	Public WithEvents Shuryou As System.Windows.Forms.Button
	Public WithEvents AfterOut As System.Windows.Forms.PictureBox
	Public WithEvents Ctarget As System.Windows.Forms.TextBox
	Public WithEvents BeforeOut As System.Windows.Forms.PictureBox
	Public WithEvents EndNbr As System.Windows.Forms.TextBox
	Public WithEvents StartNbr As System.Windows.Forms.TextBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'修正するには、Windows フォーム デザイナを使用してください。
	'コード エディタでは変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Chousei))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ExecButton = New System.Windows.Forms.Button()
        Me.Shuryou = New System.Windows.Forms.Button()
        Me.AfterOut = New System.Windows.Forms.PictureBox()
        Me.Ctarget = New System.Windows.Forms.TextBox()
        Me.BeforeOut = New System.Windows.Forms.PictureBox()
        Me.EndNbr = New System.Windows.Forms.TextBox()
        Me.StartNbr = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ExeUpdButton = New System.Windows.Forms.Button()
        Me.PreScaleButton = New System.Windows.Forms.Button()
        Me.HelpButton = New System.Windows.Forms.Button()
        CType(Me.AfterOut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BeforeOut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ExecButton
        '
        Me.ExecButton.BackColor = System.Drawing.SystemColors.Control
        Me.ExecButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExecButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExecButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExecButton.Location = New System.Drawing.Point(29, 304)
        Me.ExecButton.Name = "ExecButton"
        Me.ExecButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExecButton.Size = New System.Drawing.Size(209, 32)
        Me.ExecButton.TabIndex = 4
        Me.ExecButton.Text = "スケーリング試行＆値確認"
        Me.ExecButton.UseVisualStyleBackColor = False
        '
        'Shuryou
        '
        Me.Shuryou.BackColor = System.Drawing.SystemColors.Control
        Me.Shuryou.Cursor = System.Windows.Forms.Cursors.Default
        Me.Shuryou.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Shuryou.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Shuryou.Location = New System.Drawing.Point(52, 407)
        Me.Shuryou.Name = "Shuryou"
        Me.Shuryou.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Shuryou.Size = New System.Drawing.Size(126, 31)
        Me.Shuryou.TabIndex = 6
        Me.Shuryou.Text = "閉じる"
        Me.Shuryou.UseVisualStyleBackColor = False
        '
        'AfterOut
        '
        Me.AfterOut.BackColor = System.Drawing.SystemColors.Window
        Me.AfterOut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AfterOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.AfterOut.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AfterOut.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AfterOut.Location = New System.Drawing.Point(247, 295)
        Me.AfterOut.Name = "AfterOut"
        Me.AfterOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AfterOut.Size = New System.Drawing.Size(360, 180)
        Me.AfterOut.TabIndex = 10
        Me.AfterOut.TabStop = False
        '
        'Ctarget
        '
        Me.Ctarget.AcceptsReturn = True
        Me.Ctarget.BackColor = System.Drawing.SystemColors.Window
        Me.Ctarget.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Ctarget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Ctarget.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Ctarget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ctarget.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.Ctarget.Location = New System.Drawing.Point(247, 239)
        Me.Ctarget.MaxLength = 0
        Me.Ctarget.Name = "Ctarget"
        Me.Ctarget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ctarget.Size = New System.Drawing.Size(186, 22)
        Me.Ctarget.TabIndex = 3
        Me.Ctarget.Text = "Text3"
        '
        'BeforeOut
        '
        Me.BeforeOut.BackColor = System.Drawing.SystemColors.Window
        Me.BeforeOut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BeforeOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.BeforeOut.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BeforeOut.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BeforeOut.Location = New System.Drawing.Point(247, 50)
        Me.BeforeOut.Name = "BeforeOut"
        Me.BeforeOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BeforeOut.Size = New System.Drawing.Size(360, 180)
        Me.BeforeOut.TabIndex = 9
        Me.BeforeOut.TabStop = False
        '
        'EndNbr
        '
        Me.EndNbr.AcceptsReturn = True
        Me.EndNbr.BackColor = System.Drawing.SystemColors.Window
        Me.EndNbr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EndNbr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EndNbr.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EndNbr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EndNbr.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.EndNbr.Location = New System.Drawing.Point(107, 96)
        Me.EndNbr.MaxLength = 0
        Me.EndNbr.Name = "EndNbr"
        Me.EndNbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EndNbr.Size = New System.Drawing.Size(71, 22)
        Me.EndNbr.TabIndex = 1
        Me.EndNbr.Text = "Text2"
        '
        'StartNbr
        '
        Me.StartNbr.AcceptsReturn = True
        Me.StartNbr.BackColor = System.Drawing.SystemColors.Window
        Me.StartNbr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.StartNbr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.StartNbr.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StartNbr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StartNbr.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.StartNbr.Location = New System.Drawing.Point(107, 66)
        Me.StartNbr.MaxLength = 0
        Me.StartNbr.Name = "StartNbr"
        Me.StartNbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartNbr.Size = New System.Drawing.Size(71, 22)
        Me.StartNbr.TabIndex = 0
        Me.StartNbr.Text = "Text1"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Window
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(244, 28)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(282, 22)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "スケーリング実行前の近軸諸値"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label5.Location = New System.Drawing.Point(244, 272)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(217, 20)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "スケーリング実行後の近軸諸値"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(26, 239)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(192, 15)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "スケーリングの目標焦点距離"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(10, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(122, 22)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "最終面番号："
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(10, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(122, 22)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "開始面番号："
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(10, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(231, 20)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "スケーリングしたい部分系"
        '
        'ExeUpdButton
        '
        Me.ExeUpdButton.BackColor = System.Drawing.SystemColors.Control
        Me.ExeUpdButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExeUpdButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExeUpdButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExeUpdButton.Location = New System.Drawing.Point(29, 342)
        Me.ExeUpdButton.Name = "ExeUpdButton"
        Me.ExeUpdButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExeUpdButton.Size = New System.Drawing.Size(208, 32)
        Me.ExeUpdButton.TabIndex = 5
        Me.ExeUpdButton.Text = "スケーリング＆データ更新"
        Me.ExeUpdButton.UseVisualStyleBackColor = False
        '
        'PreScaleButton
        '
        Me.PreScaleButton.BackColor = System.Drawing.SystemColors.Control
        Me.PreScaleButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.PreScaleButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PreScaleButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PreScaleButton.Location = New System.Drawing.Point(25, 124)
        Me.PreScaleButton.Name = "PreScaleButton"
        Me.PreScaleButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PreScaleButton.Size = New System.Drawing.Size(212, 32)
        Me.PreScaleButton.TabIndex = 2
        Me.PreScaleButton.Text = "スケーリング前の値確認"
        Me.PreScaleButton.UseVisualStyleBackColor = False
        '
        'HelpButton
        '
        Me.HelpButton.BackColor = System.Drawing.SystemColors.Control
        Me.HelpButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HelpButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.HelpButton.Location = New System.Drawing.Point(51, 450)
        Me.HelpButton.Name = "HelpButton"
        Me.HelpButton.Size = New System.Drawing.Size(126, 31)
        Me.HelpButton.TabIndex = 14
        Me.HelpButton.Text = "ヘルプ [F1]"
        Me.HelpButton.UseVisualStyleBackColor = False
        '
        'Chousei
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(626, 505)
        Me.Controls.Add(Me.HelpButton)
        Me.Controls.Add(Me.PreScaleButton)
        Me.Controls.Add(Me.ExeUpdButton)
        Me.Controls.Add(Me.ExecButton)
        Me.Controls.Add(Me.Shuryou)
        Me.Controls.Add(Me.AfterOut)
        Me.Controls.Add(Me.Ctarget)
        Me.Controls.Add(Me.BeforeOut)
        Me.Controls.Add(Me.EndNbr)
        Me.Controls.Add(Me.StartNbr)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.4!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(100, 100)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(628, 518)
        Me.Name = "Chousei"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.AfterOut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BeforeOut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Public WithEvents ExeUpdButton As System.Windows.Forms.Button
	Public WithEvents PreScaleButton As System.Windows.Forms.Button
	Friend WithEvents HelpButton As System.Windows.Forms.Button
#End Region 
End Class
