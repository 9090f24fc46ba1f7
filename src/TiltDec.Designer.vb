<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TiltDec
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents TiltSelButton As System.Windows.Forms.RadioButton
    Public WithEvents RtiltSelButton As System.Windows.Forms.RadioButton
    Public WithEvents TADSel As System.Windows.Forms.GroupBox
    Public WithEvents DecYbox As System.Windows.Forms.TextBox
    Public WithEvents DecXbox As System.Windows.Forms.TextBox
    Public WithEvents AlphaBox As System.Windows.Forms.TextBox
    Public WithEvents BetaBox As System.Windows.Forms.TextBox
    Public WithEvents GammaBox As System.Windows.Forms.TextBox
    Public WithEvents OK_Button As System.Windows.Forms.Button
    Public WithEvents Cancel_Button As System.Windows.Forms.Button
    Public WithEvents Delete_Button As System.Windows.Forms.Button
    Public WithEvents NbrSurf As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TiltDec))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TADSel = New System.Windows.Forms.GroupBox()
        Me.TiltSelButton = New System.Windows.Forms.RadioButton()
        Me.RtiltSelButton = New System.Windows.Forms.RadioButton()
        Me.DecYbox = New System.Windows.Forms.TextBox()
        Me.DecXbox = New System.Windows.Forms.TextBox()
        Me.AlphaBox = New System.Windows.Forms.TextBox()
        Me.BetaBox = New System.Windows.Forms.TextBox()
        Me.GammaBox = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Delete_Button = New System.Windows.Forms.Button()
        Me.NbrSurf = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TADSel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TADSel
        '
        Me.TADSel.BackColor = System.Drawing.SystemColors.Window
        Me.TADSel.Controls.Add(Me.TiltSelButton)
        Me.TADSel.Controls.Add(Me.RtiltSelButton)
        Me.TADSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TADSel.Location = New System.Drawing.Point(15, 104)
        Me.TADSel.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TADSel.Name = "TADSel"
        Me.TADSel.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TADSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TADSel.Size = New System.Drawing.Size(406, 43)
        Me.TADSel.TabIndex = 18
        Me.TADSel.TabStop = False
        '
        'TiltSelButton
        '
        Me.TiltSelButton.BackColor = System.Drawing.SystemColors.Window
        Me.TiltSelButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.TiltSelButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TiltSelButton.Location = New System.Drawing.Point(8, 16)
        Me.TiltSelButton.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TiltSelButton.Name = "TiltSelButton"
        Me.TiltSelButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TiltSelButton.Size = New System.Drawing.Size(144, 18)
        Me.TiltSelButton.TabIndex = 1
        Me.TiltSelButton.TabStop = True
        Me.TiltSelButton.Text = "Yディセンタ後、αティルト"
        Me.TiltSelButton.UseVisualStyleBackColor = False
        '
        'RtiltSelButton
        '
        Me.RtiltSelButton.BackColor = System.Drawing.SystemColors.Window
        Me.RtiltSelButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtiltSelButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RtiltSelButton.Location = New System.Drawing.Point(202, 16)
        Me.RtiltSelButton.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.RtiltSelButton.Name = "RtiltSelButton"
        Me.RtiltSelButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RtiltSelButton.Size = New System.Drawing.Size(166, 18)
        Me.RtiltSelButton.TabIndex = 2
        Me.RtiltSelButton.TabStop = True
        Me.RtiltSelButton.Text = " -αティルト後、 -Yディセンタ"
        Me.RtiltSelButton.UseVisualStyleBackColor = False
        '
        'DecYbox
        '
        Me.DecYbox.AcceptsReturn = True
        Me.DecYbox.BackColor = System.Drawing.SystemColors.Window
        Me.DecYbox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DecYbox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DecYbox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DecYbox.Location = New System.Drawing.Point(98, 160)
        Me.DecYbox.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.DecYbox.MaxLength = 0
        Me.DecYbox.Name = "DecYbox"
        Me.DecYbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DecYbox.Size = New System.Drawing.Size(85, 19)
        Me.DecYbox.TabIndex = 3
        Me.DecYbox.Text = "DecYbox"
        '
        'DecXbox
        '
        Me.DecXbox.AcceptsReturn = True
        Me.DecXbox.BackColor = System.Drawing.SystemColors.Window
        Me.DecXbox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DecXbox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DecXbox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DecXbox.Location = New System.Drawing.Point(278, 160)
        Me.DecXbox.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.DecXbox.MaxLength = 0
        Me.DecXbox.Name = "DecXbox"
        Me.DecXbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DecXbox.Size = New System.Drawing.Size(145, 19)
        Me.DecXbox.TabIndex = 4
        Me.DecXbox.Text = "DecXbox"
        Me.DecXbox.Visible = False
        '
        'AlphaBox
        '
        Me.AlphaBox.AcceptsReturn = True
        Me.AlphaBox.BackColor = System.Drawing.SystemColors.Window
        Me.AlphaBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AlphaBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AlphaBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AlphaBox.Location = New System.Drawing.Point(98, 200)
        Me.AlphaBox.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.AlphaBox.MaxLength = 0
        Me.AlphaBox.Name = "AlphaBox"
        Me.AlphaBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AlphaBox.Size = New System.Drawing.Size(85, 19)
        Me.AlphaBox.TabIndex = 5
        Me.AlphaBox.Text = "AlphaBox"
        '
        'BetaBox
        '
        Me.BetaBox.AcceptsReturn = True
        Me.BetaBox.BackColor = System.Drawing.SystemColors.Window
        Me.BetaBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BetaBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BetaBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.BetaBox.Location = New System.Drawing.Point(232, 200)
        Me.BetaBox.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.BetaBox.MaxLength = 0
        Me.BetaBox.Name = "BetaBox"
        Me.BetaBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BetaBox.Size = New System.Drawing.Size(62, 19)
        Me.BetaBox.TabIndex = 6
        Me.BetaBox.Text = "BetaBox"
        Me.BetaBox.Visible = False
        '
        'GammaBox
        '
        Me.GammaBox.AcceptsReturn = True
        Me.GammaBox.BackColor = System.Drawing.SystemColors.Window
        Me.GammaBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GammaBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GammaBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.GammaBox.Location = New System.Drawing.Point(338, 200)
        Me.GammaBox.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GammaBox.MaxLength = 0
        Me.GammaBox.Name = "GammaBox"
        Me.GammaBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GammaBox.Size = New System.Drawing.Size(85, 19)
        Me.GammaBox.TabIndex = 7
        Me.GammaBox.Text = "GammaBox"
        Me.GammaBox.Visible = False
        '
        'OK_Button
        '
        Me.OK_Button.BackColor = System.Drawing.SystemColors.Control
        Me.OK_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.OK_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OK_Button.Location = New System.Drawing.Point(30, 248)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OK_Button.Size = New System.Drawing.Size(99, 34)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "設定"
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel_Button.Location = New System.Drawing.Point(158, 248)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel_Button.Size = New System.Drawing.Size(99, 34)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "閉じる"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'Delete_Button
        '
        Me.Delete_Button.BackColor = System.Drawing.SystemColors.Control
        Me.Delete_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.Delete_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Delete_Button.Location = New System.Drawing.Point(285, 248)
        Me.Delete_Button.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Delete_Button.Name = "Delete_Button"
        Me.Delete_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Delete_Button.Size = New System.Drawing.Size(99, 34)
        Me.Delete_Button.TabIndex = 10
        Me.Delete_Button.Text = "偏芯データの削除"
        Me.Delete_Button.UseVisualStyleBackColor = False
        '
        'NbrSurf
        '
        Me.NbrSurf.AcceptsReturn = True
        Me.NbrSurf.BackColor = System.Drawing.SystemColors.Window
        Me.NbrSurf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NbrSurf.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NbrSurf.Enabled = False
        Me.NbrSurf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NbrSurf.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.NbrSurf.Location = New System.Drawing.Point(67, 80)
        Me.NbrSurf.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.NbrSurf.MaxLength = 0
        Me.NbrSurf.Name = "NbrSurf"
        Me.NbrSurf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NbrSurf.Size = New System.Drawing.Size(62, 12)
        Me.NbrSurf.TabIndex = 0
        Me.NbrSurf.Text = "NbrSurf"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Window
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(8, 16)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(422, 42)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Label7"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(15, 160)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(69, 18)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Y-ディセンタ"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(202, 160)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(69, 18)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "X-ディセンタ"
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(15, 200)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(69, 26)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "α-ティルト"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(188, 200)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(39, 18)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "β-ティルト"
        Me.Label4.Visible = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(308, 200)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(32, 18)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "γ-ティルト"
        Me.Label5.Visible = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Window
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(15, 80)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(55, 18)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "面番号"
        '
        'TiltDec
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(436, 311)
        Me.Controls.Add(Me.TADSel)
        Me.Controls.Add(Me.DecYbox)
        Me.Controls.Add(Me.DecXbox)
        Me.Controls.Add(Me.AlphaBox)
        Me.Controls.Add(Me.BetaBox)
        Me.Controls.Add(Me.GammaBox)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.Delete_Button)
        Me.Controls.Add(Me.NbrSurf)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(5, 29)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.MinimumSize = New System.Drawing.Size(452, 350)
        Me.Name = "TiltDec"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "偏芯データ"
        Me.TADSel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
