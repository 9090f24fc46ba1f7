<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserRnInput
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents RN5box As System.Windows.Forms.TextBox
	Public WithEvents Rn4box As System.Windows.Forms.TextBox
	Public WithEvents Rn3box As System.Windows.Forms.TextBox
	Public WithEvents Rn2box As System.Windows.Forms.TextBox
	Public WithEvents Rn1box As System.Windows.Forms.TextBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents WvNbr5 As System.Windows.Forms.Label
	Public WithEvents WvNbr4 As System.Windows.Forms.Label
	Public WithEvents WvNbr3 As System.Windows.Forms.Label
	Public WithEvents WvNbr2 As System.Windows.Forms.Label
	Public WithEvents WvNbr1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents CancelButton As System.Windows.Forms.Button
	Public WithEvents SetteiButton As System.Windows.Forms.Button
	Public WithEvents Wvl5Label As System.Windows.Forms.Label
	Public WithEvents Wvl4Label As System.Windows.Forms.Label
	Public WithEvents Wvl3Label As System.Windows.Forms.Label
	Public WithEvents Wvl2Label As System.Windows.Forms.Label
	Public WithEvents Wvl1Label As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents Label0 As System.Windows.Forms.Label
	Public WithEvents Label00 As System.Windows.Forms.Label
    Friend WithEvents MenuClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Conrady As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserRnInput))
        Me.RN5box = New System.Windows.Forms.TextBox
        Me.Rn4box = New System.Windows.Forms.TextBox
        Me.Rn3box = New System.Windows.Forms.TextBox
        Me.Rn2box = New System.Windows.Forms.TextBox
        Me.Rn1box = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.WvNbr5 = New System.Windows.Forms.Label
        Me.WvNbr4 = New System.Windows.Forms.Label
        Me.WvNbr3 = New System.Windows.Forms.Label
        Me.WvNbr2 = New System.Windows.Forms.Label
        Me.WvNbr1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.CancelButton = New System.Windows.Forms.Button
        Me.SetteiButton = New System.Windows.Forms.Button
        Me.Wvl5Label = New System.Windows.Forms.Label
        Me.Wvl4Label = New System.Windows.Forms.Label
        Me.Wvl3Label = New System.Windows.Forms.Label
        Me.Wvl2Label = New System.Windows.Forms.Label
        Me.Wvl1Label = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem
        Me.Conrady = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.Label0 = New System.Windows.Forms.Label
        Me.Label00 = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RN5box
        '
        Me.RN5box.AcceptsReturn = True
        Me.RN5box.BackColor = System.Drawing.SystemColors.Window
        Me.RN5box.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RN5box.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RN5box.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.RN5box.Location = New System.Drawing.Point(190, 266)
        Me.RN5box.MaxLength = 0
        Me.RN5box.Name = "RN5box"
        Me.RN5box.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RN5box.Size = New System.Drawing.Size(175, 22)
        Me.RN5box.TabIndex = 4
        Me.RN5box.Text = "Rn5box"
        '
        'Rn4box
        '
        Me.Rn4box.AcceptsReturn = True
        Me.Rn4box.BackColor = System.Drawing.SystemColors.Window
        Me.Rn4box.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Rn4box.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rn4box.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.Rn4box.Location = New System.Drawing.Point(190, 242)
        Me.Rn4box.MaxLength = 0
        Me.Rn4box.Name = "Rn4box"
        Me.Rn4box.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rn4box.Size = New System.Drawing.Size(175, 22)
        Me.Rn4box.TabIndex = 3
        Me.Rn4box.Text = "Rn4box"
        '
        'Rn3box
        '
        Me.Rn3box.AcceptsReturn = True
        Me.Rn3box.BackColor = System.Drawing.SystemColors.Window
        Me.Rn3box.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Rn3box.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rn3box.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.Rn3box.Location = New System.Drawing.Point(190, 219)
        Me.Rn3box.MaxLength = 0
        Me.Rn3box.Name = "Rn3box"
        Me.Rn3box.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rn3box.Size = New System.Drawing.Size(175, 22)
        Me.Rn3box.TabIndex = 2
        Me.Rn3box.Text = "Rn3box"
        '
        'Rn2box
        '
        Me.Rn2box.AcceptsReturn = True
        Me.Rn2box.BackColor = System.Drawing.SystemColors.Window
        Me.Rn2box.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Rn2box.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rn2box.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.Rn2box.Location = New System.Drawing.Point(190, 195)
        Me.Rn2box.MaxLength = 0
        Me.Rn2box.Name = "Rn2box"
        Me.Rn2box.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rn2box.Size = New System.Drawing.Size(175, 22)
        Me.Rn2box.TabIndex = 1
        Me.Rn2box.Text = "Rn2box"
        '
        'Rn1box
        '
        Me.Rn1box.AcceptsReturn = True
        Me.Rn1box.BackColor = System.Drawing.SystemColors.Window
        Me.Rn1box.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Rn1box.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rn1box.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.Rn1box.Location = New System.Drawing.Point(190, 172)
        Me.Rn1box.MaxLength = 0
        Me.Rn1box.Name = "Rn1box"
        Me.Rn1box.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rn1box.Size = New System.Drawing.Size(175, 22)
        Me.Rn1box.TabIndex = 0
        Me.Rn1box.Text = "Rn1box"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(240, 148)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(52, 15)
        Me.Label5.TabIndex = 40
        Me.Label5.Text = "屈折率"
        '
        'WvNbr5
        '
        Me.WvNbr5.BackColor = System.Drawing.SystemColors.Window
        Me.WvNbr5.Cursor = System.Windows.Forms.Cursors.Default
        Me.WvNbr5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WvNbr5.Location = New System.Drawing.Point(34, 269)
        Me.WvNbr5.Name = "WvNbr5"
        Me.WvNbr5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WvNbr5.Size = New System.Drawing.Size(22, 22)
        Me.WvNbr5.TabIndex = 39
        Me.WvNbr5.Text = "5"
        '
        'WvNbr4
        '
        Me.WvNbr4.BackColor = System.Drawing.SystemColors.Window
        Me.WvNbr4.Cursor = System.Windows.Forms.Cursors.Default
        Me.WvNbr4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WvNbr4.Location = New System.Drawing.Point(32, 242)
        Me.WvNbr4.Name = "WvNbr4"
        Me.WvNbr4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WvNbr4.Size = New System.Drawing.Size(22, 22)
        Me.WvNbr4.TabIndex = 38
        Me.WvNbr4.Text = "4"
        '
        'WvNbr3
        '
        Me.WvNbr3.BackColor = System.Drawing.SystemColors.Window
        Me.WvNbr3.Cursor = System.Windows.Forms.Cursors.Default
        Me.WvNbr3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WvNbr3.Location = New System.Drawing.Point(32, 219)
        Me.WvNbr3.Name = "WvNbr3"
        Me.WvNbr3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WvNbr3.Size = New System.Drawing.Size(22, 22)
        Me.WvNbr3.TabIndex = 37
        Me.WvNbr3.Text = "3"
        '
        'WvNbr2
        '
        Me.WvNbr2.BackColor = System.Drawing.SystemColors.Window
        Me.WvNbr2.Cursor = System.Windows.Forms.Cursors.Default
        Me.WvNbr2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WvNbr2.Location = New System.Drawing.Point(32, 195)
        Me.WvNbr2.Name = "WvNbr2"
        Me.WvNbr2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WvNbr2.Size = New System.Drawing.Size(22, 22)
        Me.WvNbr2.TabIndex = 36
        Me.WvNbr2.Text = "2"
        '
        'WvNbr1
        '
        Me.WvNbr1.BackColor = System.Drawing.SystemColors.Window
        Me.WvNbr1.Cursor = System.Windows.Forms.Cursors.Default
        Me.WvNbr1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WvNbr1.Location = New System.Drawing.Point(32, 172)
        Me.WvNbr1.Name = "WvNbr1"
        Me.WvNbr1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WvNbr1.Size = New System.Drawing.Size(22, 22)
        Me.WvNbr1.TabIndex = 35
        Me.WvNbr1.Text = "1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(9, 148)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(58, 15)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "波長No."
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelButton.Location = New System.Drawing.Point(206, 296)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton.Size = New System.Drawing.Size(134, 48)
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = "閉じる(取消)"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'SetteiButton
        '
        Me.SetteiButton.BackColor = System.Drawing.SystemColors.Control
        Me.SetteiButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SetteiButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SetteiButton.Location = New System.Drawing.Point(60, 296)
        Me.SetteiButton.Name = "SetteiButton"
        Me.SetteiButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SetteiButton.Size = New System.Drawing.Size(129, 48)
        Me.SetteiButton.TabIndex = 5
        Me.SetteiButton.Text = "設 定"
        Me.SetteiButton.UseVisualStyleBackColor = False
        '
        'Wvl5Label
        '
        Me.Wvl5Label.AutoSize = True
        Me.Wvl5Label.BackColor = System.Drawing.SystemColors.Window
        Me.Wvl5Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Wvl5Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Wvl5Label.Location = New System.Drawing.Point(71, 269)
        Me.Wvl5Label.Name = "Wvl5Label"
        Me.Wvl5Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Wvl5Label.Size = New System.Drawing.Size(69, 15)
        Me.Wvl5Label.TabIndex = 48
        Me.Wvl5Label.Text = "Wvl5Label"
        '
        'Wvl4Label
        '
        Me.Wvl4Label.AutoSize = True
        Me.Wvl4Label.BackColor = System.Drawing.SystemColors.Window
        Me.Wvl4Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Wvl4Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Wvl4Label.Location = New System.Drawing.Point(71, 242)
        Me.Wvl4Label.Name = "Wvl4Label"
        Me.Wvl4Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Wvl4Label.Size = New System.Drawing.Size(69, 15)
        Me.Wvl4Label.TabIndex = 47
        Me.Wvl4Label.Text = "Wvl4Label"
        '
        'Wvl3Label
        '
        Me.Wvl3Label.AutoSize = True
        Me.Wvl3Label.BackColor = System.Drawing.SystemColors.Window
        Me.Wvl3Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Wvl3Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Wvl3Label.Location = New System.Drawing.Point(71, 219)
        Me.Wvl3Label.Name = "Wvl3Label"
        Me.Wvl3Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Wvl3Label.Size = New System.Drawing.Size(69, 15)
        Me.Wvl3Label.TabIndex = 46
        Me.Wvl3Label.Text = "Wvl3Label"
        '
        'Wvl2Label
        '
        Me.Wvl2Label.AutoSize = True
        Me.Wvl2Label.BackColor = System.Drawing.SystemColors.Window
        Me.Wvl2Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Wvl2Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Wvl2Label.Location = New System.Drawing.Point(71, 195)
        Me.Wvl2Label.Name = "Wvl2Label"
        Me.Wvl2Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Wvl2Label.Size = New System.Drawing.Size(69, 15)
        Me.Wvl2Label.TabIndex = 45
        Me.Wvl2Label.Text = "Wvl2Label"
        '
        'Wvl1Label
        '
        Me.Wvl1Label.AutoSize = True
        Me.Wvl1Label.BackColor = System.Drawing.SystemColors.Window
        Me.Wvl1Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Wvl1Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Wvl1Label.Location = New System.Drawing.Point(71, 172)
        Me.Wvl1Label.Name = "Wvl1Label"
        Me.Wvl1Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Wvl1Label.Size = New System.Drawing.Size(69, 15)
        Me.Wvl1Label.TabIndex = 44
        Me.Wvl1Label.Text = "Wvl1Label"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Window
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(77, 148)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(90, 15)
        Me.Label8.TabIndex = 43
        Me.Label8.Text = "波長(micron)"
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuClose, Me.Conrady, Me.MenuHelp})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(404, 24)
        Me.MainMenu1.TabIndex = 49
        '
        'MenuClose
        '
        Me.MenuClose.Name = "MenuClose"
        Me.MenuClose.Size = New System.Drawing.Size(56, 20)
        Me.MenuClose.Text = "閉じる"
        '
        'Conrady
        '
        Me.Conrady.Name = "Conrady"
        Me.Conrady.Size = New System.Drawing.Size(71, 20)
        Me.Conrady.Text = "Conrady"
        '
        'MenuHelp
        '
        Me.MenuHelp.Name = "MenuHelp"
        Me.MenuHelp.Size = New System.Drawing.Size(54, 20)
        Me.MenuHelp.Text = "ヘルプ"
        '
        'Label0
        '
        Me.Label0.BackColor = System.Drawing.SystemColors.Window
        Me.Label0.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label0.ForeColor = System.Drawing.Color.Blue
        Me.Label0.Location = New System.Drawing.Point(9, 97)
        Me.Label0.Name = "Label0"
        Me.Label0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label0.Size = New System.Drawing.Size(383, 42)
        Me.Label0.TabIndex = 50
        Me.Label0.Text = "ユーザ硝材［　　］の屈折率を指定してください。"
        '
        'Label00
        '
        Me.Label00.BackColor = System.Drawing.SystemColors.Window
        Me.Label00.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label00.ForeColor = System.Drawing.Color.Blue
        Me.Label00.Location = New System.Drawing.Point(9, 33)
        Me.Label00.Name = "Label00"
        Me.Label00.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label00.Size = New System.Drawing.Size(383, 54)
        Me.Label00.TabIndex = 51
        Me.Label00.Text = "ユーザ硝材は、硝材メーカのカタログに拠らず、ユーザ独自に" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "屈折率を指定するために使われ、アンダースコア　" & Global.Microsoft.VisualBasic.Strings.ChrW(39) & "　_　" & Global.Microsoft.VisualBasic.Strings.ChrW(39) & "　で" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "始まる名前を持ちます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'UserRnInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(404, 356)
        Me.Controls.Add(Me.Label00)
        Me.Controls.Add(Me.Label0)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.Wvl5Label)
        Me.Controls.Add(Me.Wvl4Label)
        Me.Controls.Add(Me.Wvl3Label)
        Me.Controls.Add(Me.Wvl2Label)
        Me.Controls.Add(Me.Wvl1Label)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SetteiButton)
        Me.Controls.Add(Me.RN5box)
        Me.Controls.Add(Me.Rn4box)
        Me.Controls.Add(Me.Rn3box)
        Me.Controls.Add(Me.Rn2box)
        Me.Controls.Add(Me.Rn1box)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.WvNbr5)
        Me.Controls.Add(Me.WvNbr4)
        Me.Controls.Add(Me.WvNbr3)
        Me.Controls.Add(Me.WvNbr2)
        Me.Controls.Add(Me.WvNbr1)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "UserRnInput"
        Me.Text = "ユーザ硝材"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
