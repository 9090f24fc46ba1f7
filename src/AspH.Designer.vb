<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class AspH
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents PlotDisp As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents _PlotDisp_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	Private components As System.ComponentModel.IContainer
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AspH))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PlotDisp = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._PlotDisp_1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.PanelH = New System.Windows.Forms.Panel
        Me.DrawH = New System.Windows.Forms.PictureBox
        CType(Me.PlotDisp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.PanelH.SuspendLayout()
        CType(Me.DrawH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PlotDisp
        '
        Me.PlotDisp.SetIndex(Me._PlotDisp_1, CType(1, Short))
        '
        '_PlotDisp_1
        '
        Me._PlotDisp_1.Name = "_PlotDisp_1"
        Me._PlotDisp_1.Size = New System.Drawing.Size(97, 27)
        Me._PlotDisp_1.Text = "グラフ表示"
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._PlotDisp_1})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(568, 31)
        Me.MainMenu1.TabIndex = 0
        '
        'PanelH
        '
        Me.PanelH.AutoScroll = True
        Me.PanelH.Controls.Add(Me.DrawH)
        Me.PanelH.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelH.Location = New System.Drawing.Point(0, 31)
        Me.PanelH.Name = "PanelH"
        Me.PanelH.Size = New System.Drawing.Size(568, 351)
        Me.PanelH.TabIndex = 1
        '
        'DrawH
        '
        Me.DrawH.Location = New System.Drawing.Point(0, 0)
        Me.DrawH.Name = "DrawH"
        Me.DrawH.Size = New System.Drawing.Size(2000, 3000)
        Me.DrawH.TabIndex = 0
        Me.DrawH.TabStop = False
        '
        'AspH
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(10, 10)
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(568, 382)
        Me.Controls.Add(Me.PanelH)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 52)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AspH"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "関数近似"
        CType(Me.PlotDisp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.PanelH.ResumeLayout(False)
        CType(Me.DrawH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelH As System.Windows.Forms.Panel
    Friend WithEvents DrawH As System.Windows.Forms.PictureBox
#End Region
End Class
