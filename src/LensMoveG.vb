' Draws a zoom-lens group movement chart into the image held by the MoveP picture box, using the
' rows of the shared MoveMemory table. PlotBase resizes and clears that image, finds the data
' ranges, and stores the origin and scales in the shared as_* fields. It then draws the frame,
' zero lines, captions, end values and ticks. PlotMoveData reads those same fields to draw thick
' polylines for each moving group, the back focus and the image position, so it must always run
' after PlotBase. Load, Resize, Activated and the two EFL buttons re-lay-out MoveP and call the
' pair in that order, and MoveDownFlag flips the direction of the vertical axis. Copy
' screen-captures the form through BitBlt onto the clipboard, and FormClosed stores the window
' position relative to MIVIRO.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.Drawing.Imaging
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class LensMoveG
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' GDI block transfer of a rectangle of pixels from one device context to another. Its Boolean
    ''' result is not checked by the caller.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" _
    (ByVal hdcDest As IntPtr, _
     ByVal nXDest As Integer, _
     ByVal nYDest As Integer, _
     ByVal nWidth As Integer, _
     ByVal nHeight As Integer, _
     ByVal hdcSrc As IntPtr, _
     ByVal nXSrc As Integer, _
     ByVal nYSrc As Integer, _
     ByVal dwRop As Integer) _
     As Boolean

    ''' <summary>
    ''' Raster operation code that makes BitBlt copy the source pixels unchanged onto the
    ''' destination.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020

    ''' <summary>
    ''' Copies the pixels currently shown in the control's client area into a new bitmap the same
    ''' size, so the control must be fully painted first (Copy_Click calls Refresh before this). The
    ''' caller owns the returned bitmap and must dispose it.
    ''' </summary>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        'コントロールのGraphicsを取得
        Dim g1 As Graphics = ctrl.CreateGraphics()
        'Bitmapのインスタンスを作成する
        Dim bmp As New Bitmap( _
            ctrl.ClientRectangle.Width, _
            ctrl.ClientRectangle.Height, g1)
        'BitBltの結果をBitmapに描画するためのGraphicsオブジェクトの作成
        Dim g2 As Graphics = Graphics.FromImage(bmp)

        'コントロールのDCを取得
        Dim dc1 As IntPtr = g1.GetHdc()
        'BitmapのDCを取得
        Dim dc2 As IntPtr = g2.GetHdc()
        'コントロールからBitmapへコピーする
        BitBlt(dc2, 0, 0, bmp.Width, bmp.Height, dc1, 0, 0, SRCCOPY)
        'リソースを解放する
        g1.ReleaseHdc(dc1)
        ' Both device contexts are released before the Graphics objects are disposed, because a
        ' Graphics cannot be used or disposed while its HDC is still held.
        g2.ReleaseHdc(dc2)
        g2.Dispose()
        g1.Dispose()
        Return bmp
    End Function

    ''' <summary>
    ''' Prepares the chart background and sets the shared scaling state (as_xzero, as_yzero,
    ''' as_xsca, as_ysca, the data minima and maxima) that PlotMoveData depends on. It ends by
    ''' invalidating MoveP so the new image is shown.
    ''' </summary>
    Private Sub PlotBase()
        Dim Hani As SizeF = New SizeF
        Dim Font1 As New Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Bblack = New SolidBrush(Color.Black)
        Dim Xmax, Xmin, Ymax, Ymin As Double
        Dim Xtmp1, Ymoj As String
        Dim mojH, mojV As Double
        Dim XB1, XE1, YB1, YE1 As Double
        Dim XScale, YScale, XMoji, YMoji As Double
        Dim Yorg, Yjoho, Yorgjoho, XMojistart, XMojiend As Double
        Dim i As Short
        Dim L As Short
        Dim XT, YT As Single
        Dim MojiWidth As Double
        Dim MojiHeight As Double
        Dim MojiWidthY As Double
        Dim MojiHeightY As Double
        Dim XMoji1, XMoji2, YMoji1, YMoji2 As Double
        'マージン領域の作成
        If MoveP.Image Is Nothing OrElse MoveP.Image.Width <> Me.MoveP.ClientRectangle.Width OrElse MoveP.Image.Height <> Me.MoveP.ClientRectangle.Height Then
            Dim OldImage As Image = MoveP.Image
            MoveP.Image = New Bitmap(Me.MoveP.ClientRectangle.Width, Me.MoveP.ClientRectangle.Height)
            If OldImage IsNot Nothing Then OldImage.Dispose()
        End If
        Dim G As Graphics = Graphics.FromImage(Me.MoveP.Image)
        ' The whole image is wiped white here; PlotMoveData draws on top without clearing, which
        ' is why PlotBase must come first.
        G.FillRectangle(Brushes.White, G.VisibleClipBounds)
        'スケールの決定
        ZahyoFlag = 0
        ' The origin sits 20% in from the left and 80% down, and the frame spans 70% of the width
        ' and 60% of the height. Example: for a 600x500 MoveP the origin is (120, 400), the right
        ' edge is at 120+420=540 and the top edge is at 400-300=100.
        as_xzero = Me.MoveP.Width * 0.2
        as_yzero = Me.MoveP.Height * 0.8
        'X軸（第1軸）のデータ幅の決定
        If Gunsu = 2 Then
            L = 4  '2群ズーム
        End If
        If Gunsu = 3 Then
            L = 6  '3群ズーム
        End If
        If Gunsu = 4 Then
            L = 8  '4群ズーム
        End If
        ' The x minimum is pinned at 0, and the maximum is the largest column sum over rows 1 to
        ' MaxDataMemory; rows start at 1.
        as_xdmin = 0
        as_xdmax = MoveMemory(1, L) + MoveMemory(1, L + 1)
        For i = 2 To MaxDataMemory
            Xmax = MoveMemory(i, L) + MoveMemory(i, L + 1)
            If as_xdmax < Xmax Then as_xdmax = Xmax
        Next i
        'Y軸（近軸量）の決定
        If Gunsu = 2 Then
            L = 6  '2群ズーム
        End If
        If Gunsu = 3 Then
            L = 8  '3群ズーム
        End If
        If Gunsu = 4 Then
            L = 10  '4群ズーム
        End If
        as_ydmin = MoveMemory(1, L)
        For i = 2 To MaxDataMemory
            Ymin = MoveMemory(i, L)
            If Ymin < as_ydmin Then as_ydmin = Ymin
        Next i
        as_ydmax = MoveMemory(1, L)
        For i = 2 To MaxDataMemory
            Ymax = MoveMemory(i, L)
            If as_ydmax < Ymax Then as_ydmax = Ymax
        Next i
        'x,yのスケールの決定
        as_xsca = 0
        If (as_xdmax - as_xdmin) <> 0 Then as_xsca = (Me.MoveP.Width * 0.7) / (as_xdmax - as_xdmin)
        as_ysca = 0
        If (as_ydmax - as_ydmin) <> 0 Then as_ysca = (Me.MoveP.Height * 0.6) / (as_ydmax - as_ydmin)
        '四角形の座標の決定

        XB1 = as_xzero
        YB1 = as_yzero
        XE1 = as_xzero + (as_xdmax - as_xdmin) * as_xsca
        YE1 = as_yzero
        G.DrawLine(System.Drawing.Pens.Black, CSng(XB1), CSng(YB1), CSng(XE1), CSng(YE1))
        XB1 = as_xzero + (as_xdmax - as_xdmin) * as_xsca
        YB1 = as_yzero
        XE1 = as_xzero + (as_xdmax - as_xdmin) * as_xsca
        YE1 = as_yzero - (as_ydmax - as_ydmin) * as_ysca
        G.DrawLine(System.Drawing.Pens.Black, CSng(XB1), CSng(YB1), CSng(XE1), CSng(YE1))
        XB1 = as_xzero + (as_xdmax - as_xdmin) * as_xsca
        YB1 = as_yzero - (as_ydmax - as_ydmin) * as_ysca
        XE1 = as_xzero
        YE1 = as_yzero - (as_ydmax - as_ydmin) * as_ysca
        G.DrawLine(System.Drawing.Pens.Black, CSng(XB1), CSng(YB1), CSng(XE1), CSng(YE1))
        XB1 = as_xzero
        YB1 = as_yzero - (as_ydmax - as_ydmin) * as_ysca
        XE1 = as_xzero
        YE1 = as_yzero
        G.DrawLine(System.Drawing.Pens.Black, CSng(XB1), CSng(YB1), CSng(XE1), CSng(YE1))
        '軸
        Yorg = as_yzero
        Yjoho = as_yzero - (as_ydmax - as_ydmin) * as_ysca
        Yorgjoho = as_xzero
        XMojistart = as_xzero + (as_xdmax - as_xdmin) * as_xsca
        ' Vertical line at data x = 0, drawn only if it lies inside the frame. With as_xdmin fixed
        ' at 0 it lands on the left edge.
        If as_xzero - as_xdmin * as_xsca >= Yorgjoho And as_xzero - as_xdmin * as_xsca <= XMojistart Then
            XB1 = as_xzero - as_xdmin * as_xsca
            YB1 = as_yzero
            XE1 = as_xzero - as_xdmin * as_xsca
            YE1 = as_yzero - (as_ydmax - as_ydmin) * as_ysca
            G.DrawLine(System.Drawing.Pens.Black, CSng(XB1), CSng(YB1), CSng(XE1), CSng(YE1))
        End If
        ' Pixel row of data y = 0. Normally it is measured up from the bottom; when MoveDownFlag
        ' is 1 the axis is flipped and it is measured down from the top. Example: y range -10 to
        ' 30 at height 500 gives a scale of 7.5, so the zero line is at 400-75=325, or 100+75=175
        ' when flipped. It is drawn only inside the frame.
        Dim YZeroLine As Double = as_yzero + as_ydmin * as_ysca
        If MoveDownFlag = 1 Then YZeroLine = Yjoho - as_ydmin * as_ysca
        If YZeroLine <= Yorg And YZeroLine >= Yjoho Then
            XB1 = as_xzero
            YB1 = YZeroLine
            XE1 = as_xzero + (as_xdmax - as_xdmin) * as_xsca
            YE1 = YZeroLine
            G.DrawLine(System.Drawing.Pens.Black, CSng(XB1), CSng(YB1), CSng(XE1), CSng(YE1))
        End If
        ' The first 60 characters of the lens header go at the top left, inset by half the text
        ' height.
        Xtmp1 = Mid(LensHeadder, 1, 60)
        Hani = G.MeasureString(Xtmp1, Font1)
        MojiWidth = Hani.Width
        MojiHeight = Hani.Height
        XT = MojiHeight * 0.5
        YT = MojiHeight * 0.5
        G.DrawString(Xtmp1, Font1, Brushes.Black, XT, YT)
        '光軸
        If Language = "ENG" Then
            Xtmp1 = "Axis"
        Else
            Xtmp1 = "光軸"
        End If
        Hani = G.MeasureString(Xtmp1, Font1)
        MojiWidth = Hani.Width
        MojiHeight = Hani.Height
        Me.MoveP.ForeColor = Color.Black
        ' The axis caption sits just to the right of the frame's bottom-right corner.
        XT = XMojistart + MojiHeight * 0.5
        YT = Yorg - MojiHeight * 0.5
        G.DrawString(Xtmp1, Font1, Brushes.Black, XT, YT)
        'E.F.L.
        If Language = "ENG" Then
            Ymoj = "E.F.L."
        Else
            Ymoj = "焦点距離"
        End If
        Hani = G.MeasureString(Ymoj, Font1)
        mojH = Hani.Width
        mojV = Hani.Height
        ' The vertical-axis caption is centred over the left edge, one and a half text heights
        ' above the top of the frame.
        XT = Yorgjoho - mojH * 0.5
        YT = Yjoho - mojV * 1.5
        G.DrawString(Ymoj, Font1, Brushes.Black, XT, YT)
        'X軸の刻み
        'X軸の刻み最大
        Xtmp1 = VB6.Format(as_xdmax, "0.00000E+00")
        Xtmp1 = VB6.Format(Xtmp1, "@@@@@@@@@@@")
        Hani = G.MeasureString(Xtmp1, Font1)
        MojiWidth = Hani.Width
        MojiHeight = Hani.Height
        ' The maximum x value is centred under the right end of the frame, half a text height
        ' below it.
        XT = XMojistart - MojiWidth * 0.5
        YT = Yorg + MojiHeight * 0.5
        G.DrawString(Xtmp1, Font1, Brushes.Black, XT, YT)
        'X軸の刻み最小
        Xtmp1 = VB6.Format(as_xdmin, "0.00000E+00")
        Xtmp1 = VB6.Format(Xtmp1, "@@@@@@@@@@@")
        Hani = G.MeasureString(Xtmp1, Font1)
        MojiWidth = Hani.Width
        MojiHeight = Hani.Height
        XT = Yorgjoho - MojiWidth * 0.5
        YT = Yorg + MojiHeight * 0.5
        G.DrawString(Xtmp1, Font1, Brushes.Black, XT, YT)
        'X軸
        Hani = G.MeasureString("X", Font1)
        MojiWidth = Hani.Width
        MojiHeight = Hani.Height
        ' The x axis is split into 10 equal steps, giving 11 ticks that each hang down half a text
        ' height from the bottom edge.
        XScale = (XMojistart - Yorgjoho) / 10
        For i = 0 To 10
            XMoji = Yorgjoho + XScale * i
            XMoji1 = CSng(XMoji)
            YMoji1 = CSng(Yorg)
            XMoji2 = CSng(XMoji)
            YMoji2 = CSng(Yorg + MojiHeight * 0.5)
            G.DrawLine(System.Drawing.Pens.Black, CSng(XMoji1), CSng(YMoji1), CSng(XMoji2), CSng(YMoji2))
        Next
        'Y軸の刻み
        'Y軸の刻み最大
        Ymoj = VB6.Format(as_ydmax, "0.00000E+00")
        Ymoj = VB6.Format(Ymoj, "@@@@@@@@@@@")
        Hani = G.MeasureString(Ymoj, Font1)
        mojH = Hani.Width
        mojV = Hani.Height
        ' Each y value label ends just left of the frame, with 10% of its width as a gap. When the
        ' axis is flipped the maximum label moves to the bottom and the minimum to the top,
        ' matching how PlotMoveData maps values.
        XT = Yorgjoho - mojH * 1.1
        YT = Yjoho - mojV * 0.5
        If MoveDownFlag Then
            YT = Yorg - mojV * 0.5
        End If
        G.DrawString(Ymoj, Font1, Brushes.Black, XT, YT)
        ' "L1" sits just inside the top-left corner whichever way the axis points; the flag only
        ' decides whether it is drawn here or after the minimum label.
        If MoveDownFlag = 1 Then
            Xtmp1 = "L1"
            Hani = G.MeasureString(Xtmp1, Font1)
            MojiWidth = Hani.Width
            MojiHeight = Hani.Height
            XT = Yorgjoho + MojiHeight * 0.2
            YT = Yjoho + mojV * 0.1
            G.DrawString(Xtmp1, Font1, Brushes.Black, XT, YT)
        End If
        'Y軸の刻み最小
        Ymoj = VB6.Format(as_ydmin, "0.00000E+00")
        Ymoj = VB6.Format(Ymoj, "@@@@@@@@@@@")
        Hani = G.MeasureString(Ymoj, Font1)
        mojH = Hani.Width
        mojV = Hani.Height
        XT = Yorgjoho - mojH * 1.1
        YT = Yorg - mojV * 0.5
        If MoveDownFlag Then
            YT = Yjoho - mojV * 0.5
        End If
        G.DrawString(Ymoj, Font1, Brushes.Black, XT, YT)
        If MoveDownFlag = 0 Then
            Xtmp1 = "L1"
            Hani = G.MeasureString(Xtmp1, Font1)
            MojiWidth = Hani.Width
            MojiHeight = Hani.Height
            XT = Yorgjoho + MojiHeight * 0.2
            YT = Yjoho + mojV * 0.1
            G.DrawString(Xtmp1, Font1, Brushes.Black, XT, YT)
        End If
        'Y軸
        Hani = G.MeasureString("Y", Font1)
        mojH = Hani.Width
        mojV = Hani.Height
        ' YScale is negative because the top row has a smaller pixel value, so the 11 ticks step
        ' upward from the bottom; each one sticks out to the left by half a text height.
        YScale = (Yjoho - Yorg) / 10
        For i = 0 To 10
            YMoji = Yorg + YScale * i
            XMoji1 = CSng(Yorgjoho)
            YMoji1 = CSng(YMoji)
            XMoji2 = CSng(Yorgjoho - mojV * 0.5)
            YMoji2 = CSng(YMoji)
            G.DrawLine(System.Drawing.Pens.Black, CSng(XMoji1), CSng(YMoji1), CSng(XMoji2), CSng(YMoji2))
        Next i
        ' Disposing the Graphics ends drawing on the image, and Invalidate makes MoveP repaint
        ' with it.
        G.Dispose()
        MoveP.Invalidate()
    End Sub
    ''' <summary>
    ''' Draws the movement curves over the background from PlotBase, using its scales and origin. A
    ''' new image is made only if none exists, so the frame size is whatever PlotBase last set.
    ''' </summary>
    Private Sub PlotMoveData()
        'イメージに作画する
        Dim Hani As SizeF = New SizeF
        Dim Font1 As New Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Bblack = New SolidBrush(Color.Black)
        Dim Xtmp1 As String
        Dim L, Lx, Ly, LL, L5 As Short
        Dim L2, L3, L4 As Short
        Dim ColX1, ColY, ColX2, ColX3, ColBF As Short
        Dim mojiHeight As Double
        Dim Xpx1, Ypx1, Xpx2, Ypx2 As Double
        Dim Herror As Double
        Dim Immax As Short
        'マージン領域の作成
        Dim G As Graphics
        Dim MOVETBLACK, MOVETRED, MOVETGRE, MOVETBLUE As Pen
        Dim XT, YT As Double
        Dim XT1 As Single
        Dim YT1 As Single
        Dim XT2 As Double
        Dim YT2 As Double
        If MoveP.Image Is Nothing Then
            Me.MoveP.Image = New Bitmap(MoveP.ClientRectangle.Width, MoveP.ClientRectangle.Height)
        End If
        G = Graphics.FromImage(Me.MoveP.Image)
        ' Row 1, columns 2 to 4 hold the last surface number of groups 1 to 3; each group runs
        ' from the surface after the previous group's end, and the last one ends at Msurf-1.
        ' Example: values 3, 6, 9 with Msurf 13 give surface ranges 1-3, 4-6, 7-9 and 10-12.
        L2 = 1
        L3 = CShort(MoveMemory(1, 2))
        Lx = L3 + 1
        L4 = CShort(MoveMemory(1, 3))
        LL = L4 + 1
        Ly = CShort(MoveMemory(1, 4))
        L = Ly + 1
        L5 = CShort(Msurf - 1)
        CalcTTL(TTL(0), 1, Msurf - 1)
        ' TTL(1) to TTL(4) are zeroed so that any group not passed to CalcTTL for the current
        ' group count adds nothing in the x sums below.
        TTL(1) = 0
        TTL(2) = 0
        TTL(3) = 0
        TTL(4) = 0
        ' Two groups fill only TTL(1), three fill TTL(1) and TTL(2), and every other count fills
        ' all four.
        If Gunsu = 2 Then
            CalcTTL(TTL(1), L2, L3)
        ElseIf Gunsu = 3 Then
            CalcTTL(TTL(1), L2, L3)
            CalcTTL(TTL(2), Lx, L4)
        Else
            CalcTTL(TTL(1), L2, L3)
            CalcTTL(TTL(2), Lx, L4)
            CalcTTL(TTL(3), LL, Ly)
            CalcTTL(TTL(4), L, L5)
        End If
        ' ColX1 is the first group's position column and ColY the vertical quantity, which is
        ' shared by every curve.
        If Gunsu = 2 Then
            ColX1 = 3  '2群ズーム
            ColY = 6
        ElseIf Gunsu = 3 Then
            ColX1 = 4  '3群ズーム
            ColY = 8
        ElseIf Gunsu = 4 Then
            ColX1 = 5  '4群ズーム
            ColY = 10
        End If
        ' x pixel = (TTL(1) + column value - as_xdmin) * as_xsca + as_xzero. Example: 10 + 20 at
        ' scale 7 from origin 120 gives 330. The y pixel normally rises from the bottom: a value
        ' of 30 with minimum -10 and scale 7.5 gives 400-300 = 100. When flipped it is measured
        ' down from the top: 100+300 = 400.
        XT = ((TTL(1) + MoveMemory(1, ColX1) - as_xdmin) * as_xsca) + as_xzero
        YT = -((MoveMemory(1, ColY) - as_ydmin) * as_ysca) + as_yzero
        If MoveDownFlag = 1 Then
            ' Herror is the pixel row of the frame's top edge. It is set and used only when
            ' MoveDownFlag is 1.
            Herror = as_yzero - (as_ydmax - as_ydmin) * as_ysca
            YT = Herror + ((MoveMemory(1, ColY) - as_ydmin) * as_ysca)
        End If
        ' When flipped the label goes beside the row-1 point; otherwise it goes after the loop
        ' beside the last row's point.
        If MoveDownFlag = 1 Then
            Xtmp1 = "L2"
            Hani = G.MeasureString(Xtmp1, Font1)
            mojiHeight = Hani.Height
            XT1 = XT + mojiHeight * 0.2
            YT1 = YT + mojiHeight * 0.1
            G.DrawString(Xtmp1, Font1, Brushes.Red, XT1, YT1)
        End If
        MOVETRED = New Pen(Color.Red)
        MOVETRED.Width = 3
        ' The polyline starts from the row-1 point, so the first segment has zero length. Each
        ' later segment joins two consecutive rows, and afterwards XT and YT hold the last point,
        ' which is used for the label.
        For Immax = 1 To MaxDataMemory
            XT2 = ((TTL(1) + MoveMemory(Immax, ColX1) - as_xdmin) * as_xsca) + as_xzero
            YT2 = -((MoveMemory(Immax, ColY) - as_ydmin) * as_ysca) + as_yzero
            If MoveDownFlag = 1 Then
                YT2 = Herror + ((MoveMemory(Immax, ColY) - as_ydmin) * as_ysca)
            End If
            Xpx1 = CSng(XT)
            Ypx1 = CSng(YT)
            Xpx2 = CSng(XT2)
            Ypx2 = CSng(YT2)
            G.DrawLine(MOVETRED, CSng(Xpx1), CSng(Ypx1), CSng(Xpx2), CSng(Ypx2))
            XT = XT2
            YT = YT2
        Next Immax
        MOVETRED.Dispose()
        If MoveDownFlag = 0 Then
            Xtmp1 = "L2"
            Hani = G.MeasureString(Xtmp1, Font1)
            mojiHeight = Hani.Height
            XT1 = XT + mojiHeight * 0.2
            YT1 = YT + mojiHeight * 0.1
            G.DrawString(Xtmp1, Font1, Brushes.Red, XT1, YT1)
        End If
        ' The second curve stacks on the first: its x adds TTL(2) and the second position column
        ' (5 for three groups, 6 for four) to the first curve's terms.
        If Gunsu > 2 Then
            If Gunsu = 3 Then
                ColX2 = 5
            End If
            If Gunsu = 4 Then
                ColX2 = 6
            End If
            XT = ((TTL(1) + MoveMemory(1, ColX1) + TTL(2) + MoveMemory(1, ColX2) - as_xdmin) * as_xsca) + as_xzero
            YT = -((MoveMemory(1, ColY) - as_ydmin) * as_ysca) + as_yzero
            If MoveDownFlag = 1 Then
                YT = Herror + ((MoveMemory(1, ColY) - as_ydmin) * as_ysca)
            End If
            If MoveDownFlag = 1 Then
                Xtmp1 = "L3"
                Hani = G.MeasureString(Xtmp1, Font1)
                mojiHeight = Hani.Height
                XT1 = XT + mojiHeight * 0.2
                YT1 = YT + mojiHeight * 0.1
                G.DrawString(Xtmp1, Font1, Brushes.DarkGreen, XT1, YT1)
            End If
            MOVETGRE = New Pen(Color.DarkGreen)
            MOVETGRE.Width = 3
            For Immax = 1 To MaxDataMemory
                XT2 = ((TTL(1) + MoveMemory(Immax, ColX1) + TTL(2) + MoveMemory(Immax, ColX2) - as_xdmin) * as_xsca) + as_xzero
                YT2 = -((MoveMemory(Immax, ColY) - as_ydmin) * as_ysca) + as_yzero
                If MoveDownFlag = 1 Then
                    YT2 = Herror + ((MoveMemory(Immax, ColY) - as_ydmin) * as_ysca)
                End If
                Xpx1 = CSng(XT)
                Ypx1 = CSng(YT)
                Xpx2 = CSng(XT2)
                Ypx2 = CSng(YT2)
                G.DrawLine(MOVETGRE, CSng(Xpx1), CSng(Ypx1), CSng(Xpx2), CSng(Ypx2))
                XT = XT2
                YT = YT2
            Next Immax
            MOVETGRE.Dispose()
            If MoveDownFlag = 0 Then
                Xtmp1 = "L3"
                Hani = G.MeasureString(Xtmp1, Font1)
                mojiHeight = Hani.Height
                XT1 = XT + mojiHeight * 0.2
                YT1 = YT + mojiHeight * 0.1
                G.DrawString(Xtmp1, Font1, Brushes.DarkGreen, XT1, YT1)
            End If
        End If
        ' The third curve, drawn only for four groups, also adds TTL(3) and column 7.
        If Gunsu > 3 Then
            If Gunsu = 4 Then
                ColX3 = 7
            End If
            XT = ((TTL(1) + MoveMemory(1, ColX1) + TTL(2) + MoveMemory(1, ColX2) + TTL(3) + MoveMemory(1, ColX3) - as_xdmin) * as_xsca) + as_xzero
            YT = -((MoveMemory(1, ColY) - as_ydmin) * as_ysca) + as_yzero
            If MoveDownFlag = 1 Then
                YT = Herror + ((MoveMemory(1, ColY) - as_ydmin) * as_ysca)
            End If
            If MoveDownFlag = 1 Then
                Xtmp1 = "L4"
                Hani = G.MeasureString(Xtmp1, Font1)
                mojiHeight = Hani.Height
                XT1 = XT + mojiHeight * 0.2
                YT1 = YT + mojiHeight * 0.1
                G.DrawString(Xtmp1, Font1, Brushes.Blue, XT1, YT1)
            End If
            MOVETBLUE = New Pen(Color.Blue)
            MOVETBLUE.Width = 3
            For Immax = 1 To MaxDataMemory
                XT2 = ((TTL(1) + MoveMemory(Immax, ColX1) + TTL(2) + MoveMemory(Immax, ColX2) + TTL(3) + MoveMemory(Immax, ColX3) - as_xdmin) * as_xsca) + as_xzero
                YT2 = -((MoveMemory(Immax, ColY) - as_ydmin) * as_ysca) + as_yzero
                If MoveDownFlag = 1 Then
                    YT2 = Herror + ((MoveMemory(Immax, ColY) - as_ydmin) * as_ysca)
                End If
                Xpx1 = CSng(XT)
                Ypx1 = CSng(YT)
                Xpx2 = CSng(XT2)
                Ypx2 = CSng(YT2)
                G.DrawLine(MOVETBLUE, CSng(Xpx1), CSng(Ypx1), CSng(Xpx2), CSng(Ypx2))
                XT = XT2
                YT = YT2
            Next Immax
            MOVETBLUE.Dispose()
            If MoveDownFlag = 0 Then
                Xtmp1 = "L4"
                Hani = G.MeasureString(Xtmp1, Font1)
                mojiHeight = Hani.Height
                XT1 = XT + mojiHeight * 0.2
                YT1 = YT + mojiHeight * 0.1
                G.DrawString(Xtmp1, Font1, Brushes.Blue, XT1, YT1)
            End If
        End If
        ' The back-focus curve plots column 4, 6 or 8 alone, with no TTL offset; this is the same
        ' column PlotBase used to start the x range.
        If Gunsu = 2 Then
            ColBF = 4  '2群ズーム
        End If
        If Gunsu = 3 Then
            ColBF = 6  '3群ズーム
        End If
        If Gunsu = 4 Then
            ColBF = 8  '4群ズーム
        End If
        XT = ((MoveMemory(1, ColBF) - as_xdmin) * as_xsca) + as_xzero
        YT = -((MoveMemory(1, ColY) - as_ydmin) * as_ysca) + as_yzero
        If MoveDownFlag = 1 Then
            YT = Herror + ((MoveMemory(1, ColY) - as_ydmin) * as_ysca)
        End If
        If MoveDownFlag = 1 Then
            Xtmp1 = "BF"
            Hani = G.MeasureString(Xtmp1, Font1)
            mojiHeight = Hani.Height
            XT1 = XT + mojiHeight * 0.2
            YT1 = YT + mojiHeight * 0.1
            G.DrawString(Xtmp1, Font1, Brushes.Black, XT1, YT1)
        End If
        MOVETBLACK = New Pen(Color.Black)
        MOVETBLACK.Width = 3
        For Immax = 1 To MaxDataMemory
            XT2 = ((MoveMemory(Immax, ColBF) - as_xdmin) * as_xsca) + as_xzero
            YT2 = -((MoveMemory(Immax, ColY) - as_ydmin) * as_ysca) + as_yzero
            If MoveDownFlag = 1 Then
                YT2 = Herror + ((MoveMemory(Immax, ColY) - as_ydmin) * as_ysca)
            End If
            Xpx1 = CSng(XT)
            Ypx1 = CSng(YT)
            Xpx2 = CSng(XT2)
            Ypx2 = CSng(YT2)
            G.DrawLine(MOVETBLACK, CSng(Xpx1), CSng(Ypx1), CSng(Xpx2), CSng(Ypx2))
            XT = XT2
            YT = YT2
        Next Immax
        MOVETBLACK.Dispose()
        If MoveDownFlag = 0 Then
            Xtmp1 = "BF"
            Hani = G.MeasureString(Xtmp1, Font1)
            mojiHeight = Hani.Height
            XT1 = XT + mojiHeight * 0.2
            YT1 = YT + mojiHeight * 0.1
            G.DrawString(Xtmp1, Font1, Brushes.Black, XT1, YT1)
        End If
        ' The image curve uses the sum of the back-focus column and the next column, the same sum
        ' PlotBase maximised, so its largest value reaches the right edge of the frame.
        If Gunsu = 2 Then
            ColBF = 4  '2群ズーム
        End If
        If Gunsu = 3 Then
            ColBF = 6  '3群ズーム
        End If
        If Gunsu = 4 Then
            ColBF = 8  '4群ズーム
        End If
        XT = ((MoveMemory(1, ColBF) + MoveMemory(1, ColBF + 1) - as_xdmin) * as_xsca) + as_xzero
        YT = -((MoveMemory(1, ColY) - as_ydmin) * as_ysca) + as_yzero
        If MoveDownFlag = 1 Then
            YT = Herror + ((MoveMemory(1, ColY) - as_ydmin) * as_ysca)
        End If
        If MoveDownFlag = 1 Then
            Xtmp1 = "Image"
            Hani = G.MeasureString(Xtmp1, Font1)
            mojiHeight = Hani.Height
            XT1 = XT + mojiHeight * 0.2
            YT1 = YT + mojiHeight * 0.1
            G.DrawString(Xtmp1, Font1, Brushes.Black, XT1, YT1)
        End If
        MOVETBLACK = New Pen(Color.Black)
        MOVETBLACK.Width = 3
        For Immax = 1 To MaxDataMemory
            XT2 = ((MoveMemory(Immax, ColBF) + MoveMemory(Immax, ColBF + 1) - as_xdmin) * as_xsca) + as_xzero
            YT2 = -((MoveMemory(Immax, ColY) - as_ydmin) * as_ysca) + as_yzero
            If MoveDownFlag = 1 Then
                YT2 = Herror + ((MoveMemory(Immax, ColY) - as_ydmin) * as_ysca)
            End If
            Xpx1 = CSng(XT)
            Ypx1 = CSng(YT)
            Xpx2 = CSng(XT2)
            Ypx2 = CSng(YT2)
            G.DrawLine(MOVETBLACK, CSng(Xpx1), CSng(Ypx1), CSng(Xpx2), CSng(Ypx2))
            XT = XT2
            YT = YT2
        Next Immax
        MOVETBLACK.Dispose()
        If MoveDownFlag = 0 Then
            Xtmp1 = "Image"
            Hani = G.MeasureString(Xtmp1, Font1)
            mojiHeight = Hani.Height
            XT1 = XT + mojiHeight * 0.2
            YT1 = YT + mojiHeight * 0.1
            G.DrawString(Xtmp1, Font1, Brushes.Black, XT1, YT1)
        End If
        ' Ends drawing on the image and makes MoveP repaint with the finished chart.
        G.Dispose()
        MoveP.Invalidate()
    End Sub

    Public Sub CloseMovG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseMovG.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' When TrialFlag is 1 only a message is shown. Otherwise the menu is hidden and Refresh
    ''' repaints the form synchronously, so the screen capture shows the chart without the menu; the
    ''' menu is restored right after the capture.
    ''' </summary>
    Public Sub Copy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Copy.Click
        If TrialFlag = 1 Then
            If Language = "ENG" Then
                MsgBox("Not available for Unregistered uer.", , AppName)
            Else
                MsgBox("未登録版ではコピーできません。", , AppName)
            End If
        Else
            My.Computer.Clipboard.Clear()
            MainMenu1.Visible = False
            Me.Refresh()
            Dim bmp As Bitmap = CaptureControl(Me)
            Clipboard.SetImage(bmp)
            MainMenu1.Visible = True
            bmp.Dispose()
            If Language = "ENG" Then
                MsgBox("Copied to clipboard.", , AppName)
            Else
                MsgBox("クリップボードに図をコピーしました", , AppName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Flipping the axis needs both steps redrawn in order, because PlotBase moves the value labels
    ''' and the zero line and PlotMoveData remaps every point.
    ''' </summary>
    Public Sub EFLdown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EFLdown.Click
        MoveDownFlag = 1
        Me.Refresh()
        Call PlotBase()
        Call PlotMoveData()
    End Sub
    Public Sub EFLup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EFLup.Click
        MoveDownFlag = 0
        Me.Refresh()
        Call PlotBase()
        Call PlotMoveData()
    End Sub

    ''' <summary>
    ''' Each activation re-fits MoveP to the client area and redraws the whole chart.
    ''' </summary>
    Private Sub LensMoveG_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' MoveP is placed below the top 31 pixels of the form.
        MoveP.Top = 31
        MoveP.Left = 0
        MoveP.Width = Me.ClientRectangle.Width
        MoveP.Height = Me.ClientRectangle.Height
        Call PlotBase()
        Call PlotMoveData()
        Me.TopMost = True 'Trueで最前面
    End Sub
    ''' <summary>
    ''' Tutorial mode disables copying, and the captions follow Language in the same way as the
    ''' chart text.
    ''' </summary>
    Private Sub LensMoveG_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If TutorialFlag Then
            Copy.Enabled = False
        End If
        If Language = "ENG" Then
            Me.Text = "Lens Movement"
            CloseMovG.Text = "Close"
            EFLorie.Text = "EFLguide"
            EFLup.Text = "EFL Up"
            EFLdown.Text = "EFL down"
            Copy.Text = "Copy"
        Else
            Me.Text = "レンズ群移動図"
            CloseMovG.Text = "閉じる"
            EFLorie.Text = "EFL方向"
            EFLup.Text = "EFL↑"
            EFLdown.Text = "EFL↓"
            Copy.Text = "コピー"
        End If
        ' Manual start position is needed so the Top and Left values set below are not overridden.
        Me.StartPosition = FormStartPosition.Manual
        ' The form is placed at a saved offset from MIVIRO, not at absolute screen coordinates;
        ' FormClosed writes that offset back.
        Me.Top = MIVIRO.Top + OutZGY
        Me.Left = MIVIRO.Left + OutZGX
        ' The initial size is 600x500; the 400x300 minimum keeps the plot area from shrinking to
        ' nothing.
        Me.Width = 600
        Me.Height = 500
        Me.TopMost = True
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.MinimumSize = New Size(400, 300)
        MoveP.Top = 31
        MoveP.Left = 0
        MoveP.Width = Me.ClientRectangle.Width
        MoveP.Height = Me.ClientRectangle.Height
    End Sub

    Private Sub LensMoveG_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
    End Sub

    ''' <summary>
    ''' PlotBase detects the new MoveP size and allocates a matching bitmap before the curves are
    ''' redrawn.
    ''' </summary>
    Private Sub LensMoveG_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        MoveP.Top = 31
        MoveP.Left = 0
        MoveP.Width = Me.ClientRectangle.Width
        MoveP.Height = Me.ClientRectangle.Height
        Call PlotBase()
        Call PlotMoveData()
    End Sub

    ''' <summary>
    ''' Nothing is drawn here; the chart lives in MoveP.Image, which the picture box paints itself.
    ''' </summary>
    Private Sub MoveP_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles MoveP.Paint
    End Sub

    Private Sub MoveP_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveP.Resize
    End Sub

    ''' <summary>
    ''' Saves the position as an offset from MIVIRO. If the form ends within 50 px of an edge of the
    ''' primary screen, that offset is reset to 30. Example: Top = 20 gives OutZGY = 30 whatever
    ''' MIVIRO.Top is.
    ''' </summary>
    Private Sub LensMoveG_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        OutZGY = Me.Top - MIVIRO.Top
        OutZGX = Me.Left - MIVIRO.Left
        If (Me.Top <= 50) Then
            OutZGY = 30
        End If
        If (Me.Top >= Screen.PrimaryScreen.Bounds.Height - 50) Then
            OutZGY = 30
        End If
        If (Me.Left <= 50) Then
            OutZGX = 30
        End If
        If (Me.Left >= Screen.PrimaryScreen.Bounds.Width - 50) Then
            OutZGX = 30
        End If
        ' Focus returns to the Lens control on MIVIRO after the offsets are saved.
        MIVIRO.Lens.Focus()
    End Sub
End Class
