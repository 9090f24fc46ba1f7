<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class LensDrawG
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents DrawOption As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuZoomIn As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuZoomOut As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuZoomOutDefault As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuZoom As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MoveRight As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MoveLeft As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MoveUp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MoveDown As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MoveOrigin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Move_Renamed As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents CopyGraph As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents AddSingleRay As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents UpdateDraw As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LensDrawG))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.DrawOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuZoomOutDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.Move_Renamed = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveOrigin = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyGraph = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddSingleRay = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateDraw = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToOrig = New System.Windows.Forms.ToolStripMenuItem()
        Me.DrawP = New System.Windows.Forms.PictureBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.DrawQ = New System.Windows.Forms.PictureBox()
        Me.MainMenu1.SuspendLayout()
        CType(Me.DrawP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrawQ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuClose, Me.DrawOption, Me.MnuZoom, Me.Move_Renamed, Me.CopyGraph, Me.AddSingleRay, Me.UpdateDraw, Me.ZoomIn, Me.ZoomOut, Me.ToLeft, Me.ToRight, Me.ToUp, Me.ToDown, Me.ToOrig, Me.HelpMenu})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.ShowItemToolTips = True
        Me.MainMenu1.Size = New System.Drawing.Size(1924, 28)
        Me.MainMenu1.TabIndex = 1
        '
        'MnuClose
        '
        Me.MnuClose.Name = "MnuClose"
        Me.MnuClose.Size = New System.Drawing.Size(58, 24)
        Me.MnuClose.Text = "閉じる"
        '
        'DrawOption
        '
        Me.DrawOption.Name = "DrawOption"
        Me.DrawOption.Size = New System.Drawing.Size(81, 24)
        Me.DrawOption.Text = "描画条件"
        '
        'MnuZoom
        '
        Me.MnuZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuZoomIn, Me.MnuZoomOut, Me.MnuZoomOutDefault})
        Me.MnuZoom.Name = "MnuZoom"
        Me.MnuZoom.Size = New System.Drawing.Size(89, 24)
        Me.MnuZoom.Text = "拡大/縮小"
        Me.MnuZoom.Visible = False
        '
        'MnuZoomIn
        '
        Me.MnuZoomIn.Image = CType(resources.GetObject("MnuZoomIn.Image"), System.Drawing.Image)
        Me.MnuZoomIn.Name = "MnuZoomIn"
        Me.MnuZoomIn.Size = New System.Drawing.Size(208, 26)
        Me.MnuZoomIn.Text = "拡大"
        '
        'MnuZoomOut
        '
        Me.MnuZoomOut.Image = CType(resources.GetObject("MnuZoomOut.Image"), System.Drawing.Image)
        Me.MnuZoomOut.Name = "MnuZoomOut"
        Me.MnuZoomOut.Size = New System.Drawing.Size(208, 26)
        Me.MnuZoomOut.Text = "縮小"
        '
        'MnuZoomOutDefault
        '
        Me.MnuZoomOutDefault.Image = CType(resources.GetObject("MnuZoomOutDefault.Image"), System.Drawing.Image)
        Me.MnuZoomOutDefault.Name = "MnuZoomOutDefault"
        Me.MnuZoomOutDefault.Size = New System.Drawing.Size(208, 26)
        Me.MnuZoomOutDefault.Text = "元サイス（デフォルト）"
        '
        'Move_Renamed
        '
        Me.Move_Renamed.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MoveRight, Me.MoveLeft, Me.MoveUp, Me.MoveDown, Me.MoveOrigin})
        Me.Move_Renamed.Name = "Move_Renamed"
        Me.Move_Renamed.Size = New System.Drawing.Size(51, 24)
        Me.Move_Renamed.Text = "移動"
        Me.Move_Renamed.Visible = False
        '
        'MoveRight
        '
        Me.MoveRight.Image = CType(resources.GetObject("MoveRight.Image"), System.Drawing.Image)
        Me.MoveRight.Name = "MoveRight"
        Me.MoveRight.Size = New System.Drawing.Size(204, 26)
        Me.MoveRight.Text = "→"
        '
        'MoveLeft
        '
        Me.MoveLeft.Image = CType(resources.GetObject("MoveLeft.Image"), System.Drawing.Image)
        Me.MoveLeft.Name = "MoveLeft"
        Me.MoveLeft.Size = New System.Drawing.Size(204, 26)
        Me.MoveLeft.Text = "←"
        '
        'MoveUp
        '
        Me.MoveUp.Image = CType(resources.GetObject("MoveUp.Image"), System.Drawing.Image)
        Me.MoveUp.Name = "MoveUp"
        Me.MoveUp.Size = New System.Drawing.Size(204, 26)
        Me.MoveUp.Text = "↑"
        '
        'MoveDown
        '
        Me.MoveDown.Image = CType(resources.GetObject("MoveDown.Image"), System.Drawing.Image)
        Me.MoveDown.Name = "MoveDown"
        Me.MoveDown.Size = New System.Drawing.Size(204, 26)
        Me.MoveDown.Text = "↓"
        '
        'MoveOrigin
        '
        Me.MoveOrigin.Image = CType(resources.GetObject("MoveOrigin.Image"), System.Drawing.Image)
        Me.MoveOrigin.Name = "MoveOrigin"
        Me.MoveOrigin.Size = New System.Drawing.Size(204, 26)
        Me.MoveOrigin.Text = "元位置（デフォルト）"
        '
        'CopyGraph
        '
        Me.CopyGraph.Name = "CopyGraph"
        Me.CopyGraph.Size = New System.Drawing.Size(54, 24)
        Me.CopyGraph.Text = "コピー"
        '
        'HelpMenu
        '
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Size = New System.Drawing.Size(56, 24)
        Me.HelpMenu.Text = "ヘルプ"
        '
        'AddSingleRay
        '
        Me.AddSingleRay.Name = "AddSingleRay"
        Me.AddSingleRay.Size = New System.Drawing.Size(140, 24)
        Me.AddSingleRay.Text = "シングル光線の追加"
        Me.AddSingleRay.Visible = False
        '
        'UpdateDraw
        '
        Me.UpdateDraw.Name = "UpdateDraw"
        Me.UpdateDraw.Size = New System.Drawing.Size(66, 24)
        Me.UpdateDraw.Text = "再描画"
        Me.UpdateDraw.Visible = False
        '
        'ZoomIn
        '
        Me.ZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomIn.Image = CType(resources.GetObject("ZoomIn.Image"), System.Drawing.Image)
        Me.ZoomIn.Name = "ZoomIn"
        Me.ZoomIn.Size = New System.Drawing.Size(34, 24)
        Me.ZoomIn.Text = "拡大"
        '
        'ZoomOut
        '
        Me.ZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomOut.Image = CType(resources.GetObject("ZoomOut.Image"), System.Drawing.Image)
        Me.ZoomOut.Name = "ZoomOut"
        Me.ZoomOut.Size = New System.Drawing.Size(34, 24)
        Me.ZoomOut.Text = "縮小"
        '
        'ToLeft
        '
        Me.ToLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToLeft.Image = CType(resources.GetObject("ToLeft.Image"), System.Drawing.Image)
        Me.ToLeft.Name = "ToLeft"
        Me.ToLeft.Size = New System.Drawing.Size(34, 24)
        Me.ToLeft.Text = "←"
        '
        'ToRight
        '
        Me.ToRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToRight.Image = CType(resources.GetObject("ToRight.Image"), System.Drawing.Image)
        Me.ToRight.Name = "ToRight"
        Me.ToRight.Size = New System.Drawing.Size(34, 24)
        Me.ToRight.Text = "→"
        '
        'ToUp
        '
        Me.ToUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToUp.Image = CType(resources.GetObject("ToUp.Image"), System.Drawing.Image)
        Me.ToUp.Name = "ToUp"
        Me.ToUp.Size = New System.Drawing.Size(34, 24)
        Me.ToUp.Text = "↑"
        '
        'ToDown
        '
        Me.ToDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToDown.Image = CType(resources.GetObject("ToDown.Image"), System.Drawing.Image)
        Me.ToDown.Name = "ToDown"
        Me.ToDown.Size = New System.Drawing.Size(34, 24)
        Me.ToDown.Text = "↓"
        '
        'ToOrig
        '
        Me.ToOrig.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToOrig.Image = CType(resources.GetObject("ToOrig.Image"), System.Drawing.Image)
        Me.ToOrig.Name = "ToOrig"
        Me.ToOrig.Size = New System.Drawing.Size(34, 24)
        Me.ToOrig.Text = "＊"
        '
        'DrawP
        '
        Me.DrawP.Location = New System.Drawing.Point(0, 83)
        Me.DrawP.Name = "DrawP"
        Me.DrawP.Size = New System.Drawing.Size(580, 315)
        Me.DrawP.TabIndex = 2
        Me.DrawP.TabStop = False
        '
        'DrawQ
        '
        Me.DrawQ.Location = New System.Drawing.Point(0, 31)
        Me.DrawQ.Name = "DrawQ"
        Me.DrawQ.Size = New System.Drawing.Size(500, 459)
        Me.DrawQ.TabIndex = 3
        Me.DrawQ.TabStop = False
        '
        'LensDrawG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(1924, 1057)
        Me.Controls.Add(Me.DrawP)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.DrawQ)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(14, 38)
        Me.MinimizeBox = False
        Me.Name = "LensDrawG"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "光路図"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.DrawP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrawQ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Friend WithEvents MnuClose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents DrawP As System.Windows.Forms.PictureBox
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Friend WithEvents HelpMenu As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ZoomIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToLeft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToRight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToOrig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DrawQ As System.Windows.Forms.PictureBox
#End Region
End Class
