' Collects up to five object heights, given as fractions of the field, and one distance parameter,
' then computes either ray fans or multiple spot diagrams for them and hands the result to
' AbeDrawG1. MultiComaSpot, set before the form opens, chooses the mode. Load fills the boxes from
' that mode's stored heights and disables MIVIRO and LensDrawG until the dialog closes.
' GraphOut_Click turns the boxes into a strictly descending list of heights, checks wide-angle
' fields and traces each height. It stops at the first chief-ray failure, otherwise it places,
' sizes and shows AbeDrawG1 relative to MIVIRO. The text boxes share one number format on Enter
' and on Leave, keep their previous text in Tag for Escape, and move focus with the arrow keys.
Imports MIVIRO.Win7IntFace
Imports MIVIRO.ComAnalysis
Imports MIVIRO.ComCtl
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class RayEval2G
  Inherits System.Windows.Forms.Form

  '物点の指定数への応用として現状は5つの物点が上限となっている
  '上限を変更するためには、RayFanTrace関数のFanObjY()の配列配置を制限している
  'CommonAnalysisのNFanField, FANG関係を制限している
  '物点数の下限は１で制限をしている

  'レイーフレームの表示が優先されることもあって、途中で
  '視野の最大角度が制限値をこえる可能性がある

  '2012/01/06時点では不完全
  Public Sub New()
    InitializeComponent()
    ' Load is attached here rather than through Handles; that handler is the one that disables
    ' MIVIRO and LensDrawG while this dialog is up.
    AddHandler Load, AddressOf RayEval2G_Load
  End Sub

  Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click

    Me.Close()
    ' Undoes what Load disabled; LensDrawG is re-enabled only under the same LensDrawnFlag = 1
    ' condition that disabled it.
    MIVIRO.Enabled = True
    If LensDrawnFlag = 1 Then LensDrawG.Enabled = True

  End Sub

  Private Sub CloseButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CloseButton.KeyDown
    Dim KeyCode As Short = eventArgs.KeyCode
    Dim Shift As Short = eventArgs.KeyData \ &H10000

    ' Up and Left move focus back to the parameter box and the Execute button; other keys keep
    ' their default behaviour.
    If KeyCode = System.Windows.Forms.Keys.Up Then
      Me.Parm1Box.Focus()
    ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
      Me.GraphOut.Focus()
    End If

  End Sub

  ''' <summary>
  ''' Joined in New. MultiComaSpot, set by the caller, picks ray fans (0) or multiple spot
  ''' diagrams (1). The boxes show that mode's object heights of the last run and its defocus
  ''' (in mode 1 the step between the spot columns), in the format each box uses on Leave.
  ''' </summary>
  Private Sub RayEval2G_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    Dim I As Short
    HelpProvider1.HelpNamespace = My.Application.Info.DirectoryPath & "\hlp\MIVIRO.chm"
    If Language = "ENG" Then
      Text = "Ray Fan Graphic Analysis"
      MenuClose.Text = "Close" : Help.Text = "Help"
      GraphOut.Text = "Execute" : CloseButton.Text = "Cancel"
      LabelP1.Text = "Focus Shift"
      PromptComment.Text = "Plots ray fans for the given object points."
      MidashiLabel1.Text = "Object heights (fractions of the field)"
      Label1.Text = "Enter them from left to right in descending order; a point not below the one before it is ignored."
      For I = 0 To 4
        ObjYLabel(I).Text = "Y Obj Ht" & (I + 1)
      Next
    End If
    If MultiComaSpot = 1 Then
      If Language = "ENG" Then
        Text = "Multiple Spot Diagram" : LabelP1.Text = "Defocus Step Size"
        PromptComment.Text = "Plots spot diagrams for the given object points."
      Else
        Text = "複数スポットダイアグラム" : LabelP1.Text = "デフォーカスステップ間隔"
        PromptComment.Text = "指定された複数物点に対するスポットダイアグラムを出力表示します。"
      End If
    End If
    For I = 0 To 4
      ' Str leaves a leading space for non-negative values; calling the Leave handler with the box
      ' as sender reformats the text into the padded 16-character layout used by every box.
      RayObjY(I).Text = Str(IIf(MultiComaSpot = 1, SPDobjYV(I + 1), FanObjYV(I + 1)))
      RayObjY_Leave(RayObjY(I), eventArgs)
    Next
    Parm1Box.Text = Str(IIf(MultiComaSpot = 1, SPDstepV, DefocusZ))
    Parm1Box_Leave(Parm1Box, eventArgs)
    ' The dialog is modeless, so the main window and the lens drawing are disabled by hand; the
    ' close paths re-enable them.
    MIVIRO.Enabled = False
    If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
  End Sub

  'この画面を閉じる時
  Private Sub RayEval2G_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    '出力座標への書き込み
    OutPY = Me.Top - MIVIRO.Top
    ' The position is stored as an offset from MIVIRO rather than as screen coordinates, so it
    ' stays relative to the main window.
    OutPX = Me.Left - MIVIRO.Left

    ' Only a user-initiated close re-enables MIVIRO and returns focus to the lens grid cell at
    ' LDcol, LDrow.
    If eventArgs.CloseReason = CloseReason.UserClosing Then
      MIVIRO.Enabled = True
      If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
      MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
      MIVIRO.Lens.Focus()
    End If

  End Sub

  Private Sub GraphOut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GraphOut.Click
    Dim WW15 As String
    Dim LowObj, WaveChk, RayXChk As Short
    Dim RayYChk As Integer
    Dim FM, FM5 As Short
    Dim CH, SAVECH, I As Short
    Dim OBJ, ANG, Ypeak, Xpeak As Double
    Dim Yslope, Xslope, DP As Double
    Dim UA, DA, SiO, SjO, Temp, TT As Double

    'num1に視野回転時RayAimingのTemporary OBJ保存
    Dim TempObjHt As Double
    Dim flag01, flag02, flag03 As Short

    ' The incoming RayInterFace is kept so that ErrOut can restore it after an unexpected error;
    ' the normal exits overwrite it instead.
    Dim KeepErrChk As Short = RayInterFace
    On Error GoTo ErrOut

    'マウスアイコンを砂時計にする
    Cursor.Current = Cursors.WaitCursor

    ' Ray fan mode: build the height list, trace each height, reject backward rays, then show
    ' AbeDrawG1 with one band per height.
    If MultiComaSpot = 0 Then
      '収差図の初期表示
      '表題
      If Language = "ENG" = True Then
        Me.Text = "RayIntercept Errors"
      Else
        Me.Text = "収差図表示-横収差"
      End If

      '新しい物点データの配列設定
      '最初の物点（常に入っていると前提しているが、それでは条件が悪い）
      NFanField = 1
      ' The first box is always accepted; a later value is appended only if it is strictly below
      ' the last accepted one. A rejected value is written to slot I, beyond the counted range,
      ' where a later accepted value may overwrite it. Example: 1, 0.7, 0.8, 0.5, 0 gives
      ' NFanField = 4 with 1, 0.7, 0.5, 0, because 0.5 replaces the 0.8 left in slot 3.
      FanObjYV(1) = Val(RayObjY(0).Text)
      '2番目以降の物点
      For I = 2 To 5
        OBJ = Val(RayObjY(I - 1).Text)
        If OBJ < FanObjYV(NFanField) Then
          NFanField = NFanField + 1
          FanObjYV(NFanField) = OBJ
        Else
          FanObjYV(I) = OBJ
        End If
      Next
      '新しい設定はここまでにする

      '主光線のエラーチェックおよび主光線結像面交点計算のための準備
      '（フレームのconst分割時にRayAimingが見えない視野があるので）
      For CH = 1 To NFanField
        '01/02/28視野回転チェック 波長を１にして、まず軸上チェック実施
        If (RayAiming = 1) And (Math.Abs(Th(0)) >= 100000000.0#) Then
          ' The fraction is scaled to an angle in degrees and replaced by a ratio of tangents.
          ' Example: FANG = 30 and fraction 0.5 give 15 degrees, and tan 15 / tan 30 = 0.2679 /
          ' 0.5774 = 0.464. A field of 90 degrees or more is rejected, and focus goes to its box.
          TempObjHt = FANG * FanObjYV(CH)
          If Math.Abs(TempObjHt) >= 90 Then
            If Language = "ENG" = True Then
              MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, APPNAME)
            Else
              MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, APPNAME)
            End If
            RayObjY(CH - 1).Focus()
            Exit Sub
          End If
          TempObjHt = Math.Tan(TempObjHt * 3.14159265358979 / 180) / Math.Tan(FANG * 3.14159265358979 / 180)
          TempObjHtRates(CH) = TempObjHt
        End If
      Next
      '各物点ごとのレイトレースを実施
      '固定波長での主光線追跡 事前に行っておかないとエラーコードが使えない

      For CH = 1 To NFanField
        '変数クリア
        LowObj = 1
        ' The tracer is chosen per run: RayFanWideAngle under RayAiming, otherwise RayFanTrace or
        ' RayFanAplanatic according to AplanaticAiming. LowObj is passed as 1 for each height.
        If (RayAiming = 1) Then
          RayFanWideAngle(Me, LowObj, CH)
        Else
          If (AplanaticAiming = 0) Then
            RayFanTrace(Me, LowObj, CH)
          Else
            RayFanAplanatic(Me, LowObj, CH)
          End If
        End If

        '主光線がため打ちできなかった場合
        If ChiefRayError <> 0 Then
          ' The first height whose chief ray fails ends the run, and no plot window is shown.
          If Language = "ENG" = True Then
            WW15 = "Chief ray no found for the field " & VB6.Format(FanObjYV(CH), "0.000000")
          Else
            WW15 = "物体高 " & VB6.Format(FanObjYV(CH), "0.000000") & " に対する主光線を追跡できません"
          End If
          MsgBox(WW15, MsgBoxStyle.OkOnly, APPNAME)
          RayInterFace = 11
          Cursor.Current = Cursors.Default
          Exit Sub
        End If
        '主光線結像面との交点を計算 01/12/18と01/12/20の不具合
        FanChiefYheight(CH) = ChiefMemory(1)
      Next
      '収差図表示

      '各点でレイチェックを行い、もっとも多くの光線が追跡された物高のもの
      '（CH)を採用する -----> 各レイで行う
      'CRTSizeはConstFrameで設定されるので

      '各視野ごと調査の解析準備
      '物体高2から5に対するレイの計算
      '像面への(削除)参入方向のチェック フレームの上と下で調査している
      RayYChk = 0

      ' The scan covers every height, wavelength and Y and X ray index, and jumps out on the first
      ' positive direction flag, since one is enough to raise the warning.
      For CH = 1 To NFanField
        For WaveChk = 1 To Nwave
          For LowObj = 1 To RayYNbrV
            If FanYimgDirChk(CH, WaveChk, LowObj) > 0 Then
              RayYChk = 1
              GoTo ImaChk
            End If
          Next
          For LowObj = 1 To RayXNbrV
            If FanXimgDirChk(CH, WaveChk, LowObj) > 0 Then
              RayYChk = 1
              GoTo ImaChk
            End If
          Next
        Next
      Next
ImaChk:

      ' In fan mode a ray reaching the image surface from behind cancels the plot; the spot branch
      ' only warns and still shows its window.
      If (RayYChk > 0) Then
        If Language = "ENG" = True Then
          MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", MsgBoxStyle.OkOnly, APPNAME)
        Else
          MsgBox("(!注意!）像面に裏側から入射する光線があります。", MsgBoxStyle.OkOnly, APPNAME)
        End If
        RayYChk = 0
        Exit Sub
      End If

      '収差フレームを表示する
      AbeDrawG1.StartPosition = FormStartPosition.Manual
      AbeDrawG1.Top = MIVIRO.Top + OutGY
      AbeDrawG1.Left = MIVIRO.Left + OutGX
      AbeDrawG1.Width = (700)
      ' The window grows by 120 pixels per height, so three heights give 120 + 360 = 480.
      AbeDrawG1.Height = 120 + 120 * NFanField

      If AbeDrawG1.WindowState = FormWindowState.Normal Then
        ' The position is only corrected for a normal window. Each correction also rewrites OutGY
        ' or OutGX, so the stored offset from MIVIRO follows the corrected position.
        If AbeDrawG1.Top <= 50 Then
          AbeDrawG1.Top = 50
          OutGY = AbeDrawG1.Top - MIVIRO.Top
        End If
        '枠が下に消えるのを戻す
        If AbeDrawG1.Top >= 0.85 * System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
          ' Example: on a 1080-pixel-high screen the limit is 918; a 480-pixel window whose top is
          ' at 950 is moved up to 1080 - 480 = 600.
          AbeDrawG1.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - AbeDrawG1.Height
          OutGY = AbeDrawG1.Top - MIVIRO.Top
        End If

        '枠が左に消えるのを戻す
        If AbeDrawG1.Left <= 50 Then
          AbeDrawG1.Left = 50
          OutGX = AbeDrawG1.Left - MIVIRO.Left
        End If
        '枠が右に消えるのを戻す
        If AbeDrawG1.Left >= 0.85 * System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width Then
          ' Example: on a 1920-pixel-wide screen the limit is 1632; a left edge at 1700 becomes
          ' 1920 - 700 = 1220.
          AbeDrawG1.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - AbeDrawG1.Width
          OutGX = AbeDrawG1.Left - MIVIRO.Left
        End If

      End If

      'サイズ変更可能
      AbeDrawG1.MaximizeBox = True
      AbeDrawG1.MinimizeBox = False

      'サイズ最小値
      AbeDrawG1.MinimumSize = New System.Drawing.Size(400, 300)

      ' The fan run ends with RayInterFace = 11, the same code the chief-ray failure path sets;
      ' the spot branch uses 2.
      RayInterFace = 11
      'LineSpotフラグを清掃する
      MultiComaSpot = 0

      ' Hide does not close the form, so FormClosed does not run here and MIVIRO stays disabled
      ' while AbeDrawG1, owned by MIVIRO, is shown.
      AbeDrawG1.Owner = MIVIRO
      AbeDrawG1.Show()
      Me.Hide()
      Cursor.Current = Cursors.Default

      Exit Sub

    End If

    ' Spot mode follows the same steps as fan mode but stores heights in SPDobjYV with count
    ' MSPDobj and traces through OptimSPDFunc2.
    If MultiComaSpot = 1 Then
      '複数スポット図の初期表示
      If Language = "ENG" = True Then
        Me.Text = "Multiple Spotdiagram"
      Else
        Me.Text = "複数スポットダイアグラム"
      End If

      '新しい物点データの配列設定
      '最初の物点（常に入っていると前提しているが、それでは条件が悪い）
      MSPDobj = 1
      ' The descending-list rule of the fan branch applies here too, with rejected values kept in
      ' slot I.
      SPDobjYV(1) = Val(RayObjY(0).Text)
      '2番目以降の物点
      For I = 2 To 5
        OBJ = Val(RayObjY(I - 1).Text)
        If OBJ < SPDobjYV(MSPDobj) Then
          MSPDobj = MSPDobj + 1
          SPDobjYV(MSPDobj) = OBJ
        Else
          SPDobjYV(I) = OBJ
        End If
      Next

      '新しい設定はここまでにする

      '主光線のエラーチェックおよび主光線結像面交点計算のための準備
      '（フレームのconst分割時にRayAimingが見えない視野があるので）
      For CH = 1 To MSPDobj
        '主光線が視野回転である場合のオブジェクト高変化チェック
        If (RayAiming = 1) And (Math.Abs(Th(0)) >= 100000000.0#) Then
          TempObjHt = FANG * SPDobjYV(CH)
          If Math.Abs(TempObjHt) >= 90 Then
            If Language = "ENG" = True Then
              MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, APPNAME)
            Else
              MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, APPNAME)
            End If
            RayObjY(CH - 1).Focus()
            Exit Sub
          End If
          TempObjHt = Math.Tan(TempObjHt * 3.14159265358979 / 180) / Math.Tan(FANG * 3.14159265358979 / 180)
          TempObjHtRates(CH) = TempObjHt
        End If
      Next

      ' The sign of the step is dropped, so -0.05 is used as 0.05.
      SPDstepV = Math.Abs(Val(Parm1Box.Text))
      ' This is cleared before tracing so that only rays from this run can raise the backward-ray
      ' warning below.
      ImageDirectionCheck = 0

      '各物点ごとのレイトレースを実施
      '固定波長での主光線追跡 事前に行っておかないとエラーコードが使えない
      For CH = 1 To MSPDobj
        ' The fraction itself is passed as the Y slope unless the wide-angle case applies, where
        ' the tangent ratio computed above replaces it. The X slope is always zero.
        Yslope = SPDobjYV(CH)
        Xslope = 0.0#
        If (RayAiming = 1) And (Math.Abs(Th(0)) >= 100000000.0#) Then
          Yslope = TempObjHtRates(CH)
          Xslope = 0.0#
        End If

        ' SPDcallFlag and flag01 are reset before each call; a non-zero flag02 stops the run at
        ' that height.
        SPDcallFlag = 2
        flag01 = 0
        Temp = OptimSPDFunc2(CH, Yslope, Xslope, flag01, flag02)

        '主光線がため打ちできなかった場合
        If (flag02 <> 0) Then
          ' This message has only a Japanese text, whatever Language is set to, and RayInterFace
          ' is set to the spot code before leaving.
          WW15 = "物体高 " & VB6.Format(Yslope, "0.000") & " に対する主光線を追跡できません。"
          WW15 = WW15 & vbCrLf & "あるいは全系透過光線が無い波長があります。"
          MsgBox(WW15, MsgBoxStyle.OkOnly, APPNAME)
          RayInterFace = 2
          Cursor.Current = Cursors.Default
          Exit Sub
        End If

      Next


      ' Here the warning does not stop the run; the flag is cleared and the spot window is still
      ' shown.
      If ImageDirectionCheck > 0 Then
        If Language = "ENG" = True Then
          MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", MsgBoxStyle.OkOnly, APPNAME)
        Else
          MsgBox("(!注意!）像面に裏側から入射する光線があります。", MsgBoxStyle.OkOnly, APPNAME)
        End If
        ImageDirectionCheck = 0
      End If

      '統合描画フォームにデータを渡し、最新にして表示

      '収差フレームを表示する
      AbeDrawG1.StartPosition = FormStartPosition.Manual
      AbeDrawG1.Top = MIVIRO.Top + OutGY
      AbeDrawG1.Left = MIVIRO.Left + OutGX
      AbeDrawG1.Width = (700)

      ' As in fan mode, each height adds 120 pixels, so five heights give 720.
      AbeDrawG1.Height = 120 + (120) * MSPDobj

      If AbeDrawG1.WindowState = FormWindowState.Normal Then
        If AbeDrawG1.Top <= 50 Then
          AbeDrawG1.Top = 50
          OutGY = AbeDrawG1.Top - MIVIRO.Top
        End If
        '枠が下に消えるのを戻す
        If AbeDrawG1.Top >= 0.85 * System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
          AbeDrawG1.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - AbeDrawG1.Height
          OutGY = AbeDrawG1.Top - MIVIRO.Top
        End If

        '枠が左に消えるのを戻す
        If AbeDrawG1.Left <= 50 Then
          AbeDrawG1.Left = 50
          OutGX = AbeDrawG1.Left - MIVIRO.Left
        End If
        '枠が右に消えるのを戻す
        If AbeDrawG1.Left >= 0.85 * System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width Then
          ' The right-edge correction uses the fixed width of 700 set above, so the window ends
          ' flush with the screen edge.
          AbeDrawG1.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - AbeDrawG1.Width
          OutGX = AbeDrawG1.Left - MIVIRO.Left
        End If

      End If

      'サイズ変更可能
      AbeDrawG1.MaximizeBox = True
      AbeDrawG1.MinimizeBox = False

      'サイズ最小値
      AbeDrawG1.MinimumSize = New System.Drawing.Size(400, 300)

      ' Code 2 marks a spot diagram run, and MultiComaSpot stays 1.
      RayInterFace = 2
      'LineSpotフラグを設定する
      MultiComaSpot = 1

      AbeDrawG1.Owner = MIVIRO
      AbeDrawG1.Show()
      Me.Hide()
      Cursor.Current = Cursors.Default

      Exit Sub

    End If


' Reached through On Error, and also by falling through when MultiComaSpot is neither 0 nor 1,
' since neither branch runs then.
ErrOut:
    Cursor.Current = Cursors.Default
    RayInterFace = KeepErrChk
    MsgBox("予期しないエラーが発生しました--RayEval2G", MsgBoxStyle.OkOnly, APPNAME)

  End Sub

  Private Sub GraphOut_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles GraphOut.KeyDown
    Dim KeyCode As Short = eventArgs.KeyCode
    Dim Shift As Short = eventArgs.KeyData \ &H10000

    If KeyCode = System.Windows.Forms.Keys.Up Then
      Me.Parm1Box.Focus()
    ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
      Me.CloseButton.Focus()
    End If

  End Sub

  Public Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
    ' Help is raised by two KeybdEvent calls with the same key code and different flags, rather
    ' than by opening the help file set in Load directly.
    KeybdEvent(&H70, 0, 0, 0)
    KeybdEvent(&H70, 0, 2, 0)
  End Sub

  Public Sub MenuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuClose.Click
    Me.Close()
    ' Same steps as the Cancel button.
    MIVIRO.Enabled = True
    If LensDrawnFlag = 1 Then LensDrawG.Enabled = True

  End Sub

  Private Sub Parm1Box_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Parm1Box.Click
    Parm1Box.SelectAll()
  End Sub

  Private Sub Parm1Box_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Parm1Box.Enter
    ' The text on entry is kept in Tag so that Escape in KeyUp can restore it.
    Parm1Box.Tag = Parm1Box.Text
    Parm1Box.SelectAll()
  End Sub

  Private Sub Parm1Box_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Parm1Box.KeyDown
    Dim KeyCode As Short = eventArgs.KeyCode
    Dim Shift As Short = eventArgs.KeyData \ &H10000

    If KeyCode = System.Windows.Forms.Keys.Up Then
      Me.RayObjY(0).Focus()
    ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
      Me.GraphOut.Focus()
    Else
      ' Every key other than Up and Down is marked handled in KeyDown; character input is dealt
      ' with in KeyPress.
      eventArgs.Handled = True
    End If

  End Sub

  Private Sub Parm1Box_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Parm1Box.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

    Dim C1A As String = Chr(KeyAscii)
    Dim C1B As String = Chr(13)
    ' Enter reformats the box the same way Leave does and is then cancelled, so it does not
    ' trigger the Execute button or insert a character.
    If C1A = C1B Then 'エンター

      Dim TextA As Double
      TempText = ""
      TextA = Val(Parm1Box.Text)
      If TextA = 0 Then
        Parm1Box.Text = VB6.Format(TextA, "0.000000")
      ElseIf Math.Abs(TextA) >= 100000 Or Math.Abs(TextA) < 0.00001 Then
        Parm1Box.Text = VB6.Format(TextA, "0.000000E+00")
      Else
        Parm1Box.Text = VB6.Format(TextA, "#####0.000000")
      End If
      ' A format of sixteen @ signs right-aligns the text in 16 characters, so 0.500000 gets eight
      ' leading spaces.
      Parm1Box.Text = VB6.Format(Parm1Box.Text, "@@@@@@@@@@@@@@@@")
      KeyAscii = 0

    Else
      ' Every other character is passed to InpFloat with the same width of 16, and the key itself
      ' is always cancelled, so all editing of the text goes through InpFloat.
      InpFloat(Parm1Box, 16, C1A, 1)
      KeyAscii = 0
    End If
    ' Writing back Chr(0) and setting Handled keeps the TextBox from inserting the character
    ' itself; the whole text is then selected again.
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
      Parm1Box.SelectAll()
    End If

  End Sub

  Private Sub Parm1Box_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Parm1Box.KeyUp
    If e.KeyCode = Keys.Escape Then
      ' Restores the text saved in Tag on Enter, discarding the edits made since focus arrived.
      Parm1Box.Text = Me.Parm1Box.Tag
      Parm1Box.SelectAll()
    End If
  End Sub

  Private Sub Parm1Box_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Parm1Box.Leave
    Dim TextA As Double
    TempText = ""
    ' Zero is shown as 0.000000, magnitudes of at least 100000 or below 0.00001 in exponent form
    ' (123456 becomes 1.234560E+05), and everything else with six decimals. Val skips the leading
    ' padding, so the text can be read back.
    TextA = Val(Parm1Box.Text)
    If TextA = 0 Then
      Parm1Box.Text = VB6.Format(TextA, "0.000000")
    ElseIf Math.Abs(TextA) >= 100000 Or Math.Abs(TextA) < 0.00001 Then
      Parm1Box.Text = VB6.Format(TextA, "0.000000E+00")
    Else
      Parm1Box.Text = VB6.Format(TextA, "#####0.000000")
    End If
    Parm1Box.Text = VB6.Format(Parm1Box.Text, "@@@@@@@@@@@@@@@@")

  End Sub

  Private Sub RayObjY_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RayObjY.Click
    ' RayObjY is a control array; GetIndex maps the sender to its position 0 to 4.
    Dim Index As Short = RayObjY.GetIndex(sender)
    RayObjY(Index).SelectAll()
  End Sub

  Private Sub RayObjY_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles RayObjY.Enter
    Dim Index As Short = RayObjY.GetIndex(sender)
    RayObjY(Index).Tag = RayObjY(Index).Text
    RayObjY(Index).SelectAll()
  End Sub

  Private Sub RayObjY_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayObjY.KeyDown
    Dim KeyCode As Short = eventArgs.KeyCode
    Dim Shift As Short = eventArgs.KeyData \ &H10000
    Dim Index As Short = RayObjY.GetIndex(eventSender)

    If KeyCode = System.Windows.Forms.Keys.Down Then
      Me.Parm1Box.Focus()
    ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
      ' Left and Right step through the five boxes; Right on the last box is swallowed rather than
      ' wrapping around.
      If Index >= 1 Then
        Me.RayObjY(Index - 1).Focus()
      End If
    ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
      If Index < 4 Then
        Me.RayObjY(Index + 1).Focus()
      Else
        eventArgs.Handled = True
      End If
    End If

  End Sub

  Private Sub RayObjY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayObjY.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    Dim Index As Short = RayObjY.GetIndex(eventSender)
    Dim C1A As String = Chr(KeyAscii)
    Dim C1B As String = Chr(13)
    If C1A = C1B Then 'エンター

      Dim TextA As Double
      TempText = ""
      TextA = Val(RayObjY(Index).Text)
      If TextA = 0 Then
        RayObjY(Index).Text = VB6.Format(TextA, "0.000000")
      ElseIf Math.Abs(TextA) >= 100000 Or Math.Abs(TextA) < 0.00001 Then
        RayObjY(Index).Text = VB6.Format(TextA, "0.000000E+00")
      Else
        RayObjY(Index).Text = VB6.Format(TextA, "#####0.000000")
      End If
      RayObjY(Index).Text = VB6.Format(RayObjY(Index).Text, "@@@@@@@@@@@@@@@@")
      KeyAscii = 0

    Else
      ' Same character handling as the parameter box, width 16.
      InpFloat(RayObjY(Index), 16, C1A, 1)
      KeyAscii = 0
    End If
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
      RayObjY(Index).SelectAll()
    End If
  End Sub

  Private Sub RayObjY_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles RayObjY.KeyUp
    Dim Index As Short = RayObjY.GetIndex(sender)
    If e.KeyCode = Keys.Escape Then
      ' Escape restores the value the box held when it received focus.
      RayObjY(Index).Text = RayObjY(Index).Tag
      RayObjY(Index).SelectAll()
    End If
  End Sub

  Private Sub RayObjY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayObjY.Leave
    Dim Index As Short = RayObjY.GetIndex(eventSender)
    Dim TextA As Double
    TempText = ""
    ' Val stops at the first character that is not part of a number, so text with no leading
    ' number becomes 0 and is shown as 0.000000.
    TextA = Val(RayObjY(Index).Text)
    If TextA = 0 Then
      RayObjY(Index).Text = VB6.Format(TextA, "0.000000")
    ElseIf Math.Abs(TextA) >= 100000 Or Math.Abs(TextA) < 0.00001 Then
      RayObjY(Index).Text = VB6.Format(TextA, "0.000000E+00")
    Else
      RayObjY(Index).Text = VB6.Format(TextA, "#####0.000000")
    End If
    RayObjY(Index).Text = VB6.Format(RayObjY(Index).Text, "@@@@@@@@@@@@@@@@")

  End Sub

  Private Sub Parm1Box_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Parm1Box.TextChanged

  End Sub

  Private Sub RayEval2G_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
  End Sub
End Class
