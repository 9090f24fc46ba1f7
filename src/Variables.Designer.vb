<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Variables
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents SurfNbrBox As System.Windows.Forms.TextBox
    Public WithEvents CloseButton As System.Windows.Forms.Button
    Public WithEvents DelButton As System.Windows.Forms.Button
    Public WithEvents AddButton As System.Windows.Forms.Button
    Public WithEvents ChangeButton As System.Windows.Forms.Button
    Public WithEvents VariabUpBox As System.Windows.Forms.TextBox
    Public WithEvents VariabLoBox As System.Windows.Forms.TextBox
    Public WithEvents VariabNbrBox As System.Windows.Forms.TextBox
    Public WithEvents VarTypComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Line3 As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents Line2 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents MenuClose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuClear As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Variables))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SurfNbrBox = New System.Windows.Forms.TextBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.DelButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.ChangeButton = New System.Windows.Forms.Button()
        Me.VariabUpBox = New System.Windows.Forms.TextBox()
        Me.VariabLoBox = New System.Windows.Forms.TextBox()
        Me.VariabNbrBox = New System.Windows.Forms.TextBox()
        Me.VarTypComboBox = New System.Windows.Forms.ComboBox()
        Me.Line3 = New System.Windows.Forms.Label()
        Me.Line1 = New System.Windows.Forms.Label()
        Me.Line2 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.DerivBox = New System.Windows.Forms.TextBox()
        Me.DelivLabel = New System.Windows.Forms.Label()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SurfNbrBox
        '
        Me.SurfNbrBox.AcceptsReturn = True
        Me.SurfNbrBox.BackColor = System.Drawing.SystemColors.Window
        Me.SurfNbrBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SurfNbrBox.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SurfNbrBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SurfNbrBox.Location = New System.Drawing.Point(121, 113)
        Me.SurfNbrBox.MaxLength = 0
        Me.SurfNbrBox.Name = "SurfNbrBox"
        Me.SurfNbrBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SurfNbrBox.Size = New System.Drawing.Size(102, 23)
        Me.SurfNbrBox.TabIndex = 13
        Me.SurfNbrBox.Text = "SurfNbrBox"
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
        Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Location = New System.Drawing.Point(300, 307)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseButton.Size = New System.Drawing.Size(72, 32)
        Me.CloseButton.TabIndex = 8
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'DelButton
        '
        Me.DelButton.BackColor = System.Drawing.SystemColors.Control
        Me.DelButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.DelButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DelButton.Location = New System.Drawing.Point(110, 307)
        Me.DelButton.Name = "DelButton"
        Me.DelButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DelButton.Size = New System.Drawing.Size(82, 32)
        Me.DelButton.TabIndex = 6
        Me.DelButton.Text = "削除"
        Me.DelButton.UseVisualStyleBackColor = False
        '
        'AddButton
        '
        Me.AddButton.BackColor = System.Drawing.SystemColors.Control
        Me.AddButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddButton.Location = New System.Drawing.Point(10, 307)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddButton.Size = New System.Drawing.Size(82, 32)
        Me.AddButton.TabIndex = 5
        Me.AddButton.Text = "追加"
        Me.AddButton.UseVisualStyleBackColor = False
        '
        'ChangeButton
        '
        Me.ChangeButton.BackColor = System.Drawing.SystemColors.Control
        Me.ChangeButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChangeButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChangeButton.Location = New System.Drawing.Point(210, 307)
        Me.ChangeButton.Name = "ChangeButton"
        Me.ChangeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChangeButton.Size = New System.Drawing.Size(72, 32)
        Me.ChangeButton.TabIndex = 7
        Me.ChangeButton.Text = "変更"
        Me.ChangeButton.UseVisualStyleBackColor = False
        '
        'VariabUpBox
        '
        Me.VariabUpBox.AcceptsReturn = True
        Me.VariabUpBox.BackColor = System.Drawing.SystemColors.Window
        Me.VariabUpBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VariabUpBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VariabUpBox.Location = New System.Drawing.Point(121, 215)
        Me.VariabUpBox.MaxLength = 0
        Me.VariabUpBox.Name = "VariabUpBox"
        Me.VariabUpBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VariabUpBox.Size = New System.Drawing.Size(152, 22)
        Me.VariabUpBox.TabIndex = 3
        Me.VariabUpBox.Text = "VariabUpBox"
        '
        'VariabLoBox
        '
        Me.VariabLoBox.AcceptsReturn = True
        Me.VariabLoBox.BackColor = System.Drawing.SystemColors.Window
        Me.VariabLoBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VariabLoBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VariabLoBox.Location = New System.Drawing.Point(121, 179)
        Me.VariabLoBox.MaxLength = 0
        Me.VariabLoBox.Name = "VariabLoBox"
        Me.VariabLoBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VariabLoBox.Size = New System.Drawing.Size(152, 22)
        Me.VariabLoBox.TabIndex = 2
        Me.VariabLoBox.Text = "VariabLoBox"
        '
        'VariabNbrBox
        '
        Me.VariabNbrBox.AcceptsReturn = True
        Me.VariabNbrBox.BackColor = System.Drawing.SystemColors.Window
        Me.VariabNbrBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VariabNbrBox.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.VariabNbrBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VariabNbrBox.Location = New System.Drawing.Point(90, 38)
        Me.VariabNbrBox.MaxLength = 0
        Me.VariabNbrBox.Name = "VariabNbrBox"
        Me.VariabNbrBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VariabNbrBox.Size = New System.Drawing.Size(85, 23)
        Me.VariabNbrBox.TabIndex = 0
        Me.VariabNbrBox.TabStop = False
        Me.VariabNbrBox.Text = "VariabNbrBox"
        '
        'VarTypComboBox
        '
        Me.VarTypComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.VarTypComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.VarTypComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VarTypComboBox.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.VarTypComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VarTypComboBox.Location = New System.Drawing.Point(121, 147)
        Me.VarTypComboBox.MaxDropDownItems = 10
        Me.VarTypComboBox.Name = "VarTypComboBox"
        Me.VarTypComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VarTypComboBox.Size = New System.Drawing.Size(246, 24)
        Me.VarTypComboBox.TabIndex = 1
        '
        'Line3
        '
        Me.Line3.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line3.Location = New System.Drawing.Point(20, 297)
        Me.Line3.Name = "Line3"
        Me.Line3.Size = New System.Drawing.Size(350, 1)
        Me.Line3.TabIndex = 14
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(7, 77)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(60, 1)
        Me.Line1.TabIndex = 15
        '
        'Line2
        '
        Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line2.Location = New System.Drawing.Point(313, 79)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(73, 1)
        Me.Line2.TabIndex = 16
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Window
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(84, 71)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(223, 35)
        Me.Label15.TabIndex = 15
        Me.Label15.Text = "以下、[追加]、[変更]に使われる"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Window
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(181, 42)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(220, 22)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "[削除] または [変更] に使われる"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(20, 215)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(91, 22)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "上限値"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(20, 179)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(91, 22)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "下限値"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(20, 113)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(91, 22)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "面番号"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(22, 146)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(69, 15)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "変数タイプ"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(10, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(81, 36)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "変数番号"
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuClose, Me.MnuClear, Me.MnuTemplate, Me.Help})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(413, 24)
        Me.MainMenu1.TabIndex = 17
        '
        'MenuClose
        '
        Me.MenuClose.Name = "MenuClose"
        Me.MenuClose.Size = New System.Drawing.Size(58, 20)
        Me.MenuClose.Text = "閉じる"
        '
        'MnuClear
        '
        Me.MnuClear.Name = "MnuClear"
        Me.MnuClear.Size = New System.Drawing.Size(51, 20)
        Me.MnuClear.Text = "クリア"
        '
        'MnuTemplate
        '
        Me.MnuTemplate.Name = "MnuTemplate"
        Me.MnuTemplate.Size = New System.Drawing.Size(88, 20)
        Me.MnuTemplate.Text = "テンプレート"
        '
        'Help
        '
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(56, 20)
        Me.Help.Text = "ヘルプ"
        '
        'DerivBox
        '
        Me.DerivBox.AcceptsReturn = True
        Me.DerivBox.BackColor = System.Drawing.SystemColors.Window
        Me.DerivBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DerivBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DerivBox.Location = New System.Drawing.Point(121, 254)
        Me.DerivBox.MaxLength = 0
        Me.DerivBox.Name = "DerivBox"
        Me.DerivBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DerivBox.Size = New System.Drawing.Size(152, 22)
        Me.DerivBox.TabIndex = 4
        Me.DerivBox.Text = "DerivBox"
        Me.DerivBox.Visible = False
        '
        'DelivLabel
        '
        Me.DelivLabel.BackColor = System.Drawing.SystemColors.Window
        Me.DelivLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.DelivLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DelivLabel.Location = New System.Drawing.Point(22, 254)
        Me.DelivLabel.Name = "DelivLabel"
        Me.DelivLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DelivLabel.Size = New System.Drawing.Size(91, 22)
        Me.DelivLabel.TabIndex = 19
        Me.DelivLabel.Text = "誘導変分"
        Me.DelivLabel.Visible = False
        '
        'Variables
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(413, 368)
        Me.Controls.Add(Me.DerivBox)
        Me.Controls.Add(Me.DelivLabel)
        Me.Controls.Add(Me.SurfNbrBox)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.DelButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.ChangeButton)
        Me.Controls.Add(Me.VariabUpBox)
        Me.Controls.Add(Me.VariabLoBox)
        Me.Controls.Add(Me.VariabNbrBox)
        Me.Controls.Add(Me.VarTypComboBox)
        Me.Controls.Add(Me.Line3)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(10, 63)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 350)
        Me.Name = "Variables"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "変数エディタ"
        Me.TopMost = True
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents MnuTemplate As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents DerivBox As System.Windows.Forms.TextBox
    Public WithEvents DelivLabel As System.Windows.Forms.Label
End Class
