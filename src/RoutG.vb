<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class RoutG
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	''' <summary>
	''' Building the controls here leaves OutP, OutQ, PlotAiryDisk, MenuNumeric and Copy2 hidden, so
	''' the form opens showing only the menu strip until other code makes them visible.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		InitializeComponent()
	End Sub
	'Form はコンポーネント一覧をクリーンアップするために Dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True only on an explicit Dispose call; on the finalizer path the managed
		' container is left alone and only the base class cleans up.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	''' <summary>
	''' The container owns ToolTip1, so disposing it in Dispose also releases the tooltip.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' OutQ sits at x 386 to the right of OutP at x 0, both just below the 24-pixel menu strip at y
	''' 27.
	''' </summary>
	Public WithEvents OutQ As System.Windows.Forms.PictureBox
    Public WithEvents OutP As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Close_Renamed, SpdScaleMenu, Copy, PlotAiryDisk, MenuNumeric, Copy2, SaveToFile and
    ''' SaveToFile2 are the top-level menu entries in that order; Copy and SaveToFile each open a
    ''' spot, aperture and both submenu.
    ''' </summary>
    Public WithEvents Close_Renamed As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents SpdScaleMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents CopySpot As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents CopyEnt As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents CopyAll As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents Copy As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' AiryDiskON and AiryDiskOFF only appear under PlotAiryDisk, which starts hidden.
    ''' </summary>
    Public WithEvents AiryDiskON As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents AiryDiskOFF As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents PlotAiryDisk As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Copy2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RoutG))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OutQ = New System.Windows.Forms.PictureBox()
        Me.OutP = New System.Windows.Forms.PictureBox()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.Close_Renamed = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpdScaleMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopySpot = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyEnt = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlotAiryDisk = New System.Windows.Forms.ToolStripMenuItem()
        Me.AiryDiskON = New System.Windows.Forms.ToolStripMenuItem()
        Me.AiryDiskOFF = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuNumeric = New System.Windows.Forms.ToolStripMenuItem()
        Me.Copy2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveSpot = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAperture = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveBoth = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToFile2 = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.OutQ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OutP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OutQ
        '
        Me.OutQ.BackColor = System.Drawing.SystemColors.Window
        Me.OutQ.Cursor = System.Windows.Forms.Cursors.Default
        Me.OutQ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OutQ.Location = New System.Drawing.Point(386, 27)
        Me.OutQ.MinimumSize = New System.Drawing.Size(300, 200)
        Me.OutQ.Name = "OutQ"
        Me.OutQ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OutQ.Size = New System.Drawing.Size(500, 700)
        Me.OutQ.TabIndex = 1
        Me.OutQ.TabStop = False
        Me.OutQ.Visible = False
        '
        'OutP
        '
        Me.OutP.BackColor = System.Drawing.SystemColors.Window
        Me.OutP.Cursor = System.Windows.Forms.Cursors.Default
        Me.OutP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OutP.Location = New System.Drawing.Point(0, 27)
        Me.OutP.MinimumSize = New System.Drawing.Size(300, 200)
        Me.OutP.Name = "OutP"
        Me.OutP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OutP.Size = New System.Drawing.Size(500, 700)
        Me.OutP.TabIndex = 0
        Me.OutP.TabStop = False
        Me.OutP.Visible = False
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Close_Renamed, Me.SpdScaleMenu, Me.Copy, Me.PlotAiryDisk, Me.MenuNumeric, Me.Copy2, Me.SaveToFile, Me.SaveToFile2})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(789, 24)
        Me.MainMenu1.TabIndex = 2
        '
        'Close_Renamed
        '
        Me.Close_Renamed.Name = "Close_Renamed"
        Me.Close_Renamed.Size = New System.Drawing.Size(58, 20)
        Me.Close_Renamed.Text = "閉じる"
        '
        'SpdScaleMenu
        '
        Me.SpdScaleMenu.Name = "SpdScaleMenu"
        Me.SpdScaleMenu.Size = New System.Drawing.Size(88, 20)
        Me.SpdScaleMenu.Text = "スケーリング"
        '
        'Copy
        '
        Me.Copy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopySpot, Me.CopyEnt, Me.CopyAll})
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(54, 20)
        Me.Copy.Text = "コピー"
        '
        'CopySpot
        '
        Me.CopySpot.Name = "CopySpot"
        Me.CopySpot.Size = New System.Drawing.Size(146, 26)
        Me.CopySpot.Text = "スポット図"
        '
        'CopyEnt
        '
        Me.CopyEnt.Name = "CopyEnt"
        Me.CopyEnt.Size = New System.Drawing.Size(146, 26)
        Me.CopyEnt.Text = "開口図"
        '
        'CopyAll
        '
        Me.CopyAll.Name = "CopyAll"
        Me.CopyAll.Size = New System.Drawing.Size(146, 26)
        Me.CopyAll.Text = "両方"
        '
        'PlotAiryDisk
        '
        Me.PlotAiryDisk.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AiryDiskON, Me.AiryDiskOFF})
        Me.PlotAiryDisk.Name = "PlotAiryDisk"
        Me.PlotAiryDisk.Size = New System.Drawing.Size(135, 20)
        Me.PlotAiryDisk.Text = "エアリーディスク半径"
        Me.PlotAiryDisk.Visible = False
        '
        'AiryDiskON
        '
        Me.AiryDiskON.Name = "AiryDiskON"
        Me.AiryDiskON.Size = New System.Drawing.Size(115, 26)
        Me.AiryDiskON.Text = "ON"
        '
        'AiryDiskOFF
        '
        Me.AiryDiskOFF.Name = "AiryDiskOFF"
        Me.AiryDiskOFF.Size = New System.Drawing.Size(115, 26)
        Me.AiryDiskOFF.Text = "OFF"
        '
        'MenuNumeric
        '
        Me.MenuNumeric.Name = "MenuNumeric"
        Me.MenuNumeric.Size = New System.Drawing.Size(81, 20)
        Me.MenuNumeric.Text = "数値表示"
        Me.MenuNumeric.Visible = False
        '
        'Copy2
        '
        Me.Copy2.Name = "Copy2"
        Me.Copy2.Size = New System.Drawing.Size(54, 20)
        Me.Copy2.Text = "コピー"
        Me.Copy2.Visible = False
        '
        'SaveToFile
        '
        Me.SaveToFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveSpot, Me.SaveAperture, Me.SaveBoth})
        Me.SaveToFile.Name = "SaveToFile"
        Me.SaveToFile.Size = New System.Drawing.Size(105, 20)
        Me.SaveToFile.Text = "ファイルへ保存"
        '
        'SaveSpot
        '
        Me.SaveSpot.Name = "SaveSpot"
        Me.SaveSpot.Size = New System.Drawing.Size(146, 26)
        Me.SaveSpot.Text = "スポット図"
        '
        'SaveAperture
        '
        Me.SaveAperture.Name = "SaveAperture"
        Me.SaveAperture.Size = New System.Drawing.Size(146, 26)
        Me.SaveAperture.Text = "開口図"
        '
        'SaveBoth
        '
        Me.SaveBoth.Name = "SaveBoth"
        Me.SaveBoth.Size = New System.Drawing.Size(146, 26)
        Me.SaveBoth.Text = "両方"
        '
        'SaveToFile2
        '
        Me.SaveToFile2.Name = "SaveToFile2"
        Me.SaveToFile2.Size = New System.Drawing.Size(105, 20)
        Me.SaveToFile2.Text = "ファイルへ保存"
        '
        'RoutG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(789, 338)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.OutQ)
        Me.Controls.Add(Me.OutP)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(50, 53)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RoutG"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form1"
        CType(Me.OutQ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OutP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Copy2 and SaveToFile2 have no submenus, unlike Copy and SaveToFile, so their clicks must act
    ''' directly.
    ''' </summary>
    Friend WithEvents MenuNumeric As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveSpot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAperture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveBoth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToFile2 As System.Windows.Forms.ToolStripMenuItem
#End Region

    Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    ''' <summary>
    ''' The GDI raster operation that copies source pixels to the destination unchanged.
    ''' </summary>
    Private Const SRCCOPY As Integer = 13369376
    Private iwStart As Short
    Private iwEnd As Short
    Private iWave As Short
    Private Entr As Double
    Private EntrDelta As Double
    Private Nspdi As Integer
    Private Nspdii As Integer
    Private xref As Double
    Private yref As Double
    Private bmpWork As Bitmap

    ''' <summary>
    ''' コントロールの内部をキャプチャし、Bitmapオブジェクトに格納する
    ''' </summary>
    ''' <param name="ctrl">キャプチャするコントロール</param>
    ''' <returns>キャプチャされた内容が描画されたBitmap</returns>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap

        ' BitBlt reads the control's on-screen device context, so only what is currently visible
        ' is captured; areas covered by other windows come out as whatever covers them.
        Dim mg As Graphics = ctrl.CreateGraphics()
        ' The bitmap is sized to the client rectangle, so borders and non-client areas are
        ' excluded. The caller owns the returned bitmap and must dispose it.
        Dim bmp As New Bitmap(ctrl.ClientRectangle.Width, _
                              ctrl.ClientRectangle.Height, mg)
        ' A Graphics over the new bitmap supplies the destination device context for BitBlt.
        Dim mgc As Graphics = Graphics.FromImage(bmp)
        Dim mdc1 As IntPtr = mg.GetHdc()
        Dim mdc2 As IntPtr = mgc.GetHdc()

        ' Copies the full bitmap size from the control's top-left corner into the bitmap's
        ' top-left corner.
        BitBlt(mdc2, 0, 0, bmp.Width, bmp.Height, _
               mdc1, 0, 0, SRCCOPY)

        ' Each HDC must be released before its Graphics is disposed; a Graphics cannot be drawn on
        ' while its HDC is held.
        mg.ReleaseHdc(mdc1)
        mgc.ReleaseHdc(mdc2)
        mgc.Dispose()
        mg.Dispose()

        Return bmp
    End Function

	''' <summary>
	''' Right-aligns Moji so it ends ColHaba past the start; Object1 is late-bound and must provide
	''' TextWidth, CurrentX and Print. Example: ColHaba 100, text width 30, startx 20 gives CurrentX
	''' 90, so the text ends at 120.
	''' </summary>
	Private Sub DispOneFormG(ByRef Object1 As Object, ByRef Moji As Object, ByRef startx As Object, ByRef cont As Object)
        Dim LenTab As Double
        ' Late binding resolves TextWidth at run time, so Object1 lacking it throws a
        ' MissingMemberException here rather than failing to compile.
        LenTab = Object1.TextWidth(Moji)
        ' A startx of 0 means continue from the current position, so a column cannot be anchored
        ' at exactly 0.
        If startx = 0 Then
            ' Example: CurrentX 40, ColHaba 100 and text width 30 give CurrentX 110, so the text
            ' ends at 140.
            Object1.CurrentX = Object1.CurrentX + ColHaba - LenTab
        Else
            Object1.CurrentX = startx + ColHaba - LenTab
        End If
        ' Both branches make the same Print call, so the value of cont does not change the output.
        If cont = 1 Then
            Object1.Print(Moji)
        Else
            Object1.Print(Moji)
        End If
    End Sub

End Class
