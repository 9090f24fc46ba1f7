<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class LensDrawCondition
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
	Public WithEvents CloseButton As System.Windows.Forms.Button
	Public WithEvents UpdateButton As System.Windows.Forms.Button
	Public WithEvents DrawObjNbr As System.Windows.Forms.TextBox
	Public WithEvents _DrawRaysNbr_1 As System.Windows.Forms.TextBox
	Public WithEvents _DrawRefU_1 As System.Windows.Forms.TextBox
	Public WithEvents _DrawRefL_1 As System.Windows.Forms.TextBox
	Public WithEvents _DrawObjX_1 As System.Windows.Forms.TextBox
	Public WithEvents _DrawObjY_1 As System.Windows.Forms.TextBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents DrawObjX As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents DrawObjY As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents DrawRaysNbr As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents DrawRefL As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents DrawRefU As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents Close_Renamed As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	'注: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LensDrawCondition))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.UpdateButton = New System.Windows.Forms.Button()
        Me.DrawObjNbr = New System.Windows.Forms.TextBox()
        Me._DrawRaysNbr_1 = New System.Windows.Forms.TextBox()
        Me._DrawRefU_1 = New System.Windows.Forms.TextBox()
        Me._DrawRefL_1 = New System.Windows.Forms.TextBox()
        Me._DrawObjX_1 = New System.Windows.Forms.TextBox()
        Me._DrawObjY_1 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DrawObjX = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.DrawObjY = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.DrawRaysNbr = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.DrawRefL = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.DrawRefU = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.Close_Renamed = New System.Windows.Forms.ToolStripMenuItem()
        Me.Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        CType(Me.DrawObjX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrawObjY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrawRaysNbr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrawRefL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrawRefU, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
        Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Location = New System.Drawing.Point(700, 220)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseButton.Size = New System.Drawing.Size(122, 42)
        Me.CloseButton.TabIndex = 16
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'UpdateButton
        '
        Me.UpdateButton.BackColor = System.Drawing.SystemColors.Control
        Me.UpdateButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.UpdateButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UpdateButton.Location = New System.Drawing.Point(700, 160)
        Me.UpdateButton.Name = "UpdateButton"
        Me.UpdateButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UpdateButton.Size = New System.Drawing.Size(122, 42)
        Me.UpdateButton.TabIndex = 15
        Me.UpdateButton.Text = "更新設定"
        Me.UpdateButton.UseVisualStyleBackColor = False
        '
        'DrawObjNbr
        '
        Me.DrawObjNbr.AcceptsReturn = True
        Me.DrawObjNbr.BackColor = System.Drawing.SystemColors.Window
        Me.DrawObjNbr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DrawObjNbr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DrawObjNbr.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DrawObjNbr.Location = New System.Drawing.Point(225, 39)
        Me.DrawObjNbr.MaxLength = 0
        Me.DrawObjNbr.Name = "DrawObjNbr"
        Me.DrawObjNbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DrawObjNbr.Size = New System.Drawing.Size(82, 22)
        Me.DrawObjNbr.TabIndex = 13
        Me.DrawObjNbr.Text = "Text1"
        Me.DrawObjNbr.Visible = False
        '
        '_DrawRaysNbr_1
        '
        Me._DrawRaysNbr_1.AcceptsReturn = True
        Me._DrawRaysNbr_1.BackColor = System.Drawing.SystemColors.Window
        Me._DrawRaysNbr_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._DrawRaysNbr_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._DrawRaysNbr_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DrawRaysNbr.SetIndex(Me._DrawRaysNbr_1, CType(1, Short))
        Me._DrawRaysNbr_1.Location = New System.Drawing.Point(600, 150)
        Me._DrawRaysNbr_1.MaxLength = 5
        Me._DrawRaysNbr_1.Name = "_DrawRaysNbr_1"
        Me._DrawRaysNbr_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._DrawRaysNbr_1.Size = New System.Drawing.Size(68, 22)
        Me._DrawRaysNbr_1.TabIndex = 9
        Me._DrawRaysNbr_1.Text = "Text5"
        '
        '_DrawRefU_1
        '
        Me._DrawRefU_1.AcceptsReturn = True
        Me._DrawRefU_1.BackColor = System.Drawing.SystemColors.Window
        Me._DrawRefU_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._DrawRefU_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._DrawRefU_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._DrawRefU_1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DrawRefU.SetIndex(Me._DrawRefU_1, CType(1, Short))
        Me._DrawRefU_1.Location = New System.Drawing.Point(430, 149)
        Me._DrawRefU_1.MaxLength = 16
        Me._DrawRefU_1.Name = "_DrawRefU_1"
        Me._DrawRefU_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._DrawRefU_1.Size = New System.Drawing.Size(132, 22)
        Me._DrawRefU_1.TabIndex = 8
        Me._DrawRefU_1.Text = "Text4"
        '
        '_DrawRefL_1
        '
        Me._DrawRefL_1.AcceptsReturn = True
        Me._DrawRefL_1.BackColor = System.Drawing.SystemColors.Window
        Me._DrawRefL_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._DrawRefL_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._DrawRefL_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._DrawRefL_1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DrawRefL.SetIndex(Me._DrawRefL_1, CType(1, Short))
        Me._DrawRefL_1.Location = New System.Drawing.Point(290, 149)
        Me._DrawRefL_1.MaxLength = 16
        Me._DrawRefL_1.Name = "_DrawRefL_1"
        Me._DrawRefL_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._DrawRefL_1.Size = New System.Drawing.Size(132, 22)
        Me._DrawRefL_1.TabIndex = 7
        Me._DrawRefL_1.Text = "Text3"
        '
        '_DrawObjX_1
        '
        Me._DrawObjX_1.AcceptsReturn = True
        Me._DrawObjX_1.BackColor = System.Drawing.SystemColors.Window
        Me._DrawObjX_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._DrawObjX_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._DrawObjX_1.Enabled = False
        Me._DrawObjX_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._DrawObjX_1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DrawObjX.SetIndex(Me._DrawObjX_1, CType(1, Short))
        Me._DrawObjX_1.Location = New System.Drawing.Point(150, 149)
        Me._DrawObjX_1.MaxLength = 16
        Me._DrawObjX_1.Name = "_DrawObjX_1"
        Me._DrawObjX_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._DrawObjX_1.Size = New System.Drawing.Size(132, 22)
        Me._DrawObjX_1.TabIndex = 6
        Me._DrawObjX_1.Text = "Text2"
        '
        '_DrawObjY_1
        '
        Me._DrawObjY_1.AcceptsReturn = True
        Me._DrawObjY_1.BackColor = System.Drawing.SystemColors.Window
        Me._DrawObjY_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._DrawObjY_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._DrawObjY_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._DrawObjY_1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DrawObjY.SetIndex(Me._DrawObjY_1, CType(1, Short))
        Me._DrawObjY_1.Location = New System.Drawing.Point(10, 149)
        Me._DrawObjY_1.MaxLength = 16
        Me._DrawObjY_1.Name = "_DrawObjY_1"
        Me._DrawObjY_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._DrawObjY_1.Size = New System.Drawing.Size(132, 22)
        Me._DrawObjY_1.TabIndex = 5
        Me._DrawObjY_1.Text = "Text1"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Window
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(166, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(92, 22)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "物点数"
        Me.Label9.Visible = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(10, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(122, 32)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "描画光線の指定"
        Me.Label8.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Window
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(290, 85)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(279, 15)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "入射光線座標（入射開口半径の比率）"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Window
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(12, 89)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(263, 15)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "物点座標（視野定義物体高の比率）"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(591, 119)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(101, 32)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "光線本数"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(430, 119)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(122, 32)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "上限座標"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(290, 119)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(122, 32)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "下限座標"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(150, 119)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(132, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "X"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(10, 119)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(122, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Y"
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Close_Renamed, Me.Help})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(833, 24)
        Me.MainMenu1.TabIndex = 17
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
        'LensDrawCondition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(833, 377)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.UpdateButton)
        Me.Controls.Add(Me.DrawObjNbr)
        Me.Controls.Add(Me._DrawRaysNbr_1)
        Me.Controls.Add(Me._DrawRefU_1)
        Me.Controls.Add(Me._DrawRefL_1)
        Me.Controls.Add(Me._DrawObjX_1)
        Me.Controls.Add(Me._DrawObjY_1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(10, 63)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(839, 407)
        Me.Name = "LensDrawCondition"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "光路図描画設定"
        CType(Me.DrawObjX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrawObjY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrawRaysNbr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrawRefL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrawRefU, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
#End Region 
End Class
