' Draws one traced ray onto the bitmap held by the DrawP picture box, and handles the form's menu
' commands for adding a ray, copying and saving the graph, and opening the drawing options.
' PlotSingleRay1 turns per-surface ray data from DataMemory into screen coordinates using the
' shared as_* origin and scale values. It draws up to three kinds of segment in order: an optional
' lead-in before the first surface, one segment per pair of surfaces, and an optional closing
' segment. The closing segment reads MyBeX, so the code that sets it must run first.
' CopyGraph_Click saves the view settings, captures and saves images, then restores the settings
' and redraws through the Draw* routines.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form

  '***********  

  Public Sub PlotSingleRay1(ByVal iObj As Short, ByVal iChief As Short, ByRef ErrorEnd As Object)
    '****************************************
    'ユーザーの指示する光束（追跡データあり)をDrawP.Imageに
    '描画する
    '****************************************
    If DrawP.Image Is Nothing Then DrawP.Image = New System.Drawing.Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
    ' Segments go onto the bitmap in DrawP.Image, created just above at client size if absent, so
    ' they stay until that image is replaced. LineG, drawFont and drawBrush are disposed both on
    ' the normal path and in the error handler.
    Dim LineG As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(DrawP.Image)
    Dim drawFont As System.Drawing.Font = New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
    Dim drawBrush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
    Dim stringSize As New SizeF()
    Dim I As Short
    Dim j As Short
    Dim LayerMax As Short
    Dim ys, yg, xd, xg, atop, abottom, aMRy, xTop As Double
    ' These are Short, and Option Strict is Off, so each Double assigned to them is rounded. A
    ' value outside the Short range raises error 6, which the handler reports as an overflow
    ' (drawing range too large).
    Dim iyg, ixg As Short
    Dim BendingH As Double
    Dim MakeUdash As Double
    Dim DistanceL As Double
    Dim Yl As Double
    Dim Layer1Top As Double
    Dim MyBeX As Double

    ' ErrorEnd is ByRef. It is set to 0 here and to 1 by the handler, so the caller can tell
    ' whether plotting failed.
    On Error GoTo ErrorHandler
    ' Screen y grows downward, so a larger data height gives a smaller pixel y. With as_yzero=400,
    ' as_ydmax=10, as_ydmin=-10 and as_ysca=10, yg is 200 and aMRy is 300.
    ErrorEnd = 0
    '   y軸原点（レンズデータ面）
    ys = as_yzero
    '   y軸原点ー（ｙNmax-ｙ1min)*縮尺
    yg = as_yzero - (as_ydmax - as_ydmin) * as_ysca
    '   x軸原点
    xd = as_xzero
    '   x軸原点+(xdmax-xdmin)*縮尺
    xg = as_xzero + (as_xdmax - as_xdmin) * as_xsca
    '*---------------------------------
    aMRy = (ys + yg) * 0.5 'y=0
    '光束トレースのエラー
    If IERRAY(1) <> 0 And IERRAY(2) < LenStaSurf Then Exit Sub
    '*===================================
    '   Layer1　（ｙ１、ｘ１）→（ｙ２、ｘ２）
    If LenStaSurf = 1 Then
      '   ｙ１（間隙０）　＝（ｙ２）-（ｕ2')*（L）
      BendingH = 0
      ' The lead-in slope is column 10 divided by column 12 of the surface before the start
      ' surface. A zero in column 12 skips the division and gives a horizontal lead-in.
      If DataMemory(LenStaSurf - 1, 12) <> 0 Then 'uk' nikl
        BendingH = DataMemory(LenStaSurf - 1, 10) / DataMemory(LenStaSurf - 1, 12)
      End If
      ' Extrapolates the height at the surface's own axial position. It takes the hit height
      ' (column 1) minus slope times the axial offset (column 3): y=5, slope 0.1, offset 2 gives
      ' 4.8.
      MakeUdash = DataMemory(LenStaSurf, 1) - BendingH * DataMemory(LenStaSurf, 3)
      '   ｘ１（光軸と直交面との距離)　＝（ｘ２）-（ｌ）
      '   ただし像面の時ｌ＝０
      DistanceL = -LenBefore
      ' The lead-in normally runs back by LenBefore; a negative thickness before the start surface
      ' reverses it to run forward.
      If Th(LenStaSurf - 1) < 0 Then DistanceL = LenBefore	'Th(i)は手前から奥に向かってプラス）
      '   ｙ１=(ｕ2')*(-ｌ)＋ｙ２
      Yl = BendingH * DistanceL + MakeUdash
      '   Screen1　（ｙ１、ｘ１）→（ｙ２、ｘ２）
      '   位置表示と物体中心位置の座標変換
      ys = as_yzero - (Yl - as_ydmin) * as_ysca
      ' Screen x of the lead-in start. With xd=50, Thz=0, DistanceL=-20, as_xdmin=-30 and
      ' as_xsca=2, it is 50+(0-20+30)*2=70.
      abottom = xd + (Thz(I) + DistanceL - as_xdmin) * as_xsca
      '   ｙ２=yg-（Yg-ｙ2min)*縮尺
      '   ｘ２=xd+（0+ｘ2-xdmin)*縮尺
      Layer1Top = 0
      LayerMax = LenStaSurf
      ' The lead-in ends at the ray's hit point on the start surface: height from column 1, axial
      ' offset from column 3.
      iyg = as_yzero - (DataMemory(LayerMax, 1) - as_ydmin) * as_ysca
      ixg = xd + (Layer1Top + DataMemory(LayerMax, 3) - as_xdmin) * as_xsca

      ' The iObj value picks the colour: 1 blue, 2 magenta, 3 dark green, 4 dark orange, 5 cyan.
      ' Any other value draws nothing. An iChief of 1 gives a dotted line and 0 a solid one. This
      ' block is repeated for every segment kind, so a colour change must be made in each copy.
      Select Case iObj
        Case 1 '画角(青）
          Dim pen3 As New System.Drawing.Pen(Color.Blue) '青
          pen3.Width = 1
          If iChief = 0 Then pen3.DashStyle =
            System.Drawing.Drawing2D.DashStyle.Solid
          If iChief = 1 Then pen3.DashStyle =
            System.Drawing.Drawing2D.DashStyle.Dot
          LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
          pen3.Dispose()
        Case 2
          Dim pen3 As New System.Drawing.Pen(Color.Magenta) 'マゼンタ
          pen3.Width = 1
          If iChief = 0 Then pen3.DashStyle = _
            System.Drawing.Drawing2D.DashStyle.Solid
          If iChief = 1 Then pen3.DashStyle = _
            System.Drawing.Drawing2D.DashStyle.Dot
          LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
          pen3.Dispose()
        Case 3
          Dim pen3 As New System.Drawing.Pen(Color.DarkGreen) 'ダークグリーン
          pen3.Width = 1
          If iChief = 0 Then pen3.DashStyle =
          System.Drawing.Drawing2D.DashStyle.Solid
          If iChief = 1 Then pen3.DashStyle =
            System.Drawing.Drawing2D.DashStyle.Dot
          LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
          pen3.Dispose()
        Case 4
          Dim pen3 As New System.Drawing.Pen(Color.DarkOrange) 'オレンジ
          pen3.Width = 1
          If iChief = 0 Then pen3.DashStyle = _
            System.Drawing.Drawing2D.DashStyle.Solid
          If iChief = 1 Then pen3.DashStyle =
          System.Drawing.Drawing2D.DashStyle.Dot
          LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
          pen3.Dispose()
        Case 5
          Dim pen3 As New System.Drawing.Pen(Color.Cyan) 'シアン
          pen3.Width = 1
          If iChief = 0 Then pen3.DashStyle = _
            System.Drawing.Drawing2D.DashStyle.Solid
          If iChief = 1 Then pen3.DashStyle =
          System.Drawing.Drawing2D.DashStyle.Dot
          LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
          pen3.Dispose()
      End Select
    Else
      ' When the range starts past the first surface, no lead-in is drawn and the surface loop
      ' starts at LenStaSurf.
      LayerMax = LenStaSurf
      Layer1Top = 0
    End If

    '*======================================
    '   Layer２～
    If LayerMax < LenEndSurf Then '
      ' Draws one segment from surface j to j+1. With LenStaSurf=1 and LenEndSurf=4, j runs 1 to 3
      ' and gives segments 1→2, 2→3 and 3→4.
      For j = LayerMax To LenEndSurf - 1
        ' Stops before any segment whose end surface has reached the surface in IERRAY(2), once
        ' the trace has flagged an error.
        If IERRAY(1) <> 0 And j + 1 >= IERRAY(2) Then Exit Sub
        '   Screen0　（ｙ０、ｘ０）
        '   ｘ０=xd+（xNmin+ｘ0-xdmin)*縮尺
        '    （ｙ０、ｘ０）をＫενをつけて保存
        Call CalcTTL(atop, LenStaSurf, j)
        '重要！！計算ループ内でこれを変えてはいけない！！！
        abottom = xd + (atop - as_xdmin) * as_xsca   '２０１５０６１３
        'Screen0　（ｙ０、ｘ０）
        '   ｘ０=xd+（xNmin+ｘ0-xdmin)*縮尺
        '   （ｙ０、ｘ０）をＫενをつけて保存
        ys = aMRy    'y=０のy位置座標
        ' MyBeX holds the screen x of surface j+1's vertex. It is still set after the loop, where
        ' the closing segment uses it as its start.
        Call CalcTTL(xTop, LenStaSurf, j + 1)
        MyBeX = xd + (xTop - as_xdmin) * as_xsca
        'Screen1　（ｙ１、ｘ１）→（ｙ２、ｘ２）
        '   ｙ１=yg-（Yg-ｙ2min)*縮尺
        '   ｘ１=xd+（0+ｘ2-xdmin)*縮尺
        ys = as_yzero - (DataMemory(j, 1) - as_ydmin) * as_ysca
        'アニュラル像面のときの不具合　２０１５０６１３
        abottom = abottom + DataMemory(j, 3) * as_xsca  '２０１５０６１３
        '   Screen2　（ｙ２、ｘ２）
        '   ｙ２=yg-（Yg-ｙ2min)*縮尺
        '   ｘ2=xd+（0+ｘ2-xdmin)*縮尺
        iyg = as_yzero - (DataMemory(j + 1, 1) - as_ydmin) * as_ysca
        ' The segment's end x is that vertex x plus the hit point's axial offset (column 3) on
        ' surface j+1, scaled.
        ixg = MyBeX + DataMemory(j + 1, 3) * as_xsca
        '   （ｙ１、ｘ１)→(ｙ２、ｘ２）
        Select Case iObj
          Case 1 '画角(青）
            Dim pen3 As New System.Drawing.Pen(Color.Blue) '青
            pen3.Width = 1
            If iChief = 0 Then pen3.DashStyle = _
              System.Drawing.Drawing2D.DashStyle.Solid
            If iChief = 1 Then pen3.DashStyle = _
              System.Drawing.Drawing2D.DashStyle.Dot
            LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
            pen3.Dispose()
          Case 2
            Dim pen3 As New System.Drawing.Pen(Color.Magenta) 'マゼンタ
            pen3.Width = 1
            If iChief = 0 Then pen3.DashStyle = _
              System.Drawing.Drawing2D.DashStyle.Solid
            If iChief = 1 Then pen3.DashStyle =
              System.Drawing.Drawing2D.DashStyle.Dot
            LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
            pen3.Dispose()
          Case 3
            Dim pen3 As New System.Drawing.Pen(Color.DarkGreen) 'ダークグリーン
            pen3.Width = 1
            If iChief = 0 Then pen3.DashStyle = _
              System.Drawing.Drawing2D.DashStyle.Solid
            If iChief = 1 Then pen3.DashStyle =
              System.Drawing.Drawing2D.DashStyle.Dot
            LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
            pen3.Dispose()
          Case 4
            Dim pen3 As New System.Drawing.Pen(Color.DarkOrange) 'オレンジ
            pen3.Width = 1
            If iChief = 0 Then pen3.DashStyle = _
              System.Drawing.Drawing2D.DashStyle.Solid
            If iChief = 1 Then pen3.DashStyle = _
              System.Drawing.Drawing2D.DashStyle.Dot
            LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
            pen3.Dispose()
          Case 5
            Dim pen3 As New System.Drawing.Pen(Color.Cyan) 'シアン
            pen3.Width = 1
            If iChief = 0 Then pen3.DashStyle = _
              System.Drawing.Drawing2D.DashStyle.Solid
            If iChief = 1 Then pen3.DashStyle = _
              System.Drawing.Drawing2D.DashStyle.Dot
            LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
            pen3.Dispose()
        End Select

      Next
    Else
      ' Layer1～１→ｊからの計算
      Call CalcTTL(atop, LenStaSurf, LenStaSurf)
      '重要！！計算ループ内でこれを変えてはいけない！！！
      abottom = xd + (Layer1Top + atop - as_xdmin) * as_xsca   '２０１５０６１３
      'Screen0　（ｙ０、ｘ０）
      '   ｘ０=xd+（xNmin+ｘ0-xdmin)*縮尺
      '   （ｙ０、ｘ０）をＫενをつけて保存
      ys = aMRy    'y=０のy位置座標
      ' When the loop has no iterations, MyBeX comes from the start surface, so a closing segment
      ' still has a start x.
      Call CalcTTL(xTop, LenStaSurf, LenStaSurf)
      MyBeX = xd + (Layer1Top + xTop - as_xdmin) * as_xsca

    End If
    '*------------------------
    'Layer 最後（閉じる)
    If LenEndSurf = Msurf - 1 Then
      ' A closing segment is drawn only when the range ends at surface Msurf-1. It is skipped if
      ' the trace flagged an error at or before the surface after it.
      If IERRAY(1) <> 0 And IERRAY(2) <= LenEndSurf + 1 Then Exit Sub
      '   ｙ（像点）　＝（ｙ２）-（ｕ２'）*（L）
      BendingH = 0
      ' The exit slope comes from the last surface's columns 10 and 12. A zero column 12 again
      ' gives a horizontal line.
      If DataMemory(LenEndSurf, 12) <> 0 Then 'uk' nikl
        BendingH = DataMemory(LenEndSurf, 10) / DataMemory(LenEndSurf, 12)
      End If
      MakeUdash = DataMemory(LenEndSurf, 1) - BendingH * DataMemory(LenEndSurf, 3)
      '   ｘ（光軸と直交面との距離)　＝（ｘ２）+（ｆ）
      '   ただし像面の時ｆ＝０
      DistanceL = LenAfter
      ' The extension runs LenAfter forward, or backward when the last surface's thickness is
      ' negative.
      If Th(LenEndSurf) < 0 Then DistanceL = -DistanceL
      '   ｙ1=(ｕ2')*(ｆ)＋ｙ２
      Yl = BendingH * DistanceL + MakeUdash
      '   Screen3　（ｙ１、ｘ１）→（ｙ２、ｘ２）
      '   ｙ１=yg-（Yl-ｙ2min)*縮尺
      '   ｘ1=xd+（0+ｘ1-xdmin)*縮尺
      ys = as_yzero - (DataMemory(LenEndSurf, 1) - as_ydmin) * as_ysca
      ' Starts at the last surface's hit point, so it depends on MyBeX being set by the loop or
      ' the branch above.
      abottom = MyBeX + DataMemory(LenEndSurf, 3) * as_xsca
      iyg = as_yzero - (Yl - as_ydmin) * as_ysca
      ' With Thz(LenEndSurf)=40, DistanceL=10, xd=50, as_xdmin=-30 and as_xsca=2, the end x is
      ' 50+(40+10+30)*2=210.
      ixg = xd + (Thz(LenEndSurf) + DistanceL - as_xdmin) * as_xsca
      '   （ｙ１、ｘ１)→(ｙ２、ｘ２）
      Select Case iObj
        Case 1
          Dim pen3 As New System.Drawing.Pen(Color.Blue) '青
          pen3.Width = 1
          If iChief = 0 Then pen3.DashStyle = _
            System.Drawing.Drawing2D.DashStyle.Solid
          If iChief = 1 Then pen3.DashStyle = _
            System.Drawing.Drawing2D.DashStyle.Dot
          LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
          pen3.Dispose()
        Case 2
          Dim pen3 As New System.Drawing.Pen(Color.Magenta) 'マゼンタ
          pen3.Width = 1
          If iChief = 0 Then pen3.DashStyle = _
            System.Drawing.Drawing2D.DashStyle.Solid
          If iChief = 1 Then pen3.DashStyle = _
            System.Drawing.Drawing2D.DashStyle.Dot
          LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
          pen3.Dispose()
        Case 3
          Dim pen3 As New System.Drawing.Pen(Color.DarkGreen) 'ダークグリーン
          pen3.Width = 1
          If iChief = 0 Then pen3.DashStyle =
            System.Drawing.Drawing2D.DashStyle.Solid
          If iChief = 1 Then pen3.DashStyle =
            System.Drawing.Drawing2D.DashStyle.Dot
          LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
          pen3.Dispose()
        Case 4
          Dim pen3 As New System.Drawing.Pen(Color.DarkOrange) 'オレンジ
          pen3.Width = 1
          If iChief = 0 Then pen3.DashStyle =
            System.Drawing.Drawing2D.DashStyle.Solid
          If iChief = 1 Then pen3.DashStyle =
            System.Drawing.Drawing2D.DashStyle.Dot
          LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
          pen3.Dispose()
        Case 5
          Dim pen3 As New System.Drawing.Pen(Color.Cyan) 'シアン
          pen3.Width = 1
          If iChief = 0 Then pen3.DashStyle = _
            System.Drawing.Drawing2D.DashStyle.Solid
          If iChief = 1 Then pen3.DashStyle =
            System.Drawing.Drawing2D.DashStyle.Dot
          LineG.DrawLine(pen3, CSng(abottom), CSng(ys), ixg, iyg)
          pen3.Dispose()
      End Select
    End If
    LineG.Dispose()
    drawFont.Dispose()
    drawBrush.Dispose()
    ' Invalidate makes DrawP repaint so the new segments show.
    DrawP.Invalidate()

    Exit Sub '2012/08/20
ErrorHandler:
    ErrorEnd = 1
    LineG.Dispose()
    drawFont.Dispose()
    drawBrush.Dispose()

    If Language = "ENG" Then

      ' Error 6 is the runtime overflow code. In practice it comes from screen coordinates too
      ' large for a Short.
      If Err.Number = 6 Then
        MsgBox("Over flow  (LensDrawG --PlotSingleRay1)", MsgBoxStyle.OkOnly, AppName)
      Else
        MsgBox("（LensDrawG --PlotSingleRay1 Error#" & CStr(Err.Number) & "  " & Err.Description, MsgBoxStyle.OkOnly, AppName)
        Err.Clear()
      End If
    Else

      If Err.Number = 6 Then
        MsgBox("オーバーフロー(描画範囲が大き過ぎる）(PlotSingleRay1)", MsgBoxStyle.OkOnly, _
          AppName)
      Else
        MsgBox("エラーコード=" & CStr(Err.Number) & "(PlotSingleRay1)", MsgBoxStyle.OkOnly, _
          AppName)
      End If
    End If

  End Sub

  Public Sub AddSingleRay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddSingleRay.Click
    ' The flag is set before the modal dialog opens, and ShowDialog blocks until that dialog
    ' closes.
    PlotSingleRayFlag = 1
    RayTraceDialog.ShowDialog()
  End Sub


  ''' <summary>
  ''' Unregistered (trial) users are stopped with a message before anything is captured or saved.
  ''' </summary>
  Public Sub CopyGraph_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CopyGraph.Click
    ' LineG 図をクリップボードにコピーする。****************************
    If TrialFlag = 1 Then
      If Language = "ENG" Then
        MsgBox("Not available for unregistered user.", MsgBoxStyle.OkOnly, AppName)
      Else
        MsgBox("未登録版ではコピーできません。", MsgBoxStyle.OkOnly, AppName)
      End If
      Exit Sub
    End If
    ' Clears the clipboard so that only the form image placed below remains on it.
    Clipboard.Clear()
    ' The scale and the moved origins are saved into TempScale/TempXzero/TempYzero and restored
    ' after capture.
    TempScale = LenSca
    TempXzero = as_xzero_move
    TempYzero = as_yzero_move
    ' The menu is hidden during capture so that it is left out of the images.
    MainMenu1.Visible = False
    ' The picture box alone becomes the lens picture file. The whole form goes both to the
    ' clipboard and to the report file.
    Dim orgImage As Bitmap = CaptureControl3(DrawP)
    Dim orgImage1 As Bitmap = CaptureControl2(Me)
    Clipboard.SetImage(orgImage1)
    Dim InfilePath As String
    Dim InfilePath1 As String
    ' The report file name depends on GraphReportFlag: 1 A-FanSpd, 2 B-SpdMtf, 3 C-FanMtf, each as
    ' PNG in SavePath.
    If GraphReportFlag = 1 Then
      InfilePath = SavePath & "\" & "A-FanSpd" & ".png"
    End If
    If GraphReportFlag = 2 Then
      InfilePath = SavePath & "\" & "B-SpdMtf" & ".png"
    End If
    If GraphReportFlag = 3 Then
      InfilePath = SavePath & "\" & "C-FanMtf" & ".png"
    End If
    InfilePath1 = SavePath & "\" & "LensP" & ".png"
    Cursor.Hide()

    ' Both text boxes are read into UserText/ParaText here and written back after the images are
    ' saved.
    UserText = FreeText.Text
    ParaText = ParaxText.Text
    Cursor.Show()
    orgImage1.Save(InfilePath)
    orgImage.Save(InfilePath1)
    MainMenu1.Visible = True
    orgImage1.Dispose()
    orgImage.Dispose()
    ' DrawP is pointed at the saved lens picture file.
    DrawP.ImageLocation = InfilePath1
    FreeText.Text = UserText
    ParaxText.Text = ParaText
    If Language = "ENG" Then
      System.Windows.Forms.MessageBox.Show("Copied To clipboard.", AppName)
    Else
      System.Windows.Forms.MessageBox.Show("クリップボードに図をコピーしました", AppName)
    End If
    as_xzero_move = TempXzero
    as_yzero_move = TempYzero
    LenSca = TempScale
    as_xzero_move = as_xzero_move
    as_yzero_move = as_yzero_move
    ' Redraws base, frame and lens data, then rays only when LenRayPlot is 1. RayAiming=1 or
    ' AplanaticAiming=0 uses DrawRays; otherwise DrawRaysAplanatic is used.
    Call DrawBase()
    Call DrawBaseQ()
    Call DrawLensData()
    If LenRayPlot = 1 Then
      If RayAiming = 1 Then
        Call DrawRays()
      ElseIf AplanaticAiming = 0 Then
        Call DrawRays()
      Else
        Call DrawRaysAplanatic()
      End If
    End If

  End Sub


  ''' <summary>
  ''' Same trial check and menu hiding as CopyGraph_Click. The clipboard image here comes from
  ''' SendWait("%{PRTSC}"), which sends Alt+PrintScreen and waits for it to be processed.
  ''' </summary>
  Private Sub 退避CopyGraph_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    ' LineG 図をクリップボードにコピーする。****************************
    If TrialFlag = 1 Then
      If Language = "ENG" Then
        MsgBox("Not available for unregistered user.", MsgBoxStyle.OkOnly, AppName)
      Else
        MsgBox("未登録版ではコピーできません。", MsgBoxStyle.OkOnly, AppName)
      End If
      Exit Sub
    End If
    Clipboard.Clear()
    Dim TempScale As Double
    TempScale = DrawScaleFactor
    Dim TempXzero As Double
    Dim TempYzero As Double
    TempXzero = as_xzero_move
    TempYzero = as_yzero_move
    MainMenu1.Visible = False
    Dim orgImage As Bitmap = CaptureControl3(Me)
    Dim orgImage1 As Bitmap = CaptureControl2(Me)
    Dim InfilePath As String
    If GraphReportFlag = 1 Then
      InfilePath = SavePath & "\" & "FanSpd" & ".png"
    End If
    If GraphReportFlag = 2 Then
      InfilePath = SavePath & "\" & "SpdMtf" & ".png"
    End If
    If GraphReportFlag = 3 Then
      InfilePath = SavePath & "\" & "FanMtf" & ".png"
    End If
    '------------------------
    System.Windows.Forms.SendKeys.SendWait("%{PRTSC}")
    MainMenu1.Visible = True
    orgImage1.Dispose()
    orgImage.Dispose()
    If Language = "ENG" Then
      MsgBox("Copied To clipboard.", MsgBoxStyle.OkOnly, AppName)
    Else
      MsgBox("クリップボードに図をコピーしました", MsgBoxStyle.OkOnly, AppName)
    End If
  End Sub

  ''' <summary>
  ''' Flags are set before the option window opens. It is shown modeless and topmost, so this form
  ''' stays usable beneath it.
  ''' </summary>
  Public Sub DrawOption_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DrawOption.Click
    GraphReportLensFlag = 1
    LensDrawCallFlag = 2
    LensDrawOption.TopMost = True
    LensDrawOption.Show()
  End Sub
End Class
