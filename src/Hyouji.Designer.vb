<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Hyouji
	Inherits System.Windows.Forms.Form

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents Modoru As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents _Modoru_1 As ToolStripMenuItem
    Public WithEvents Copy As ToolStripMenuItem
    Public WithEvents SaveLensPosition As ToolStripMenuItem
    Public WithEvents MovePlot As ToolStripMenuItem
    Public WithEvents MainMenu1 As MenuStrip

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Hyouji))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Modoru = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._Modoru_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveLensPosition = New System.Windows.Forms.ToolStripMenuItem()
        Me.MovePlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.DrawP = New System.Windows.Forms.PictureBox()
        CType(Me.Modoru, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        CType(Me.DrawP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Modoru
        '
        '
        '_Modoru_1
        '
        Me.Modoru.SetIndex(Me._Modoru_1, CType(1, Short))
        Me._Modoru_1.Name = "_Modoru_1"
        Me._Modoru_1.Size = New System.Drawing.Size(73, 29)
        Me._Modoru_1.Text = "閉じる"
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Modoru_1, Me.Copy, Me.SaveLensPosition, Me.MovePlot})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.ShowItemToolTips = True
        Me.MainMenu1.Size = New System.Drawing.Size(2000, 33)
        Me.MainMenu1.TabIndex = 0
        '
        'Copy
        '
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(66, 29)
        Me.Copy.Text = "コピー"
        '
        'SaveLensPosition
        '
        Me.SaveLensPosition.Name = "SaveLensPosition"
        Me.SaveLensPosition.Size = New System.Drawing.Size(115, 29)
        Me.SaveLensPosition.Text = "ファイル保存"
        '
        'MovePlot
        '
        Me.MovePlot.Name = "MovePlot"
        Me.MovePlot.Size = New System.Drawing.Size(136, 29)
        Me.MovePlot.Text = "ﾚﾝｽﾞ群移動図"
        '
        'DrawP
        '
        Me.DrawP.Location = New System.Drawing.Point(0, 27)
        Me.DrawP.Name = "DrawP"
        Me.DrawP.Size = New System.Drawing.Size(2000, 3000)
        Me.DrawP.TabIndex = 1
        Me.DrawP.TabStop = False
        '
        'Hyouji
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(933, 1036)
        Me.Controls.Add(Me.DrawP)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(40, 179)
        Me.Name = "Hyouji"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "ポジション探索の表示"
        CType(Me.Modoru, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.DrawP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DrawP As System.Windows.Forms.PictureBox
End Class
