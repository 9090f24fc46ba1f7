Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Drawing2D

Partial Friend Class AspG
	Inherits System.Windows.Forms.Form

    '-------- カラーマップの色見本の描画（2005.10.19 新規作成）------
    Private Sub ColorHanrei()

        ' The bitmap is created only when AspP has none, at its client size at that moment. An
        ' existing image is reused, so the legend is painted over whatever is already on it.
        If AspP.Image Is Nothing Then
            AspP.Image = New Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
        End If

        Dim X1, Y1, Y2, x3, y3, Length, Width, NewFont As Double
        Dim k As Short
        Dim Fs1, Fs2 As String
        Dim i As Short
        Dim aw, ah, asz, x, y As Double
        Dim grAOP As Graphics
        grAOP = Graphics.FromImage(AspP.Image)
        Dim aofont As Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Brush1 As New SolidBrush(Color.Black)
        Dim aosize As System.Drawing.SizeF
        aosize = New SizeF()

        ' The bands are two percent of AspP's width wide, from 93% to 95%. They stack upward from
        ' 90% of its height.
        x1 = AspP.Width * 0.93
        y1 = AspP.Height * 0.9
        x3 = AspP.Width * 0.95
        ' Each band is 0.7/48 of the height tall. The loops draw 9 + 8×5 = 49 bands. With a height
        ' of 480, a band is 7 pixels and the stack spans 343 pixels, from y=432 up to y=89.
        y3 = AspP.Height * 0.7 / 48.0

        Length = x3 - x1
        ' The first run includes k=0 and fades from (128,0,127) to pure blue (0,0,255). The later
        ' runs start at k=1 so no colour is repeated at the joins.
        For k = 0 To 8
            y2 = y1 - y3
            Using bandBrush As New SolidBrush(Color.FromArgb(128 - 16 * k, 0, 127 + 16 * k))
                grAOP.FillRectangle(bandBrush, CType(x1, Single), CType(y2, Single), CType(Length, Single), CType(y3, Single))
            End Using
            ' The top edge of the band just drawn becomes the bottom of the next, so all six loops
            ' build one continuous column.
            y1 = y2
        Next

        ' Blue gains green in steps of 16, ending at (0,128,255).
        For k = 1 To 8
            y2 = y1 - y3
            Using bandBrush As New SolidBrush(Color.FromArgb(0, 0 + 16 * k, 255))
                grAOP.FillRectangle(bandBrush, CType(x1, Single), CType(y2, Single), CType(Length, Single), CType(y3, Single))
            End Using
            y1 = y2
        Next

        ' Green rises while blue falls, ending at (0,255,127).
        For k = 1 To 8
            y2 = y1 - y3
            Using bandBrush As New SolidBrush(Color.FromArgb(0, 127 + 16 * k, 255 - 16 * k))
                grAOP.FillRectangle(bandBrush, CType(x1, Single), CType(y2, Single), CType(Length, Single), CType(y3, Single))
            End Using
            y1 = y2
        Next

        ' Red rises with full green, ending at yellow (255,255,0).
        For k = 1 To 8
            y2 = y1 - y3
            Using bandBrush As New SolidBrush(Color.FromArgb(127 + 16 * k, 255, 0))
                grAOP.FillRectangle(bandBrush, CType(x1, Single), CType(y2, Single), CType(Length, Single), CType(y3, Single))
            End Using
            y1 = y2
        Next

        ' Green falls, ending at orange (255,127,0).
        For k = 1 To 8
            y2 = y1 - y3
            Using bandBrush As New SolidBrush(Color.FromArgb(255, 255 - 16 * k, 0))
                grAOP.FillRectangle(bandBrush, CType(x1, Single), CType(y2, Single), CType(Length, Single), CType(y3, Single))
            End Using
            y1 = y2
        Next

        ' Red darkens, ending at (127,0,0) at the top of the column.
        For k = 1 To 8
            y2 = y1 - y3
            Using bandBrush As New SolidBrush(Color.FromArgb(255 - 16 * k, 0, 0))
                grAOP.FillRectangle(bandBrush, CType(x1, Single), CType(y2, Single), CType(Length, Single), CType(y3, Single))
            End Using
            y1 = y2
        Next

        ' The maximum is shown in exponent form, for example 1.234E-03. The "@" pattern then pads
        ' it with leading spaces to nine characters, so positive and negative values line up.
        Fs1 = VB6.Format(as_ydmax, "0.000E+00")
        Fs1 = VB6.Format(Fs1, "@@@@@@@@@")

        ' Only the non-English text gets the up-triangle marker after the maximum.
        If Language = "ENG" Then
            Fs1 = Fs1
        Else
            Fs1 = Fs1 + "▲"
        End If
        aosize = grAOP.MeasureString(Fs1, aofont)
        aw = CType(aosize.Width, Double)
        ah = CType(aosize.Height, Double)
        ' The text is right-aligned so that it ends half a line height to the left of the bands.
        ' It sits three text lines below 10% of the height.
        x = CType((AspP.Width * 0.93 - aw - ah * 0.5), Single)
        y = CType((AspP.Height * 0.1 + 3 * ah), Single)
        grAOP.DrawString(Fs1, aofont, Brushes.Black, x, y)

        ' In option 2 a second line shows the same extreme divided by a thousandth of the current
        ' wavelength.
        If AspgControlOption = 2 Then
            Fs1 = "("
            ' Example: as_ydmax 0.0011 with waveLen(SPDwaveNbr) 0.55 gives 0.0011/0.00055 =
            ' 2.00E+00. A zero wavelength would make this division fail.
            Width = as_ydmax / (waveLen(SPDwaveNbr) * 0.001)
            Fs2 = VB6.Format(Width, "0.00E+00")

            If Language = "ENG" Then
                Fs1 = Fs1 + Fs2 + " WVL)"
            Else
                Fs1 = Fs1 + Fs2 + "λ)"
            End If

            aosize = grAOP.MeasureString(Fs1, aofont)
            aw = CType(aosize.Width, Double)
            ah = CType(aosize.Height, Double)
            x = CType((AspP.Width * 0.93 - aw - ah * 0.5), Single)
            ' The wavelength line goes one line height below the maximum label.
            y = CType((y + ah), Single)
            grAOP.DrawString(Fs1, aofont, Brushes.Black, x, y)

        End If
        Fs1 = VB6.Format(as_ydmin, "0.000E+00")

        ' Option 4 always labels the bottom of the scale as zero instead of as_ydmin.
        If AspgControlOption = 4 Then
            Fs1 = "0.000E+00"
        End If

        Fs1 = VB6.Format(Fs1, "@@@@@@@@@")

        If Language = "ENG" Then
            Fs1 = Fs1
        Else
            Fs1 = Fs1 + "▼"
        End If

        aosize = grAOP.MeasureString(Fs1, aofont)
        aw = CType(aosize.Width, Double)
        ah = CType(aosize.Height, Double)
        x = CType((AspP.Width * 0.93 - aw - ah * 0.5), Single)
        ' The minimum label's top sits one line height above the bottom of the bands.
        y = CType((AspP.Height * 0.9 - ah), Single)
        grAOP.DrawString(Fs1, aofont, Brushes.Black, x, y)

        If AspgControlOption = 2 Then
            Fs1 = "("
            Width = as_ydmin / (waveLen(SPDwaveNbr) * 0.001)
            Fs2 = VB6.Format(Width, "0.00E+00")

            If Language = "ENG" Then
                Fs1 = Fs1 + Fs2 + " WVL)"
            Else
                Fs1 = Fs1 + Fs2 + "λ)"
            End If

            aosize = grAOP.MeasureString(Fs1, aofont)
            aw = CType(aosize.Width, Double)
            ah = CType(aosize.Height, Double)
            x = CType((AspP.Width * 0.93 - aw - ah * 0.5), Single)
            ' The wavelength line for the minimum is stacked one line above the minimum label, so
            ' it stays inside the band span.
            y = CType((y - ah), Single)
            grAOP.DrawString(Fs1, aofont, Brushes.Black, x, y)
        End If

        ' The font and graphics are released here. The Invalidate call then makes AspP repaint
        ' from the updated image.
        aofont.Dispose()
        Brush1.Dispose()
        grAOP.Dispose()
        AspP.Invalidate()

    End Sub


	Private Sub AspG_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Option 1 returns without storing anything. Option 0 and any other value also store
		' nothing and leave MIVIRO and LensDrawG untouched here.
		If AspgControlOption = 0 Then
			
		ElseIf AspgControlOption = 1 Then 
			Exit Sub
		ElseIf AspgControlOption = 2 Then 
			' Offsets are stored relative to MIVIRO, so Load can place the form beside it even if
			' MIVIRO has moved.
			OutAYa = Top - MIVIRO.Top
			OutAXa = Left - MIVIRO.Left
			If WindowState = System.Windows.Forms.FormWindowState.Normal Then
				' A form near the top or left screen edge, or past 85% of the primary screen, gets
				' a default offset instead. On a 1920-pixel-wide screen, a Left of 1700 is past
				' 1632, so OutAXa becomes 50.
				If Top <= 30 Then OutAYa = 30
				If Top >= (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 0.85 Then OutAYa = 30
				If Left <= 50 Then OutAXa = 50
				If Left >= (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) * 0.85 Then OutAXa = 50
			End If
			' The outer size is saved and becomes the form's Width and Height on the next Load.
			AspGWa = Width
			AspGHa = Height
			
			' This undoes what Paint set: MIVIRO is re-enabled, and LensDrawG too if a lens
			' drawing exists.
			TopMost = False
			MIVIRO.Enabled = True
			If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
			MIVIRO.Enabled = True
			
			' Focus returns to the grid cell at LDcol, LDrow of MIVIRO.Lens.
			MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
			
			MIVIRO.Lens.Focus()


		ElseIf AspgControlOption = 4 Then 
			' Option 4 keeps its own set of offsets and sizes (the b variables), so the two
			' layouts remember their places separately.
			OutAYb = Top - MIVIRO.Top
			OutAXb = Left - MIVIRO.Left
			If WindowState = System.Windows.Forms.FormWindowState.Normal Then
				If Top <= 30 Then OutAYb = 30
				If Top >= (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 0.85 Then OutAYb = 30
				If Left <= 50 Then OutAXb = 50
				If Left >= (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) * 0.85 Then OutAXb = 50
			End If
			AspGWb = Width
			AspGHb = Height
			
			TopMost = False
			MIVIRO.Enabled = True
			If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
			
			MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
			
			MIVIRO.Lens.Focus()
		Else
			
		End If
	End Sub
	
	Public Sub MnuMoveDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuMoveDown.Click
        ' The pan step is 5% of AspP's height. Down adds because screen y grows downward, so 400
        ' pixels gives a step of 20.
        as_yzero_move = as_yzero_move + AspP.Height * 0.05
        If AspPlotFlag = 4 Then
            ' In plot mode 4 the spline data is rebuilt and AspPNswitch is cleared before the
            ' redraw. AspPlotFlag is written back to 4 after the rebuild so AspgActivateU sees
            ' that mode.
            Call CreateSplineD3Data()
            AspPNswitch = 0
            AspPlotFlag = 4
            Call AspgActivateU()
        Else
            Call AspgActivateU()
        End If
    End Sub
	Public Sub MnuMoveLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuMoveLeft.Click
        ' Left moves the x origin back by 5% of AspP's width. Right adds the same amount, so the
        ' two cancel exactly.
        as_xzero_move = as_xzero_move - AspP.Width * 0.05
        If AspPlotFlag = 4 Then
            Call CreateSplineD3Data()
            AspPNswitch = 0
            AspPlotFlag = 4
            Call AspgActivateU()
        Else
            Call AspgActivateU()
        End If
    End Sub
	Public Sub MnuMoveOrigin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuMoveOrigin.Click
        ' Clears both pan offsets so the plot returns to its unshifted origin.
        as_xzero_move = 0.0#
        as_yzero_move = 0.0#
        If AspPlotFlag = 4 Then
            Call CreateSplineD3Data()
            AspPNswitch = 0
            AspPlotFlag = 4
            Call AspgActivateU()
        Else
            Call AspgActivateU()
        End If
    End Sub
	Public Sub MnuMoveRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuMoveRight.Click
        as_xzero_move = as_xzero_move + AspP.Width * 0.05
        If AspPlotFlag = 4 Then
            Call CreateSplineD3Data()
            AspPNswitch = 0
            AspPlotFlag = 4
            Call AspgActivateU()
        Else
            Call AspgActivateU()
        End If
    End Sub
	Public Sub MnuMoveUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuMoveUp.Click
        ' Up subtracts 5% of the height, the reverse of MnuMoveDown.
        as_yzero_move = as_yzero_move - AspP.Height * 0.05
        If AspPlotFlag = 4 Then
            Call CreateSplineD3Data()
            AspPNswitch = 0
            AspPlotFlag = 4
            Call AspgActivateU()
        Else
            Call AspgActivateU()
        End If
    End Sub
	Public Sub MnuZoomIn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuZoomIn.Click
		Dim Index As Short = MnuZoomIn.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
		' The zoom is multiplicative. With AspZoomFactor 0.2, zooming in gives ×1.2 and zooming
		' out ×0.8. One of each leaves 0.96, not 1, so only Default restores exactly 1.
		AspScaleFactor = AspScaleFactor * (1.0# + AspZoomFactor)
        If AspPlotFlag = 4 Then
            Call CreateSplineD3Data()
            AspPNswitch = 0
            AspPlotFlag = 4
            Call AspgActivateU()
        Else
            Call AspgActivateU()
        End If
    End Sub
	Public Sub MnuZoomOut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuZoomOut.Click
		Dim Index As Short = MnuZoomOut.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
		AspScaleFactor = AspScaleFactor * (1 - AspZoomFactor)
        If AspPlotFlag = 4 Then
            Call CreateSplineD3Data()
            AspPNswitch = 0
            AspPlotFlag = 4
            Call AspgActivateU()
        Else
            Call AspgActivateU()
        End If
    End Sub
	Public Sub MnuZoomOutDefault_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuZoomOutDefault.Click
		Dim Index As Short = MnuZoomOutDefault.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
        ' Resets only the scale. The pan offsets are kept.
        AspScaleFactor = 1.0#
        If AspPlotFlag = 4 Then
            Call CreateSplineD3Data()
            AspPNswitch = 0
            AspPlotFlag = 4
            Call AspgActivateU()
        Else
            Call AspgActivateU()
        End If
    End Sub
	Public Sub PLdiff_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PLdiff.Click
		Dim Index As Short = PLdiff.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
		' The scale mode changes only when switching from 0 to 1, so clicking the current choice
		' does nothing. In spline mode 1, DataFuncRenewed is set to 2 before the redraw.
		If AspPlotScale = 0 Then
			AspPlotScale = 1
			If (AspSplineMode = 1) Then DataFuncRenewed = 2
			Call AspgActivateU()
		End If
	End Sub
	Public Sub PlotNumeric_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PlotNumeric.Click
		Dim Index As Short = PlotNumeric.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
		
		' TrialFlag 1 blocks the numeric view and shows a localized message.
		If TrialFlag = 1 Then
			If Language = "ENG" Then
				MsgBox("Not available for unregistered user.", MsgBoxStyle.OkOnly, AppName)
			Else 
				MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.OkOnly, AppName)
			End If

        Else
            ' X carries this form's Top and Y its Left, so AspH opens exactly where this form was
            ' before it is hidden.
            Dim X As Integer = Me.Top
            Dim Y As Integer = Me.Left
            AspH.Top = X
            AspH.Left = Y
            TopMost = False
            Me.Hide()
            AspH.Show()

        End If
	End Sub
	Public Sub PLsame_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PLsame.Click
		Dim Index As Short = PLsame.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
		' This is the reverse of PLdiff: it acts only when switching from 1 back to 0.
		If AspPlotScale = 1 Then
			AspPlotScale = 0
			If (AspSplineMode = 1) Then DataFuncRenewed = 2
			Call AspgActivateU()
		End If
	End Sub
	Public Sub Zahyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Zahyo.Click
		'座標設定時の処理
		Dim Index As Short = Zahyo.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
		' AxisSet is owned by this form and shown modelessly. Show returns at once, so the redraw
		' below runs before any axis settings are entered.
		AxisSet.Owner = Me
		AxisSet.TopMost = True
		AxisSet.Show()
        Call AspgActivateU()
    End Sub
    Private Sub AspG_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The position is MIVIRO's position plus the offset saved by the last close for the same
        ' option. Options 0 and 1 keep the default placement and size.
        If AspgControlOption = 2 Then
            Me.Top = MIVIRO.Top + OutAYa
            Me.Left = MIVIRO.Left + OutAXa
        ElseIf AspgControlOption = 4 Then
            Me.Top = MIVIRO.Top + OutAYb
            Me.Left = MIVIRO.Left + OutAXb
        End If
        If AspgControlOption = 2 Then
            Me.Width = AspGWa
            Me.Height = AspGHa
        ElseIf AspgControlOption = 4 Then
            Me.Width = AspGWb
            Me.Height = AspGHb
        End If
        ''''< カードプロジェクトの表示対策 <2013.09.0

        If WindowState = System.Windows.Forms.FormWindowState.Normal Then
            ' The title bar is kept at least 50 pixels from the top, and the bottom edge inside
            ' the primary screen. Example: screen 1080, height 600, Top 700 gives 1300 at the
            ' bottom, so Top becomes 480. The stored offset is updated so the next open uses the
            ' corrected place.
            If Me.Top <= 50 Then 'ウィンドウバーが見えないときの対応
                Me.Top = 50
                If AspgControlOption = 2 Then
                    OutAYa = Me.Top - MIVIRO.Top
                ElseIf AspgControlOption = 4 Then
                    OutAYb = Me.Top - MIVIRO.Top
                End If
            ElseIf (Me.Top + Me.Height) >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
                Me.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height
                If AspgControlOption = 2 Then
                    OutAYa = Me.Top - MIVIRO.Top
                ElseIf AspgControlOption = 4 Then
                    OutAYb = Me.Top - MIVIRO.Top
                End If
            End If
        End If
        If WindowState = System.Windows.Forms.FormWindowState.Normal Then
            ' The same correction applies horizontally, using a 50-pixel minimum and the primary
            ' screen width.
            If Me.Left <= 50 Then 'ウィンドウバーが見えないときの対応
                Me.Left = 50
                If AspgControlOption = 2 Then
                    OutAXa = Me.Left - MIVIRO.Left
                ElseIf AspgControlOption = 4 Then
                    OutAXb = Me.Left - MIVIRO.Left
                End If
            ElseIf (Me.Left + Me.Width) >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width Then
                Me.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width
                If AspgControlOption = 2 Then
                    OutAXa = Me.Left - MIVIRO.Left
                ElseIf AspgControlOption = 4 Then
                    OutAXb = Me.Left - MIVIRO.Left
                End If
            End If
        End If
        ''''> <2013.09.0
        AspP.Top = 31
        ' AspP fills the client area below a 31-pixel strip at the top and starts with no pan
        ' offset.
        AspP.Left = 0
        AspP.Width = Me.ClientRectangle.Width
        AspP.Height = Me.ClientRectangle.Height - 31
        Me.Enabled = True
        as_xzero_move = 0.0#
        as_yzero_move = 0.0#

        ' Options 0 and 1 show the mesh control and redraw at once, so for them Load redraws
        ' twice.
        If AspgControlOption = 0 Then
            D3MeshControl.Visible = True
            Call AspgActivateU()
        ElseIf AspgControlOption = 1 Then
            D3MeshControl.Visible = True
            Call AspgActivateU()
        ElseIf AspgControlOption = 2 Then
            ' Option 2 hides the mesh, centre-section, scale and numeric menus and fixes
            ' AspPlotScale to 0. Only the draw-type, zoom, move and copy menus are relabelled, in
            ' English or Japanese.
            D3MeshControl.Visible = False
            CenterSect(0).Visible = False
            AspPlotScale = 0
            PLscale(0).Visible = False
            PlotNumeric(0).Visible = False
            If Language = "ENG" Then
                MnuClose.Text = "Close"
                D3plotControl.Text = "DrawType"
                D2ColorMap.Text = "2D Color Map"
                D2GreyMap.Text = "2D Grey Map"
                _MnuZoom_0.Text = "Zoom"
                _MnuZoomIn_1.Text = "ZoomIn"
                _MnuZoomOut_2.Text = "ZoomOut"
                _MnuZoomOutDefault_3.Text = "Default"
                MnuMove.Text = "Move"
                MnuMoveRight.Text = "Right"
                MnuMoveLeft.Text = "Left"
                MnuMoveUp.Text = "Up"
                MnuMoveDown.Text = "Down"
                MnuMoveOrigin.Text = "Default"
                Copy.Text = "Copy"
            Else
                MnuClose.Text = "閉じる"
                D3plotControl.Text = "表示指定"
                D2ColorMap.Text = "2Dカラーマップ"
                D2GreyMap.Text = "2Dグレーマップ"
                _MnuZoom_0.Text = "拡大/縮小"
                _MnuZoomIn_1.Text = "拡大"
                _MnuZoomOut_2.Text = "縮小"
                _MnuZoomOutDefault_3.Text = "元サイズ(デフォルト)"
                MnuMove.Text = "移動"
                MnuMoveRight.Text = "→"
                MnuMoveLeft.Text = "←"
                MnuMoveUp.Text = "↑"
                MnuMoveDown.Text = "↓"
                MnuMoveOrigin.Text = "+(デフォルト)"
                Copy.Text = "コピー"
            End If
        ElseIf AspgControlOption = 4 Then
            ' Option 4 differs from option 2 by showing the centre-section menu and fixing
            ' AspPlotScale to 1.
            D3MeshControl.Visible = False
            CenterSect(0).Visible = True
            AspPlotScale = 1 'スケール固定で固定
            PLscale(0).Visible = False
            PlotNumeric(0).Visible = False

            If Language = "ENG" Then
                MnuClose.Text = "Close"

                D3plotControl.Text = "DrawType"
                D2ColorMap.Text = "2D Color Map"
                D2GreyMap.Text = "2D Grey Map"
                CenterSect(0).Text = "Crpss Section"
                _MnuZoom_0.Text = "Zoom"
                _MnuZoomIn_1.Text = "ZoomIn"
                _MnuZoomOut_2.Text = "ZoomOut"
                _MnuZoomOutDefault_3.Text = "Default"
                MnuMove.Text = "Move"
                MnuMoveRight.Text = "Right"
                MnuMoveLeft.Text = "Left"
                MnuMoveUp.Text = "Up"
                MnuMoveDown.Text = "Down"
                MnuMoveOrigin.Text = "Default"
                Copy.Text = "Copy"
            Else
                MnuClose.Text = "閉じる"
                D3plotControl.Text = "表示指定"
                D2ColorMap.Text = "2Dカラーマップ"
                D2GreyMap.Text = "2Dグレーマップ"
                CenterSect(0).Text = "中心断面図"
                _MnuZoom_0.Text = "拡大/縮小"
                _MnuZoomIn_1.Text = "拡大"
                _MnuZoomOut_2.Text = "縮小"
                _MnuZoomOutDefault_3.Text = "元サイズ(デフォルト)"
                MnuMove.Text = "移動"
                MnuMoveRight.Text = "→"
                MnuMoveLeft.Text = "←"
                MnuMoveUp.Text = "↑"
                MnuMoveDown.Text = "↓"
                MnuMoveOrigin.Text = "+(デフォルト)"
                Copy.Text = "コピー"
            End If
        Else

        End If

        ' The draw-type menu is dropped open at start and the Copy item is selected.
        If D3plotControl.Visible = True Then
            D3plotControl.ShowDropDown()
            Copy.Select()
        End If

        ' The final redraw runs for every option, after the layout and AspPlotScale above are set.
        Call AspgActivateU()
    End Sub
    Private Sub AspG_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Runs on every repaint, so MIVIRO and LensDrawG stay disabled as long as this form is
        ' drawn. Only the option 2 and 4 branches of FormClosed turn them back on.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False

    End Sub

    ''' <summary>
    ''' No handler logic: losing focus changes no state.
    ''' </summary>
    Private Sub AspG_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
    End Sub

    Private Sub MnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuClose.Click
        ' Closing goes through FormClosed, which is where position and size are saved.
        Call Me.Close()
    End Sub

    ''' <summary>
    ''' Moves are not tracked here. The offset from MIVIRO is captured once in FormClosed.
    ''' </summary>
    Private Sub AspG_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged

    End Sub
End Class
