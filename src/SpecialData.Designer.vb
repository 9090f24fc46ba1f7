<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpecialData
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents Delete_Button As System.Windows.Forms.Button
	Public WithEvents Cancel_Button As System.Windows.Forms.Button
	Public WithEvents OK_Button As System.Windows.Forms.Button
	Public WithEvents NbrSurf As System.Windows.Forms.TextBox
	Public WithEvents NbrAG As System.Windows.Forms.TextBox
	Public WithEvents NbrAF As System.Windows.Forms.TextBox
	Public WithEvents NbrAE As System.Windows.Forms.TextBox
	Public WithEvents NbrAD As System.Windows.Forms.TextBox
	Public WithEvents NbrCC As System.Windows.Forms.TextBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'Note : 以下のプロシージャは Windows フォーム デザイナで必要です
	'Windows フォーム デザイナを使用して修正できます。  
	'コード エディタを使って修正しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpecialData))
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.Delete_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.NbrSurf = New System.Windows.Forms.TextBox
        Me.NbrAG = New System.Windows.Forms.TextBox
        Me.NbrAF = New System.Windows.Forms.TextBox
        Me.NbrAE = New System.Windows.Forms.TextBox
        Me.NbrAD = New System.Windows.Forms.TextBox
        Me.NbrCC = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpButton = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Picture2 = New System.Windows.Forms.PictureBox
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(12, 3)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(666, 162)
        Me.Picture1.TabIndex = 15
        Me.Picture1.TabStop = False
        '
        'Delete_Button
        '
        Me.Delete_Button.BackColor = System.Drawing.SystemColors.Control
        Me.Delete_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.Delete_Button.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Delete_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Delete_Button.Location = New System.Drawing.Point(506, 295)
        Me.Delete_Button.Name = "Delete_Button"
        Me.Delete_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Delete_Button.Size = New System.Drawing.Size(160, 48)
        Me.Delete_Button.TabIndex = 8
        Me.Delete_Button.Text = "非球面指定の解除"
        Me.Delete_Button.UseVisualStyleBackColor = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel_Button.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel_Button.Location = New System.Drawing.Point(506, 237)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel_Button.Size = New System.Drawing.Size(160, 48)
        Me.Cancel_Button.TabIndex = 7
        Me.Cancel_Button.Text = "閉じる"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'OK_Button
        '
        Me.OK_Button.BackColor = System.Drawing.SystemColors.Control
        Me.OK_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.OK_Button.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OK_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OK_Button.Location = New System.Drawing.Point(506, 181)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OK_Button.Size = New System.Drawing.Size(160, 48)
        Me.OK_Button.TabIndex = 6
        Me.OK_Button.Text = "設定"
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'NbrSurf
        '
        Me.NbrSurf.AcceptsReturn = True
        Me.NbrSurf.BackColor = System.Drawing.SystemColors.Window
        Me.NbrSurf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NbrSurf.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NbrSurf.Enabled = False
        Me.NbrSurf.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NbrSurf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NbrSurf.Location = New System.Drawing.Point(159, 181)
        Me.NbrSurf.MaxLength = 0
        Me.NbrSurf.Name = "NbrSurf"
        Me.NbrSurf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NbrSurf.Size = New System.Drawing.Size(126, 15)
        Me.NbrSurf.TabIndex = 0
        Me.NbrSurf.Text = "NbrSurf"
        '
        'NbrAG
        '
        Me.NbrAG.AcceptsReturn = True
        Me.NbrAG.BackColor = System.Drawing.SystemColors.Window
        Me.NbrAG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NbrAG.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NbrAG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NbrAG.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.NbrAG.Location = New System.Drawing.Point(146, 385)
        Me.NbrAG.MaxLength = 0
        Me.NbrAG.Name = "NbrAG"
        Me.NbrAG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NbrAG.Size = New System.Drawing.Size(216, 24)
        Me.NbrAG.TabIndex = 5
        Me.NbrAG.Text = "NbrAG"
        '
        'NbrAF
        '
        Me.NbrAF.AcceptsReturn = True
        Me.NbrAF.BackColor = System.Drawing.SystemColors.Window
        Me.NbrAF.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NbrAF.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NbrAF.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NbrAF.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.NbrAF.Location = New System.Drawing.Point(146, 344)
        Me.NbrAF.MaxLength = 0
        Me.NbrAF.Name = "NbrAF"
        Me.NbrAF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NbrAF.Size = New System.Drawing.Size(216, 24)
        Me.NbrAF.TabIndex = 4
        Me.NbrAF.Text = "NbrAF"
        '
        'NbrAE
        '
        Me.NbrAE.AcceptsReturn = True
        Me.NbrAE.BackColor = System.Drawing.SystemColors.Window
        Me.NbrAE.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NbrAE.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NbrAE.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NbrAE.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.NbrAE.Location = New System.Drawing.Point(146, 298)
        Me.NbrAE.MaxLength = 0
        Me.NbrAE.Name = "NbrAE"
        Me.NbrAE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NbrAE.Size = New System.Drawing.Size(216, 24)
        Me.NbrAE.TabIndex = 3
        Me.NbrAE.Text = "NbrAE"
        '
        'NbrAD
        '
        Me.NbrAD.AcceptsReturn = True
        Me.NbrAD.BackColor = System.Drawing.SystemColors.Window
        Me.NbrAD.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NbrAD.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NbrAD.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NbrAD.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.NbrAD.Location = New System.Drawing.Point(146, 254)
        Me.NbrAD.MaxLength = 0
        Me.NbrAD.Name = "NbrAD"
        Me.NbrAD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NbrAD.Size = New System.Drawing.Size(216, 24)
        Me.NbrAD.TabIndex = 2
        Me.NbrAD.Text = "NbrAD"
        '
        'NbrCC
        '
        Me.NbrCC.AcceptsReturn = True
        Me.NbrCC.BackColor = System.Drawing.SystemColors.Window
        Me.NbrCC.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NbrCC.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NbrCC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NbrCC.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.NbrCC.Location = New System.Drawing.Point(146, 211)
        Me.NbrCC.MaxLength = 16
        Me.NbrCC.Name = "NbrCC"
        Me.NbrCC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NbrCC.Size = New System.Drawing.Size(216, 24)
        Me.NbrCC.TabIndex = 1
        Me.NbrCC.Text = "NbrCC"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Window
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(35, 181)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(52, 15)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "面番号"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(45, 385)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(70, 36)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "AG"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(45, 344)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(70, 36)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "AF"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(45, 298)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(70, 36)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "AE"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(45, 254)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(70, 36)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "AD"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(45, 211)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(81, 25)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "CC"
        '
        'HelpButton
        '
        Me.HelpButton.BackColor = System.Drawing.SystemColors.Control
        Me.HelpButton.Location = New System.Drawing.Point(506, 364)
        Me.HelpButton.Name = "HelpButton"
        Me.HelpButton.Size = New System.Drawing.Size(155, 45)
        Me.HelpButton.TabIndex = 16
        Me.HelpButton.Text = "ヘルプ [F1]"
        Me.HelpButton.UseVisualStyleBackColor = False
        '
        'Picture2
        '
        Me.Picture2.BackColor = System.Drawing.SystemColors.Window
        Me.Picture2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Picture2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture2.Image = CType(resources.GetObject("Picture2.Image"), System.Drawing.Image)
        Me.Picture2.Location = New System.Drawing.Point(12, 3)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture2.Size = New System.Drawing.Size(666, 162)
        Me.Picture2.TabIndex = 17
        Me.Picture2.TabStop = False
        '
        'SpecialData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(706, 436)
        Me.Controls.Add(Me.Picture2)
        Me.Controls.Add(Me.HelpButton)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.Delete_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.NbrSurf)
        Me.Controls.Add(Me.NbrAG)
        Me.Controls.Add(Me.NbrAF)
        Me.Controls.Add(Me.NbrAE)
        Me.Controls.Add(Me.NbrAD)
        Me.Controls.Add(Me.NbrCC)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(712, 466)
        Me.Name = "SpecialData"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "非球面データ"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpButton As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents Picture2 As System.Windows.Forms.PictureBox
#End Region 
End Class
