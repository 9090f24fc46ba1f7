<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemSet
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents NMItersDefaultBox As System.Windows.Forms.TextBox
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Settei As System.Windows.Forms.Button
    Public WithEvents Label4 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SystemSet))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.NMItersDefaultBox = New System.Windows.Forms.TextBox
        Me.Cancel = New System.Windows.Forms.Button
        Me.Settei = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.HelpButton = New System.Windows.Forms.Button
        Me.DiffNoteCheck = New System.Windows.Forms.CheckBox
        Me.DispBfPosCheck = New System.Windows.Forms.CheckBox
        Me.DispRefSPHcheck = New System.Windows.Forms.CheckBox
        Me.DispChiefOpdCheck = New System.Windows.Forms.CheckBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.LDhilightCheck = New System.Windows.Forms.CheckBox
        Me.LMItersDefaultBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.CheckChiefRayPlot = New System.Windows.Forms.CheckBox
        Me.MTFswitchBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.CheckGRMMTF = New System.Windows.Forms.CheckBox
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'NMItersDefaultBox
        '
        Me.NMItersDefaultBox.AcceptsReturn = True
        Me.NMItersDefaultBox.BackColor = System.Drawing.SystemColors.Window
        Me.NMItersDefaultBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NMItersDefaultBox.Font = New System.Drawing.Font("ＭＳ 明朝", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NMItersDefaultBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NMItersDefaultBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.NMItersDefaultBox.Location = New System.Drawing.Point(596, 371)
        Me.NMItersDefaultBox.MaxLength = 0
        Me.NMItersDefaultBox.Name = "NMItersDefaultBox"
        Me.NMItersDefaultBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NMItersDefaultBox.Size = New System.Drawing.Size(126, 24)
        Me.NMItersDefaultBox.TabIndex = 9
        Me.NMItersDefaultBox.Text = "NMItersDefaultBox"
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(312, 418)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(137, 43)
        Me.Cancel.TabIndex = 11
        Me.Cancel.Text = "閉じる"
        Me.Cancel.UseVisualStyleBackColor = False
        '
        'Settei
        '
        Me.Settei.BackColor = System.Drawing.SystemColors.Control
        Me.Settei.Cursor = System.Windows.Forms.Cursors.Default
        Me.Settei.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Settei.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Settei.Location = New System.Drawing.Point(132, 418)
        Me.Settei.Name = "Settei"
        Me.Settei.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Settei.Size = New System.Drawing.Size(137, 43)
        Me.Settei.TabIndex = 10
        Me.Settei.Text = "設定保存"
        Me.Settei.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("ＭＳ 明朝", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(24, 373)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(485, 17)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Simplex自動補正の実行設定での逐次近似最大回数の暗黙設定値"
        '
        'HelpButton
        '
        Me.HelpButton.BackColor = System.Drawing.SystemColors.Control
        Me.HelpButton.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.5!)
        Me.HelpButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.HelpButton.Location = New System.Drawing.Point(492, 418)
        Me.HelpButton.Name = "HelpButton"
        Me.HelpButton.Size = New System.Drawing.Size(137, 43)
        Me.HelpButton.TabIndex = 12
        Me.HelpButton.Text = "ヘルプ [F1]"
        Me.HelpButton.UseVisualStyleBackColor = False
        '
        'DiffNoteCheck
        '
        Me.DiffNoteCheck.AutoSize = True
        Me.DiffNoteCheck.Font = New System.Drawing.Font("ＭＳ 明朝", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DiffNoteCheck.Location = New System.Drawing.Point(23, 113)
        Me.DiffNoteCheck.Name = "DiffNoteCheck"
        Me.DiffNoteCheck.Size = New System.Drawing.Size(498, 21)
        Me.DiffNoteCheck.TabIndex = 2
        Me.DiffNoteCheck.Text = "MTF評価の出力におけるD-MTF/G-MTF切替情報等の追加表示"
        Me.DiffNoteCheck.UseVisualStyleBackColor = True
        '
        'DispBfPosCheck
        '
        Me.DispBfPosCheck.AutoSize = True
        Me.DispBfPosCheck.Font = New System.Drawing.Font("ＭＳ 明朝", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DispBfPosCheck.Location = New System.Drawing.Point(23, 86)
        Me.DispBfPosCheck.Name = "DispBfPosCheck"
        Me.DispBfPosCheck.Size = New System.Drawing.Size(606, 21)
        Me.DispBfPosCheck.TabIndex = 1
        Me.DispBfPosCheck.Text = "光線収差など出力表示におけるデフォーカスの基準像面位置の追加表示"
        Me.DispBfPosCheck.UseVisualStyleBackColor = True
        '
        'DispRefSPHcheck
        '
        Me.DispRefSPHcheck.AutoSize = True
        Me.DispRefSPHcheck.Font = New System.Drawing.Font("ＭＳ 明朝", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DispRefSPHcheck.Location = New System.Drawing.Point(23, 140)
        Me.DispRefSPHcheck.Name = "DispRefSPHcheck"
        Me.DispRefSPHcheck.Size = New System.Drawing.Size(642, 21)
        Me.DispRefSPHcheck.TabIndex = 3
        Me.DispRefSPHcheck.Text = "波面収差マップ、点像強度分布の出力表示における像側参照球面半径の表示"
        Me.DispRefSPHcheck.UseVisualStyleBackColor = True
        '
        'DispChiefOpdCheck
        '
        Me.DispChiefOpdCheck.AutoSize = True
        Me.DispChiefOpdCheck.Font = New System.Drawing.Font("ＭＳ 明朝", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DispChiefOpdCheck.Location = New System.Drawing.Point(23, 43)
        Me.DispChiefOpdCheck.Name = "DispChiefOpdCheck"
        Me.DispChiefOpdCheck.Size = New System.Drawing.Size(642, 38)
        Me.DispChiefOpdCheck.TabIndex = 0
        Me.DispChiefOpdCheck.Text = "主光線特性の出力表示における像側参照球面R、入射瞳Yシフト量の追加表示" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "およ" & _
            "び単一光線追跡の出力表示におけるOPD（波面収差）値の追加表示"
        Me.DispChiefOpdCheck.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuClose, Me.MenuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(745, 24)
        Me.MenuStrip1.TabIndex = 13
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuClose
        '
        Me.MenuClose.Name = "MenuClose"
        Me.MenuClose.Size = New System.Drawing.Size(58, 20)
        Me.MenuClose.Text = "閉じる"
        '
        'MenuHelp
        '
        Me.MenuHelp.Name = "MenuHelp"
        Me.MenuHelp.Size = New System.Drawing.Size(56, 20)
        Me.MenuHelp.Text = "ヘルプ"
        '
        'LDhilightCheck
        '
        Me.LDhilightCheck.AutoSize = True
        Me.LDhilightCheck.Font = New System.Drawing.Font("ＭＳ 明朝", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LDhilightCheck.Location = New System.Drawing.Point(23, 167)
        Me.LDhilightCheck.Name = "LDhilightCheck"
        Me.LDhilightCheck.Size = New System.Drawing.Size(462, 21)
        Me.LDhilightCheck.TabIndex = 4
        Me.LDhilightCheck.Text = "光路図表示におけるセル選択面の強調表示の暗黙設定" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.LDhilightCheck.UseVisualStyleBackColor = True
        '
        'LMItersDefaultBox
        '
        Me.LMItersDefaultBox.AcceptsReturn = True
        Me.LMItersDefaultBox.BackColor = System.Drawing.SystemColors.Window
        Me.LMItersDefaultBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LMItersDefaultBox.Font = New System.Drawing.Font("ＭＳ 明朝", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LMItersDefaultBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LMItersDefaultBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.LMItersDefaultBox.Location = New System.Drawing.Point(596, 346)
        Me.LMItersDefaultBox.MaxLength = 0
        Me.LMItersDefaultBox.Name = "LMItersDefaultBox"
        Me.LMItersDefaultBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LMItersDefaultBox.Size = New System.Drawing.Size(126, 24)
        Me.LMItersDefaultBox.TabIndex = 8
        Me.LMItersDefaultBox.Text = "LMItersDefaultBox"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ 明朝", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(24, 346)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(485, 17)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "DLS自動補正の実行設定での逐次近似最大回数の暗黙設定値"
        '
        'CheckChiefRayPlot
        '
        Me.CheckChiefRayPlot.AutoSize = True
        Me.CheckChiefRayPlot.Font = New System.Drawing.Font("ＭＳ 明朝", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckChiefRayPlot.Location = New System.Drawing.Point(23, 194)
        Me.CheckChiefRayPlot.Name = "CheckChiefRayPlot"
        Me.CheckChiefRayPlot.Size = New System.Drawing.Size(336, 21)
        Me.CheckChiefRayPlot.TabIndex = 5
        Me.CheckChiefRayPlot.Text = "光路図表示における主光線追跡の表示"
        Me.CheckChiefRayPlot.UseVisualStyleBackColor = True
        '
        'MTFswitchBox
        '
        Me.MTFswitchBox.AcceptsReturn = True
        Me.MTFswitchBox.BackColor = System.Drawing.SystemColors.Window
        Me.MTFswitchBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MTFswitchBox.Font = New System.Drawing.Font("ＭＳ 明朝", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MTFswitchBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MTFswitchBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.MTFswitchBox.Location = New System.Drawing.Point(596, 318)
        Me.MTFswitchBox.MaxLength = 0
        Me.MTFswitchBox.Name = "MTFswitchBox"
        Me.MTFswitchBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MTFswitchBox.Size = New System.Drawing.Size(126, 24)
        Me.MTFswitchBox.TabIndex = 7
        Me.MTFswitchBox.Text = "MTFswitchBox"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("ＭＳ 明朝", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(24, 318)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(485, 17)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "MTF計算で波動光学的計算から幾何光学的計算への切替指標"
        '
        'CheckGRMMTF
        '
        Me.CheckGRMMTF.AutoSize = True
        Me.CheckGRMMTF.Font = New System.Drawing.Font("ＭＳ 明朝", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckGRMMTF.Location = New System.Drawing.Point(23, 221)
        Me.CheckGRMMTF.Name = "CheckGRMMTF"
        Me.CheckGRMMTF.Size = New System.Drawing.Size(579, 21)
        Me.CheckGRMMTF.TabIndex = 6
        Me.CheckGRMMTF.Text = "一覧グラフのMTF表示で直接積分MTFの選択（デフォルトはFFT-MTF）"
        Me.CheckGRMMTF.UseVisualStyleBackColor = True
        Me.CheckGRMMTF.Visible = False
        '
        'SystemSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(745, 473)
        Me.Controls.Add(Me.CheckGRMMTF)
        Me.Controls.Add(Me.MTFswitchBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CheckChiefRayPlot)
        Me.Controls.Add(Me.LMItersDefaultBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LDhilightCheck)
        Me.Controls.Add(Me.DispChiefOpdCheck)
        Me.Controls.Add(Me.DispRefSPHcheck)
        Me.Controls.Add(Me.DispBfPosCheck)
        Me.Controls.Add(Me.DiffNoteCheck)
        Me.Controls.Add(Me.HelpButton)
        Me.Controls.Add(Me.NMItersDefaultBox)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Settei)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(34, 129)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SystemSet"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "システム設定"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents HelpButton As System.Windows.Forms.Button
    Friend WithEvents DiffNoteCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DispBfPosCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DispRefSPHcheck As System.Windows.Forms.CheckBox
    Friend WithEvents DispChiefOpdCheck As System.Windows.Forms.CheckBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LDhilightCheck As System.Windows.Forms.CheckBox
    Public WithEvents LMItersDefaultBox As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckChiefRayPlot As System.Windows.Forms.CheckBox
    Public WithEvents MTFswitchBox As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckGRMMTF As System.Windows.Forms.CheckBox
End Class
