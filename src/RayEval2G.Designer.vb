<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RayEval2G
  Inherits System.Windows.Forms.Form

  'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
    If Disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(Disposing)
  End Sub

  'Windows フォーム デザイナで必要です。
  Private components As System.ComponentModel.IContainer

  Public ToolTip1 As System.Windows.Forms.ToolTip
  Public WithEvents _RayObjY_4 As System.Windows.Forms.TextBox
  Public WithEvents _RayObjY_3 As System.Windows.Forms.TextBox
  Public WithEvents _RayObjY_2 As System.Windows.Forms.TextBox
  Public WithEvents _RayObjY_1 As System.Windows.Forms.TextBox
  Public WithEvents GraphOut As System.Windows.Forms.Button
  Public WithEvents Parm1Box As System.Windows.Forms.TextBox
  Public WithEvents _RayObjY_0 As System.Windows.Forms.TextBox
  Public WithEvents CloseButton As System.Windows.Forms.Button
  Public WithEvents Label1 As System.Windows.Forms.Label
  Public WithEvents _ObjYLabel_4 As System.Windows.Forms.Label
  Public WithEvents _ObjYLabel_3 As System.Windows.Forms.Label
  Public WithEvents _ObjYLabel_2 As System.Windows.Forms.Label
  Public WithEvents _ObjYLabel_1 As System.Windows.Forms.Label
  Public WithEvents LabelP1 As System.Windows.Forms.Label
  Public WithEvents _ObjYLabel_0 As System.Windows.Forms.Label
  Public WithEvents MidashiLabel1 As System.Windows.Forms.Label
  Public WithEvents ObjYLabel As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
  Public WithEvents RayObjY As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
  'メニューの定義
  Public WithEvents MenuClose As System.Windows.Forms.ToolStripMenuItem
  Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
  Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
  'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
  'Windows フォーム デザイナを使用して変更できます。  
  'コード エディタを使って変更しないでください。
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RayEval2G))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me._RayObjY_4 = New System.Windows.Forms.TextBox
    Me._RayObjY_3 = New System.Windows.Forms.TextBox
    Me._RayObjY_2 = New System.Windows.Forms.TextBox
    Me._RayObjY_1 = New System.Windows.Forms.TextBox
    Me.GraphOut = New System.Windows.Forms.Button
    Me.Parm1Box = New System.Windows.Forms.TextBox
    Me._RayObjY_0 = New System.Windows.Forms.TextBox
    Me.CloseButton = New System.Windows.Forms.Button
    Me.Label1 = New System.Windows.Forms.Label
    Me._ObjYLabel_4 = New System.Windows.Forms.Label
    Me._ObjYLabel_3 = New System.Windows.Forms.Label
    Me._ObjYLabel_2 = New System.Windows.Forms.Label
    Me._ObjYLabel_1 = New System.Windows.Forms.Label
    Me.LabelP1 = New System.Windows.Forms.Label
    Me._ObjYLabel_0 = New System.Windows.Forms.Label
    Me.MidashiLabel1 = New System.Windows.Forms.Label
    Me.ObjYLabel = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
    Me.RayObjY = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
    Me.MainMenu1 = New System.Windows.Forms.MenuStrip
    Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem
    Me.Help = New System.Windows.Forms.ToolStripMenuItem
    Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
    Me.PromptComment = New System.Windows.Forms.Label
    CType(Me.ObjYLabel, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.RayObjY, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.MainMenu1.SuspendLayout()
    Me.SuspendLayout()
    '
    '_RayObjY_4
    '
    Me._RayObjY_4.AcceptsReturn = True
    Me._RayObjY_4.BackColor = System.Drawing.SystemColors.Window
    Me._RayObjY_4.Cursor = System.Windows.Forms.Cursors.IBeam
    Me._RayObjY_4.ForeColor = System.Drawing.SystemColors.WindowText
    Me._RayObjY_4.ImeMode = System.Windows.Forms.ImeMode.Off
    Me.RayObjY.SetIndex(Me._RayObjY_4, CType(4, Short))
    Me._RayObjY_4.Location = New System.Drawing.Point(500, 209)
    Me._RayObjY_4.MaxLength = 0
    Me._RayObjY_4.Name = "_RayObjY_4"
    Me._RayObjY_4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me._RayObjY_4.Size = New System.Drawing.Size(112, 22)
    Me._RayObjY_4.TabIndex = 4
    '
    '_RayObjY_3
    '
    Me._RayObjY_3.AcceptsReturn = True
    Me._RayObjY_3.BackColor = System.Drawing.SystemColors.Window
    Me._RayObjY_3.Cursor = System.Windows.Forms.Cursors.IBeam
    Me._RayObjY_3.ForeColor = System.Drawing.SystemColors.WindowText
    Me._RayObjY_3.ImeMode = System.Windows.Forms.ImeMode.Off
    Me.RayObjY.SetIndex(Me._RayObjY_3, CType(3, Short))
    Me._RayObjY_3.Location = New System.Drawing.Point(380, 209)
    Me._RayObjY_3.MaxLength = 0
    Me._RayObjY_3.Name = "_RayObjY_3"
    Me._RayObjY_3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me._RayObjY_3.Size = New System.Drawing.Size(112, 22)
    Me._RayObjY_3.TabIndex = 3
    '
    '_RayObjY_2
    '
    Me._RayObjY_2.AcceptsReturn = True
    Me._RayObjY_2.BackColor = System.Drawing.SystemColors.Window
    Me._RayObjY_2.Cursor = System.Windows.Forms.Cursors.IBeam
    Me._RayObjY_2.ForeColor = System.Drawing.SystemColors.WindowText
    Me._RayObjY_2.ImeMode = System.Windows.Forms.ImeMode.Off
    Me.RayObjY.SetIndex(Me._RayObjY_2, CType(2, Short))
    Me._RayObjY_2.Location = New System.Drawing.Point(260, 209)
    Me._RayObjY_2.MaxLength = 0
    Me._RayObjY_2.Name = "_RayObjY_2"
    Me._RayObjY_2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me._RayObjY_2.Size = New System.Drawing.Size(112, 22)
    Me._RayObjY_2.TabIndex = 2
    '
    '_RayObjY_1
    '
    Me._RayObjY_1.AcceptsReturn = True
    Me._RayObjY_1.BackColor = System.Drawing.SystemColors.Window
    Me._RayObjY_1.Cursor = System.Windows.Forms.Cursors.IBeam
    Me._RayObjY_1.ForeColor = System.Drawing.SystemColors.WindowText
    Me._RayObjY_1.ImeMode = System.Windows.Forms.ImeMode.Off
    Me.RayObjY.SetIndex(Me._RayObjY_1, CType(1, Short))
    Me._RayObjY_1.Location = New System.Drawing.Point(140, 209)
    Me._RayObjY_1.MaxLength = 0
    Me._RayObjY_1.Name = "_RayObjY_1"
    Me._RayObjY_1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me._RayObjY_1.Size = New System.Drawing.Size(112, 22)
    Me._RayObjY_1.TabIndex = 1
    '
    'GraphOut
    '
    Me.GraphOut.BackColor = System.Drawing.SystemColors.Control
    Me.GraphOut.Cursor = System.Windows.Forms.Cursors.Default
    Me.GraphOut.ForeColor = System.Drawing.SystemColors.ControlText
    Me.GraphOut.Location = New System.Drawing.Point(171, 323)
    Me.GraphOut.Name = "GraphOut"
    Me.GraphOut.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.GraphOut.Size = New System.Drawing.Size(112, 42)
    Me.GraphOut.TabIndex = 6
    Me.GraphOut.Text = "実行"
    Me.GraphOut.UseVisualStyleBackColor = False
    '
    'Parm1Box
    '
    Me.Parm1Box.AcceptsReturn = True
    Me.Parm1Box.BackColor = System.Drawing.SystemColors.Window
    Me.Parm1Box.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.Parm1Box.ForeColor = System.Drawing.SystemColors.WindowText
    Me.Parm1Box.ImeMode = System.Windows.Forms.ImeMode.Off
    Me.Parm1Box.Location = New System.Drawing.Point(20, 279)
    Me.Parm1Box.MaxLength = 0
    Me.Parm1Box.Name = "Parm1Box"
    Me.Parm1Box.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Parm1Box.Size = New System.Drawing.Size(142, 22)
    Me.Parm1Box.TabIndex = 5
    Me.Parm1Box.Text = "Parm1box"
    '
    '_RayObjY_0
    '
    Me._RayObjY_0.AcceptsReturn = True
    Me._RayObjY_0.BackColor = System.Drawing.SystemColors.Window
    Me._RayObjY_0.Cursor = System.Windows.Forms.Cursors.IBeam
    Me._RayObjY_0.ForeColor = System.Drawing.SystemColors.WindowText
    Me._RayObjY_0.ImeMode = System.Windows.Forms.ImeMode.Off
    Me.RayObjY.SetIndex(Me._RayObjY_0, CType(0, Short))
    Me._RayObjY_0.Location = New System.Drawing.Point(20, 209)
    Me._RayObjY_0.MaxLength = 0
    Me._RayObjY_0.Name = "_RayObjY_0"
    Me._RayObjY_0.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me._RayObjY_0.Size = New System.Drawing.Size(112, 22)
    Me._RayObjY_0.TabIndex = 0
    '
    'CloseButton
    '
    Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
    Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
    Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
    Me.CloseButton.Location = New System.Drawing.Point(318, 323)
    Me.CloseButton.Name = "CloseButton"
    Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.CloseButton.Size = New System.Drawing.Size(102, 42)
    Me.CloseButton.TabIndex = 7
    Me.CloseButton.Text = "閉じる"
    Me.CloseButton.UseVisualStyleBackColor = False
    '
    'Label1
    '
    Me.Label1.BackColor = System.Drawing.SystemColors.Window
    Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label1.Location = New System.Drawing.Point(17, 137)
    Me.Label1.Name = "Label1"
    Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label1.Size = New System.Drawing.Size(542, 42)
    Me.Label1.TabIndex = 15
    Me.Label1.Text = "下記セルに左から順に降順に指定してください。同一の物体高以上になった物点以降は無視されます。"
    '
    '_ObjYLabel_4
    '
    Me._ObjYLabel_4.AutoSize = True
    Me._ObjYLabel_4.BackColor = System.Drawing.SystemColors.Window
    Me._ObjYLabel_4.Cursor = System.Windows.Forms.Cursors.Default
    Me._ObjYLabel_4.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ObjYLabel.SetIndex(Me._ObjYLabel_4, CType(4, Short))
    Me._ObjYLabel_4.Location = New System.Drawing.Point(501, 189)
    Me._ObjYLabel_4.Name = "_ObjYLabel_4"
    Me._ObjYLabel_4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me._ObjYLabel_4.Size = New System.Drawing.Size(69, 15)
    Me._ObjYLabel_4.TabIndex = 14
    Me._ObjYLabel_4.Text = "Y物体高5"
    '
    '_ObjYLabel_3
    '
    Me._ObjYLabel_3.AutoSize = True
    Me._ObjYLabel_3.BackColor = System.Drawing.SystemColors.Window
    Me._ObjYLabel_3.Cursor = System.Windows.Forms.Cursors.Default
    Me._ObjYLabel_3.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ObjYLabel.SetIndex(Me._ObjYLabel_3, CType(3, Short))
    Me._ObjYLabel_3.Location = New System.Drawing.Point(380, 189)
    Me._ObjYLabel_3.Name = "_ObjYLabel_3"
    Me._ObjYLabel_3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me._ObjYLabel_3.Size = New System.Drawing.Size(69, 15)
    Me._ObjYLabel_3.TabIndex = 13
    Me._ObjYLabel_3.Text = "Y物体高4"
    '
    '_ObjYLabel_2
    '
    Me._ObjYLabel_2.AutoSize = True
    Me._ObjYLabel_2.BackColor = System.Drawing.SystemColors.Window
    Me._ObjYLabel_2.Cursor = System.Windows.Forms.Cursors.Default
    Me._ObjYLabel_2.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ObjYLabel.SetIndex(Me._ObjYLabel_2, CType(2, Short))
    Me._ObjYLabel_2.Location = New System.Drawing.Point(263, 189)
    Me._ObjYLabel_2.Name = "_ObjYLabel_2"
    Me._ObjYLabel_2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me._ObjYLabel_2.Size = New System.Drawing.Size(69, 15)
    Me._ObjYLabel_2.TabIndex = 12
    Me._ObjYLabel_2.Text = "Y物体高3"
    '
    '_ObjYLabel_1
    '
    Me._ObjYLabel_1.AutoSize = True
    Me._ObjYLabel_1.BackColor = System.Drawing.SystemColors.Window
    Me._ObjYLabel_1.Cursor = System.Windows.Forms.Cursors.Default
    Me._ObjYLabel_1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ObjYLabel.SetIndex(Me._ObjYLabel_1, CType(1, Short))
    Me._ObjYLabel_1.Location = New System.Drawing.Point(141, 189)
    Me._ObjYLabel_1.Name = "_ObjYLabel_1"
    Me._ObjYLabel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me._ObjYLabel_1.Size = New System.Drawing.Size(69, 15)
    Me._ObjYLabel_1.TabIndex = 11
    Me._ObjYLabel_1.Text = "Y物体高2"
    '
    'LabelP1
    '
    Me.LabelP1.AutoSize = True
    Me.LabelP1.BackColor = System.Drawing.SystemColors.Window
    Me.LabelP1.Cursor = System.Windows.Forms.Cursors.Default
    Me.LabelP1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.LabelP1.Location = New System.Drawing.Point(20, 259)
    Me.LabelP1.Name = "LabelP1"
    Me.LabelP1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.LabelP1.Size = New System.Drawing.Size(88, 15)
    Me.LabelP1.TabIndex = 10
    Me.LabelP1.Text = "デフォーカス量"
    '
    '_ObjYLabel_0
    '
    Me._ObjYLabel_0.AutoSize = True
    Me._ObjYLabel_0.BackColor = System.Drawing.SystemColors.Window
    Me._ObjYLabel_0.Cursor = System.Windows.Forms.Cursors.Default
    Me._ObjYLabel_0.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ObjYLabel.SetIndex(Me._ObjYLabel_0, CType(0, Short))
    Me._ObjYLabel_0.Location = New System.Drawing.Point(21, 189)
    Me._ObjYLabel_0.Name = "_ObjYLabel_0"
    Me._ObjYLabel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me._ObjYLabel_0.Size = New System.Drawing.Size(69, 15)
    Me._ObjYLabel_0.TabIndex = 9
    Me._ObjYLabel_0.Text = "Y物体高1"
    '
    'MidashiLabel1
    '
    Me.MidashiLabel1.BackColor = System.Drawing.SystemColors.Window
    Me.MidashiLabel1.Cursor = System.Windows.Forms.Cursors.Default
    Me.MidashiLabel1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.MidashiLabel1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.MidashiLabel1.Location = New System.Drawing.Point(20, 104)
    Me.MidashiLabel1.Name = "MidashiLabel1"
    Me.MidashiLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.MidashiLabel1.Size = New System.Drawing.Size(592, 22)
    Me.MidashiLabel1.TabIndex = 8
    Me.MidashiLabel1.Text = "物体高の指定（視野定義の物体高を基準とした比率）"
    '
    'MainMenu1
    '
    Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
    Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuClose, Me.Help})
    Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
    Me.MainMenu1.Name = "MainMenu1"
    Me.MainMenu1.Size = New System.Drawing.Size(625, 24)
    Me.MainMenu1.TabIndex = 16
    '
    'MenuClose
    '
    Me.MenuClose.Name = "MenuClose"
    Me.MenuClose.Size = New System.Drawing.Size(56, 20)
    Me.MenuClose.Text = "閉じる"
    '
    'Help
    '
    Me.Help.Name = "Help"
    Me.Help.Size = New System.Drawing.Size(54, 20)
    Me.Help.Text = "ヘルプ"
    '
    'PromptComment
    '
    Me.PromptComment.AutoSize = True
    Me.PromptComment.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.PromptComment.Location = New System.Drawing.Point(20, 40)
    Me.PromptComment.Name = "PromptComment"
    Me.PromptComment.Size = New System.Drawing.Size(406, 17)
    Me.PromptComment.TabIndex = 17
    Me.PromptComment.Text = "指定された複数物点に対する横収差図を出力表示します。"
    '
    'RayEval2G
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.AutoSize = True
    Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.BackColor = System.Drawing.SystemColors.Window
    Me.ClientSize = New System.Drawing.Size(625, 392)
    Me.Controls.Add(Me.PromptComment)
    Me.Controls.Add(Me._RayObjY_4)
    Me.Controls.Add(Me._RayObjY_3)
    Me.Controls.Add(Me._RayObjY_2)
    Me.Controls.Add(Me._RayObjY_1)
    Me.Controls.Add(Me.GraphOut)
    Me.Controls.Add(Me.Parm1Box)
    Me.Controls.Add(Me._RayObjY_0)
    Me.Controls.Add(Me.CloseButton)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me._ObjYLabel_4)
    Me.Controls.Add(Me._ObjYLabel_3)
    Me.Controls.Add(Me._ObjYLabel_2)
    Me.Controls.Add(Me._ObjYLabel_1)
    Me.Controls.Add(Me.LabelP1)
    Me.Controls.Add(Me._ObjYLabel_0)
    Me.Controls.Add(Me.MidashiLabel1)
    Me.Controls.Add(Me.MainMenu1)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Location = New System.Drawing.Point(10, 63)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(631, 319)
    Me.Name = "RayEval2G"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ShowInTaskbar = False
    Me.Text = " 横収差グラフ"
    CType(Me.ObjYLabel, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RayObjY, System.ComponentModel.ISupportInitialize).EndInit()
    Me.MainMenu1.ResumeLayout(False)
    Me.MainMenu1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
  Friend WithEvents PromptComment As System.Windows.Forms.Label
End Class
