Imports CheckDrive.drive_info
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Security
Partial Friend Class GraphReport
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナによって生成されたコード "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GraphReport))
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
        Me.AddSingleRay = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateDraw = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToOrig = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbeScale = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.DrawP = New System.Windows.Forms.PictureBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.DrawQ = New System.Windows.Forms.PictureBox()
        Me.DrawR = New System.Windows.Forms.PictureBox()
        Me.DrawU = New System.Windows.Forms.PictureBox()
        Me.DrawT = New System.Windows.Forms.PictureBox()
        Me.FreeText = New System.Windows.Forms.TextBox()
        Me.ParaxText = New System.Windows.Forms.TextBox()
        Me.MainMenu1.SuspendLayout()
        CType(Me.DrawP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrawQ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrawR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrawU, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrawT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuClose, Me.DrawOption, Me.MnuZoom, Me.Move_Renamed, Me.CopyGraph, Me.AddSingleRay, Me.UpdateDraw, Me.ZoomIn, Me.ZoomOut, Me.ToLeft, Me.ToRight, Me.ToUp, Me.ToDown, Me.ToOrig, Me.AbeScale, Me.HelpMenu})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.ShowItemToolTips = True
        Me.MainMenu1.Size = New System.Drawing.Size(1354, 28)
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
        'AbeScale
        '
        Me.AbeScale.Name = "AbeScale"
        Me.AbeScale.Size = New System.Drawing.Size(98, 24)
        Me.AbeScale.Text = "収差スケール"
        '
        'HelpMenu
        '
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Size = New System.Drawing.Size(56, 24)
        Me.HelpMenu.Text = "ヘルプ"
        Me.HelpMenu.Visible = False
        '
        'DrawP
        '
        Me.DrawP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DrawP.Location = New System.Drawing.Point(-20, 31)
        Me.DrawP.MinimumSize = New System.Drawing.Size(500, 350)
        Me.DrawP.Name = "DrawP"
        Me.DrawP.Size = New System.Drawing.Size(500, 350)
        Me.DrawP.TabIndex = 2
        Me.DrawP.TabStop = False
        '
        'DrawQ
        '
        Me.DrawQ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DrawQ.Location = New System.Drawing.Point(0, 501)
        Me.DrawQ.Name = "DrawQ"
        Me.DrawQ.Size = New System.Drawing.Size(405, 51)
        Me.DrawQ.TabIndex = 3
        Me.DrawQ.TabStop = False
        Me.DrawQ.Visible = False
        '
        'DrawR
        '
        Me.DrawR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DrawR.Location = New System.Drawing.Point(-3, 232)
        Me.DrawR.Margin = New System.Windows.Forms.Padding(0)
        Me.DrawR.Name = "DrawR"
        Me.DrawR.Size = New System.Drawing.Size(405, 266)
        Me.DrawR.TabIndex = 4
        Me.DrawR.TabStop = False
        '
        'DrawU
        '
        Me.DrawU.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DrawU.Location = New System.Drawing.Point(477, 31)
        Me.DrawU.Name = "DrawU"
        Me.DrawU.Size = New System.Drawing.Size(405, 184)
        Me.DrawU.TabIndex = 6
        Me.DrawU.TabStop = False
        '
        'DrawT
        '
        Me.DrawT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DrawT.Location = New System.Drawing.Point(405, 232)
        Me.DrawT.Name = "DrawT"
        Me.DrawT.Size = New System.Drawing.Size(405, 266)
        Me.DrawT.TabIndex = 7
        Me.DrawT.TabStop = False
        '
        'FreeText
        '
        Me.FreeText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FreeText.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FreeText.Location = New System.Drawing.Point(405, 504)
        Me.FreeText.Multiline = True
        Me.FreeText.Name = "FreeText"
        Me.FreeText.Size = New System.Drawing.Size(402, 51)
        Me.FreeText.TabIndex = 8
        Me.FreeText.Text = "Free Text"
        '
        'ParaxText
        '
        Me.ParaxText.BackColor = System.Drawing.SystemColors.Window
        Me.ParaxText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ParaxText.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ParaxText.Location = New System.Drawing.Point(0, 506)
        Me.ParaxText.Multiline = True
        Me.ParaxText.Name = "ParaxText"
        Me.ParaxText.ReadOnly = True
        Me.ParaxText.Size = New System.Drawing.Size(100, 22)
        Me.ParaxText.TabIndex = 11
        Me.ParaxText.Text = "Parax Text"
        '
        'GraphReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(1354, 738)
        Me.Controls.Add(Me.ParaxText)
        Me.Controls.Add(Me.FreeText)
        Me.Controls.Add(Me.DrawT)
        Me.Controls.Add(Me.DrawU)
        Me.Controls.Add(Me.DrawR)
        Me.Controls.Add(Me.DrawP)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.DrawQ)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 38)
        Me.MinimizeBox = False
        Me.Name = "GraphReport"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me, False)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "光路図"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.DrawP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrawQ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrawR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrawU, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrawT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' DrawP is the canvas DrawBase paints on. Its bitmap is created at DrawP's current size the
    ''' first time DrawBase finds no image.
    ''' </summary>
    Public WithEvents DrawP As System.Windows.Forms.PictureBox
    Public WithEvents DrawU As System.Windows.Forms.PictureBox
    Public WithEvents DrawT As System.Windows.Forms.PictureBox
#End Region

    ''' <summary>
    ''' DrawToBitmap asks the control to render itself into the bitmap, border included, which is
    ''' why the bitmap uses Width and Height instead of the client size.
    ''' </summary>
    Public Function CaptureControl3(ByVal ctrl As Control) As Bitmap
        Dim bmp As New Bitmap(ctrl.Width, ctrl.Height)
        ctrl.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
        Return bmp
    End Function
    Private Declare Function BitBlt2 Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean


    ''' <summary>
    ''' This makes a bitmap at the control's client size and copies the on-screen pixels of the
    ''' control's device context into the bitmap's device context with BitBlt.
    ''' </summary>
    Public Function CaptureControl2(ByVal ctrl As Control) As Bitmap
        '描画先とするImageオブジェクトを作成する
        Dim g As Graphics = ctrl.CreateGraphics()

        ' Passing g gives the bitmap the screen graphics' resolution. ClientRectangle leaves out
        ' the border and title bar, so the copy starts at the client origin 0,0.
        Dim myBitmap As Bitmap = New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, g)
        Dim mem_g As Graphics = Graphics.FromImage(myBitmap)

        Dim dc1 As IntPtr = g.GetHdc()
        Dim dc2 As IntPtr = mem_g.GetHdc()
        ' SRCCOPY (&HCC0020) is a straight copy of the screen pixels into the bitmap.
        BitBlt(dc2, 0, 0, _
  myBitmap.Width, myBitmap.Height, dc1, 0, 0, SRCCOPY)

        ' Each GetHdc is released on the same Graphics before that Graphics is disposed. While a
        ' handle is held, the Graphics object cannot be used for drawing.
        g.ReleaseHdc(dc1)
        mem_g.ReleaseHdc(dc2)
        mem_g.Dispose()
        g.Dispose()
        ' The caller owns the returned bitmap and must dispose it, as CopyGraphReport does after
        ' placing it on the clipboard.
        Return myBitmap

    End Function
    ''' <summary>
    ''' Same steps as CaptureControl2, with the same on-screen limits.
    ''' </summary>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        '描画先とするImageオブジェクトを作成する
        Dim g As Graphics = ctrl.CreateGraphics()

        Dim myBitmap As Bitmap = New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, g)
        Dim mem_g As Graphics = Graphics.FromImage(myBitmap)

        Dim dc1 As IntPtr = g.GetHdc()
        Dim dc2 As IntPtr = mem_g.GetHdc()
        BitBlt(dc2, 0, 0, _
  myBitmap.Width, myBitmap.Height, dc1, 0, 0, SRCCOPY)

        g.ReleaseHdc(dc1)
        mem_g.ReleaseHdc(dc2)
        mem_g.Dispose()
        g.Dispose()
        Return myBitmap

    End Function


    ''' <summary>
    ''' This puts an image of the form's client area, with the menu strip left out, on the
    ''' clipboard. It does nothing when the trial flag is set.
    ''' </summary>
    Private Sub CopyGraphReport()
        Dim filename As String
        ' Trial copies (TrialFlag = 1) only show a message in the current language, and nothing is
        ' put on the clipboard.
        If DEFINI.TrialFlag = 1 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Not available for unregistered user.", , DEFINI.AppName)
            Else
                MsgBox("未登録版ではコピーできません。", , DEFINI.AppName)
            End If
        Else
            System.Windows.Forms.Clipboard.Clear()
            ' Keeps the current scale and origin offsets in TempScale, TempXzero and TempYzero.
            TempScale = ComAnalysis.LenSca
            TempXzero = DEFINI.as_xzero_move
            TempYzero = DEFINI.as_yzero_move
            ' Hides the menu strip so it is left out of the captured image. It is shown again
            ' after the capture.
            MainMenu1.Visible = False
            ' Refresh repaints the form without the menu before the pixels are read. Otherwise the
            ' menu could still be on screen when they are copied.
            Me.Refresh()

            ' CaptureControl2 copies the client-area pixels as they are on screen, so any window
            ' overlapping this one ends up in the image.
            Dim bmp As Bitmap = CaptureControl2(Me) ' Create picture of window
            System.Windows.Forms.Clipboard.SetImage(bmp)
            ' The file name depends on GraphReportFlag: 1 gives FanSpd, 2 gives SpdMtf and 3 gives
            ' FanMtf. Any other value leaves filename unset.
            If ComAnalysis.GraphReportFlag = 1 Then
                filename = DEFINI.SavePath & "\" & "FanSpd" & ".png"
            End If
            If ComAnalysis.GraphReportFlag = 2 Then
                filename = DEFINI.SavePath & "\" & "SpdMtf" & ".png"
            End If


            If ComAnalysis.GraphReportFlag = 3 Then
                filename = DEFINI.SavePath & "\" & "FanMtf" & ".png"
            End If

            ' The menu is shown again only after SetImage, so the captured image never contains
            ' it.
            MainMenu1.Visible = True
            bmp.Dispose()
        End If
    End Sub


End Class
