' Builds a four-panel report of a lens and checks the settings for, then runs, its image-quality
' evaluations. GraphReport_Paint sizes each panel from the client area and draws the lens section,
' the aberration charts and two right-hand panels chosen by GraphReportFlag. For modes 2 and 3 it
' calls ExeMMTF, which reads the evaluation kind from EvalInterFace, validates wavelength,
' frequency, weight, patch, P-V OPD and field-angle settings, and then hands off to EvalMultiMTF
' or EvalSingle. GMTFplot runs only when ExeMMTF leaves its error flag at 0. LensDefalt resets
' zoom and pan and redraws the lens. AbeScale_Click opens the drawing-option window on top of this
' disabled form.
Option Strict Off
Option Explicit On

Imports System.math
Partial Friend Class GraphReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates settings for the evaluation kind held in EvalInterFace and then starts the
    ''' calculation. iErrFlag starts at 0, and many failing checks set it to 1. Every rejection
    ''' shows a message box, puts the buffered kind back into RayInterFace and restores the default
    ''' cursor before leaving.
    ''' </summary>
    Private Sub ExeMMTF(ByRef iErrFlag As Short)
        '
        '********************************************
        '** 多波長のデータセット番号を受け入れる
        '********************************************
        '
        Dim iEvalInterface_Buff As Short
        '
        Dim i, n, nfrq, WaveBase, WaveLimit As Short
        ' CyclesBase receives the cutoff frequency 2·ImgNA divided by the chosen wavelength scaled
        ' by 0.001. It is the upper bound that MTFfrqMax is checked against.
        Dim CyclesBase, UsingMaxFrq, LongWave, X, PatchSize As Double
        Dim ErrorMes As String
        '
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        iErrFlag = 0  ' エラーフラグを0(OK)にする
        '
        iEvalInterface_Buff = EvalInterFace
        ' SPDwaveNbr is refreshed from mmSPDwaveNbr on every run, so edits made since the last
        ' call take effect.
        SPDwaveNbr = mmSPDwaveNbr     ' ここで一度再コピーしておく。
        ' A negative number is folded to 0. Later, 0 selects every wavelength (iwStart=1,
        ' iwEnd=Nwave) instead of a single one.
        If (mmSPDwaveNbr < 0) Then SPDwaveNbr = 0  ' 波長数０なら単色波長を示す
        '
        '-------------------------------------------------------------
        '   Mmf/Mtf計算に必用な 共通値、（分解数、等）をセットする
        '-------------------------------------------------------------
        If mmNPupilDev < 0 Then
            '
            If FftDirectFlag = 0 Then
                ' A negative mmNPupilDev means "use defaults". FftDirectFlag picks 32 or 64 pupil
                ' divisions, and in both cases the FFT grid is twice that size.
                NpupilDev = 32
                NfftGrid = 64

            Else
                NpupilDev = 64
                NfftGrid = 128
            End If
        Else
            '
            NpupilDev = mmNPupilDev   ' 瞳面の分割数
            ' Values from mm-fields are copied as given. Kinds 51, 6 and 61 recompute NfftGrid as
            ' NpupilDev*2 further down.
            NfftGrid = mmNfftGrid
        End If
        '
        PVopdLim = mmPVopdLim
        ' DefocusZ is cleared to 0 again before the evaluation is dispatched, so this copy does
        ' not reach the calculation.
        DefocusZ = mmDefocusZ
        '
        '-----------------------------------------------
        '  計算種別ごとの有効な波長番号の範囲
        '-----------------------------------------------
        Select Case iEvalInterface_Buff
            ' Kind 2 accepts 0..Nwave, and kind 3 requires one real wavelength (1..Nwave). Kinds 4
            ' to 7 accept only 0 (all) or 1. Any other kind leaves both bounds at 0, so only 0
            ' passes.
            Case 2
                WaveBase = 0
                WaveLimit = Nwave
            Case 3
                WaveBase = 1
                WaveLimit = Nwave
            Case 4
                WaveBase = 0
                WaveLimit = 1
            Case 5
                WaveBase = 0
                WaveLimit = 1
            Case 51
                WaveBase = 0
                WaveLimit = 1
            Case 6
                WaveBase = 0
                WaveLimit = 1
            Case 61
                WaveBase = 0
                WaveLimit = 1
            Case 7
                WaveBase = 0
                WaveLimit = 1
        End Select
        '
        If (SPDwaveNbr < WaveBase Or SPDwaveNbr > WaveLimit) Then
            ' An out-of-range wavelength number ends the routine through the outer Else, so
            ' nothing below runs and neither evaluation is called.
            If (Language = "ENG") Then
                ErrorMes = "Invalid Wavelength Number"
            Else
                ErrorMes = "波長指定が不適切です"
            End If
            MsgBox(ErrorMes, MsgBoxStyle.OkOnly, AppName)
            '                                               ' 処理種別のカウンタを戻す
            RayInterFace = iEvalInterface_Buff
            Cursor.Current = Cursors.Default
            iErrFlag = 1    ' エラーフラグを1(ERROR)にする
        Else
            ' Only kinds 4, 6, 61 and 7 go through the frequency checks. Kinds 2, 3, 5 and 51
            ' never read MTFfrqMax or MTFfrqInterval here.
            If iEvalInterface_Buff = 4 Or iEvalInterface_Buff = 6 Or iEvalInterface_Buff = 61 Or iEvalInterface_Buff = 7 Then
                '------------------------------------------
                '  遮断周波数を求めて、周波数の指定を検査する
                '------------------------------------------
                UsingMaxFrq = ImgNA               ' 像側 NA
                ' With all wavelengths selected, the cutoff comes from the longest positively
                ' weighted wavelength, because that one gives the smallest 2NA/λ.
                If SPDwaveNbr = 0 Then            ' 全部の波長の場合
                    iwStart = 1
                    iwEnd = Nwave

                    CyclesBase = 0
                    '------------------------------------------------------------------
                    nfrq = 1                ' 最長波長の番号
                    ' The search starts from wavelength 1 whatever its weight. A later wavelength
                    ' with positive weight replaces it if it is longer or the current one has no
                    ' weight, and nfrq keeps its index for the error text.
                    LongWave = WaveLen(nfrq)
                    For i = 1 To Nwave
                        If WaveWgt(i) > 0 Then          ' 有効な波長
                            ' Example: weights (0,1,1) and lengths (0.7,0.5,0.6). At i=2 the
                            ' current entry has weight 0, so nfrq=2 and LongWave=0.5. At i=3, 0.6
                            ' is longer, so nfrq=3. If no weight is positive, nfrq stays 1.
                            If LongWave < WaveLen(i) Or WaveWgt(nfrq) <= 0 Then
                                nfrq = i
                                LongWave = WaveLen(i)             ' 遮断周波数を計算する 最長波長を用いる。
                            End If
                        End If
                    Next i
                    ' Example: ImgNA=0.1 and LongWave=0.5 give 2*0.1/0.0005 = 400.
                    CyclesBase = 2 * UsingMaxFrq / (LongWave * 0.001)
                    '
                Else
                    ' For kinds 4 to 7 the wavelength limit is 1, so a nonzero SPDwaveNbr is
                    ' always 1 here and wavelength 1 is the selected one.
                    nfrq = 1
                    CyclesBase = 2 * UsingMaxFrq / (WaveLen(1) * 0.001)  ' 先頭波長
                End If
                '--------------------------------------------------------------
                '   Max frequency
                '--------------------------------------------------------------
                MTFfrqMax = MTFfrqMax           ' 上限周波数
                '
                If MTFfrqMax < 0 Then ' 負値を拒絶する。
                    ' A negative maximum frequency is refused. A value of 0 is allowed and means
                    ' "choose automatically" below.
                    If (Language = "ENG") Then
                        ErrorMes = "Invalid 'Max Frequency'"
                    Else
                        ErrorMes = "最大周波数に負値が指定されています。"
                    End If
                    MsgBox(ErrorMes, MsgBoxStyle.OkOnly, AppName)
                    '                                           ' 処理種別のカウンタを戻す
                    RayInterFace = iEvalInterface_Buff
                    Cursor.Current = Cursors.Default
                    iErrFlag = 1    ' エラーフラグを1(ERROR)にする
                    Exit Sub
                End If
                '
                If MTFfrqMax > CyclesBase Then  ' 最長波長のカットオフ周波数を超える場合
                    ' The message shows which wavelength index set the cutoff (nfrq) and the
                    ' cutoff to two decimals.
                    If (Language = "ENG") Then
                        ErrorMes = "'Max Frequency' exceeds 'Cutoff Frequency'(2NA/wv" & nfrq & "=" & CyclesBase.ToString("F2") & ")."
                    Else
                        ErrorMes = "最大周波数が遮断周波数(2NA/wv" & nfrq & "=" & CyclesBase.ToString("F2") & ")を超えます。"
                    End If
                    MsgBox(ErrorMes, MsgBoxStyle.OkOnly, AppName)
                    '                                               ' 処理種別のカウンタを戻す
                    RayInterFace = iEvalInterface_Buff
                    Cursor.Current = Cursors.Default
                    iErrFlag = 1    ' エラーフラグを1(ERROR)にする
                    Exit Sub
                End If
                '
                If MTFfrqMax = 0 Then
                    ' The automatic maximum is capped at 100. Below that it is the cutoff minus
                    ' 0.5, rounded by F0 formatting and parsed back with Val. Example: 85.7 → 85.2
                    ' → 85, which keeps it at or under the cutoff.
                    If CyclesBase > 100 Then
                        MTFfrqMax = 100
                    Else
                        MTFfrqMax = Val((CyclesBase - 0.5).ToString("F0"))
                    End If
                End If
                '--------------------------------------------------------------
                '   Frequency Interval Step
                '--------------------------------------------------------------
                MTFfrqInterval = MTFfrqInterval        ' 周波数間隔
                ' A negative interval is refused. An interval of 0 means ten equal steps.
                If MTFfrqInterval < 0 Then ' 負値を拒絶する。
                    If (Language = "ENG") Then
                        ErrorMes = "Frequency Interval must be >0 ."
                    Else
                        ErrorMes = "周波数ステップ間隔に負値が指定されています。"
                    End If
                    MsgBox(ErrorMes, MsgBoxStyle.OkOnly, AppName)
                    '                                           ' 処理種別のカウンタを戻す
                    RayInterFace = iEvalInterface_Buff
                    Cursor.Current = Cursors.Default
                    iErrFlag = 1    ' エラーフラグを1(ERROR)にする
                    Exit Sub
                End If
                '
                If MTFfrqInterval = 0 Then
                    ' Example: with MTFfrqMax=400, the interval becomes 40 and there are 10 plot
                    ' points.
                    n = 10                             ' MTF の周波数プロット数
                    MTFfrqInterval = MTFfrqMax / 10
                Else
                    ' The 0.05 absorbs floating error before the Double is rounded into the Short
                    ' n. The result is capped at 21 so that the next test catches any excess.
                    ' Example: max 100 with interval 5 gives 20.05, so n=20. With interval 4 it
                    ' gives 25.05, so n=21 and the run is rejected.
                    n = Min(MTFfrqMax / MTFfrqInterval + 0.05, 21)
                End If
                '
                If n > 20 Then             ' 周波数ステップ数の上限 20
                    If (Language = "ENG") Then
                        ErrorMes = "Arrange the 'Max Frequency' or 'Frequency Interval'"
                        ErrorMes = ErrorMes & "not to make the number of frequency steps larger than 20."
                    Else
                        ErrorMes = "周波数間隔ステップ数が20以下になるように、"
                        ErrorMes = ErrorMes & "最大周波数または周波数間隔を調整してください。"
                    End If
                    MsgBox(ErrorMes, MsgBoxStyle.OkOnly, AppName)
                    '                                               ' 処理種別のカウンタを戻す
                    RayInterFace = iEvalInterface_Buff
                    Cursor.Current = Cursors.Default
                    iErrFlag = 1    ' エラーフラグを1(ERROR)にする
                    Exit Sub
                End If
                ' MTFstepNbr carries the accepted step count, at most 20, to the evaluation
                ' routines.
                MTFstepNbr = n
            End If
            '--------------------------------------------------------------
            '   波長荷重などの検査
            '--------------------------------------------------------------
            If iEvalInterface_Buff = 4 Then
                ' The zero-weight test applies only when one wavelength is named; with
                ' SPDwaveNbr=0 it is skipped.
                If SPDwaveNbr > 0 And WaveWgt(SPDwaveNbr) = 0 Then
                    If (Language = "ENG") Then
                        ErrorMes = "Zero weight specified for indicated wavelengths."
                        ErrorMes = ErrorMes & vbCrLf & "(Weight is reset in the window of [Edit][Evaluation Condition] menu.)"
                    Else
                        ErrorMes = "指定波長の荷重がゼロに指定されています。"
                        ErrorMes = ErrorMes & vbCrLf & "(波長荷重は[編集][計算条件の指定]メニューを選ぶと再指定できます。)"
                    End If
                    MsgBox(ErrorMes, MsgBoxStyle.OkOnly, AppName)
                    '
                    '                                               ' 処理種別のカウンタを戻す
                    RayInterFace = iEvalInterface_Buff
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                '
            ElseIf iEvalInterface_Buff = 5 Or iEvalInterface_Buff = 51 Then
                If SPDwaveNbr > 0 And WaveWgt(SPDwaveNbr) = 0 Then
                    If (Language = "ENG") Then
                        ErrorMes = "Zero weight specified for indicated wavelengths."
                        ErrorMes = ErrorMes & vbCrLf & "(Weight is reset in the window of [Edit][Evaluation Condition] menu.)"
                    Else
                        ErrorMes = "指定波長の荷重がゼロに指定されています。"
                        ErrorMes = ErrorMes & vbCrLf & "(波長荷重は[編集][計算条件の指定]メニューを選ぶと再指定できます。)"
                    End If
                    MsgBox(ErrorMes, MsgBoxStyle.OkOnly, AppName)
                    '                                               ' 処理種別のカウンタを戻す
                    RayInterFace = iEvalInterface_Buff
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                '
                IntensityPatch = IntensityPatch               ' Ray Intense用の表示パッチ幅
                ' Only a negative patch size is refused here. Kind 5 replaces 0 with a default
                ' further down.
                If (IntensityPatch < 0) Then                 ' Ray Intensity用の表示パッチサイズ
                    If (Language = "ENG") Then
                        MsgBox("'Image Patch Size' must be > 0.0 .")
                    Else
                        MsgBox("点像分布表示サイズには正値が必要です。")
                    End If
                    '                                           ' 処理種別のカウンタを戻す
                    RayInterFace = iEvalInterface_Buff
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                '
            ElseIf iEvalInterface_Buff = 6 Or iEvalInterface_Buff = 61 Then
                If (SPDwaveNbr > 0 And WaveWgt(SPDwaveNbr) = 0) Then
                    If (Language = "ENG") Then
                        ErrorMes = "Zero weight specified for indicated wavelengths."
                        ErrorMes = ErrorMes & vbCrLf & "(Weight is reset in the window of [Edit][Evaluation Condition] menu.)"
                    Else
                        ErrorMes = "指定波長の荷重がゼロに指定されています。"
                        ErrorMes = ErrorMes & vbCrLf & "(波長荷重は[編集][計算条件の指定]メニューを選ぶと再指定できます。)"
                    End If
                    MsgBox(ErrorMes, MsgBoxStyle.OkOnly, AppName)
                    RayInterFace = iEvalInterface_Buff    ' 処理種別のカウンタを戻す
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                ' PVopdLim is re-read from mmPVopdLim. For kinds 6 and 61 it must be strictly
                ' positive.
                PVopdLim = mmPVopdLim                ' P-V OPDの限界値
                If (PVopdLim <= 0) Then                  ' 上限で零以下なら
                    If (Language = "ENG") Then
                        MsgBox("'P-V OPD' must be >0.0 .")
                    Else
                        MsgBox("上限P-V OPDには正値が必要です。")
                    End If
                    '                                           ' 処理種別のカウンタを戻す
                    RayInterFace = iEvalInterface_Buff
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                '
            ElseIf iEvalInterface_Buff = 7 Then
                If (SPDwaveNbr > 0 And WaveWgt(SPDwaveNbr) = 0) Then
                    If (Language = "ENG") Then
                        ErrorMes = "Zero weight specified for indicated wavelengths."
                        ErrorMes = ErrorMes & vbCrLf & "(Weight is reset in the window of [Edit][Evaluation Condition] menu.)"
                    Else
                        ErrorMes = "指定波長の荷重がゼロに指定されています。"
                        ErrorMes = ErrorMes & vbCrLf & "(波長荷重は[編集][計算条件の指定]メニューを選ぶと再指定できます。)"
                    End If
                    MsgBox(ErrorMes, MsgBoxStyle.OkOnly, AppName)
                    '                                               ' 処理種別のカウンタを戻す
                    RayInterFace = iEvalInterface_Buff
                    Cursor.Current = Cursors.Default
                    iErrFlag = 1    ' エラーフラグを1(ERROR)にする
                    Exit Sub
                End If
                '
                PVopdLim = mmPVopdLim               ' P-V OPDの限界値
                ' For kind 7 the same limit is presented to the user as the P-V OPD switchover
                ' value, and again it must be positive.
                If (PVopdLim <= 0) Then
                    If (Language = "ENG") Then
                        MsgBox("'P-V OPD for D/G switchover' must be >0.0 .")
                    Else
                        MsgBox("D/G切替P-V OPDには正値が必要です。")
                    End If
                    '                                               ' 処理種別のカウンタを戻す
                    RayInterFace = iEvalInterface_Buff
                    Cursor.Current = Cursors.Default
                    iErrFlag = 1    ' エラーフラグを1(ERROR)にする
                    Exit Sub
                End If
                '
            End If
            '
            If iEvalInterface_Buff = 7 Then
                MTFObj(1) = MTFObj(1)           ' Edit of mmtf
                MTFObj(2) = MTFObj(2)           ' Edit of mmtf
                MTFObj(3) = MTFObj(3)           ' Edit of mmtf
                MTFObj(4) = MTFObj(4)           ' Edit of mmtf
                MTFObj(5) = MTFObj(5)           ' Edit of mmtf
            End If
            '------------------------------------------------------------------------------------------------------------------------------------
            ' For MMTF  / MTF
            '------------------------------------------------------------------------------------------------------------------------------------
            If iEvalInterface_Buff = 7 Then
                ' Each of the five field values in MTFObj becomes the meridional object coordinate
                ' in turn, and the x and z coordinates are held at 0.
                For i = 1 To 5                      ' MTFObj(5) を取り込み
                    RayObjYV = MTFObj(i)
                    RayObjXV = 0                            ' オフアクシス収差以外は x=0で処理を行なう
                    RayObjZV = 0                            ' オフアクシス収差以外は x=0で処理を行なう
                    '--------------------------------------------------------------------------------------------
                    ' 無限遠物体の場合は画角から物体高さの比率を求める
                    '--------------------------------------------------------------------------------------------
                    If (RayAiming = 1 And Abs(Th(0)) >= 100000000.0) Then
                        ' This branch runs only for an infinitely distant object, that is,
                        ' RayAiming=1 and |Th(0)| at least 1e8. There the field value is a
                        ' fraction of FANG, and the product is an angle in degrees that must stay
                        ' under 90.
                        X = FANG * RayObjYV
                        If Abs(X) >= 90 Then
                            If (Language = "ENG") Then
                                MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, AppName)
                            Else
                                MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, AppName)
                            End If
                            '                                           ' 処理種別のカウンタを戻す
                            RayInterFace = iEvalInterface_Buff
                            Cursor.Current = Cursors.Default
                            iErrFlag = 1    ' エラーフラグを1(ERROR)にする
                            Exit Sub
                        End If
                        ' The angle fraction is turned into a height ratio tan(θ)/tan(FANG).
                        ' Example: FANG=20 and a fraction of 0.5 give θ=10°, and tan10°/tan20° ≈
                        ' 0.1763/0.3640 ≈ 0.4845. TempObjHtRate is rewritten on each pass, so
                        ' after the loop it holds the value for MTFObj(5).
                        X = (Tan(X * 3.14159265358979 / 180) / Tan(FANG * 3.14159265358979 / 180))
                        '
                        '-----------------------------------------------------
                        '   set TempObjHtRate
                        '-----------------------------------------------------
                        TempObjHtRate = X
                    End If
                Next i
            Else
                ' For Single field
                RayObjYV = RayObjYV
                ' A single-field run keeps the RayObjYV already set and, like the batch, evaluates
                ' with x=0 and z=0.
                RayObjXV = 0
                RayObjZV = 0
                If (RayAiming = 1 And Abs(Th(0)) >= 100000000.0) Then
                    X = FANG * RayObjYV
                    If Abs(X) >= 90 Then
                        If (Language = "ENG") Then
                            MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, AppName)
                        Else
                            MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, AppName)
                        End If
                        RayInterFace = iEvalInterface_Buff
                        Cursor.Current = Cursors.Default
                        iErrFlag = 1    ' エラーフラグを1(ERROR)にする
                        Exit Sub
                    End If
                    ' Same angle-to-height-ratio conversion as in the batch loop, applied once to
                    ' the current field.
                    X = (Tan(X * 3.14159265358979 / 180) / Tan(FANG * 3.14159265358979 / 180))
                    TempObjHtRate = X
                End If
            End If
            '------------------------------------------------------------------------------------------
            ' デフォーカス解除 Optimization等の作業に影響を及ぼすので、必要時だけ次のオペレーションで
            ' 付加的にかけること
            '------------------------------------------------------------------------------------------
            DefocusZ = 0    ' reset
            '-----------------------------------------------------
            ' 計算種別ごとの条件設定
            '-----------------------------------------------------
            If iEvalInterface_Buff = 2 Then
                '
            ElseIf iEvalInterface_Buff = 3 Then
                '
            ElseIf iEvalInterface_Buff = 4 Or (iEvalInterface_Buff = 7 And iCheckOPD = 1) Then
                ' NpupilSPD is left as already set for kind 4, and for kind 7 when iCheckOPD is 1.
                NpupilSPD = NpupilSPD
                '-----------------------------------------------
                ' Image Patch Size
                '-----------------------------------------------
            ElseIf iEvalInterface_Buff = 5 Then
                ' For kind 5, PatchSize must not be negative, and 0 is replaced by a default built
                ' from wavelength 1 and ImgNA.
                PatchSize = IntensityPatch
                If PatchSize < 0 Then                      ' Ray Intense用の表示パッチ幅
                    '
                    If (Language = "ENG") Then
                        MsgBox("Patch Size must be >0 .", MsgBoxStyle.OkOnly, AppName)
                    Else
                        MsgBox("パッチサイズは正値でなければなりません", MsgBoxStyle.OkOnly, AppName)
                    End If
                    '                                           ' 処理種別のカウンタを戻す
                    RayInterFace = iEvalInterface_Buff
                    Cursor.Current = Cursors.Default
                    iErrFlag = 1    ' エラーフラグを1(ERROR)にする
                    Exit Sub
                End If
                '
                If PatchSize = 0 Then    ' パッチサイズ　データが無い場合
                    ' Example: WaveLen(1)=0.5 and ImgNA=0.1 give 0.5*0.0005/0.1*32 = 0.08.
                    PatchSize = 0.5 * WaveLen(1) * 0.001 / ImgNA * 32
                    '
                End If
                '
                IntensityPatch = PatchSize                ' uses for draw patch box
                ' IntensityPatch stores the full width used to draw the box. PatchHalfInt stores
                ' half of it, which bounds the integration region.
                PatchHalfInt = PatchSize * 0.5                  ' uses for integral region
                '
                '-----------------------------------------------
                ' set FFT Matrix Size
                '-----------------------------------------------
            ElseIf iEvalInterface_Buff = 51 Then
                ' Kind 51 ties the FFT grid to twice the pupil divisions, replacing whatever was
                ' copied earlier.
                NfftGrid = NpupilDev * 2
                '
            ElseIf iEvalInterface_Buff = 6 Or iEvalInterface_Buff = 61 Or (RayInterFace = 7 And iCheckOPD = 2) Then
                ' A pupil division count of 0 falls back to 32, or to 64 for the direct-trace
                ' mode. The grid is then doubled and a nonpositive P-V limit falls back to
                ' PVopdLimDefault.
                If FftDirectFlag = 0 Then
                    NpupilDev = NpupilDev
                    If NpupilDev = 0 Then NpupilDev = 32
                ElseIf FftDirectFlag = 1 Then
                    NpupilDev = NpupilDev
                    If NpupilDev = 0 Then NpupilDev = 64
                End If
                '
                ' Common Routine
                '
                NfftGrid = NpupilDev * 2
                '
                PVopdLim = PVopdLim              ' P-V OPDの限界値
                If PVopdLim <= 0 Then PVopdLim = PVopdLimDefault
                ' IntensityPatch is cleared for these kinds, so a patch size left from a kind 5
                ' run does not carry over.
                IntensityPatch = 0     ' for Mmtf
            End If
            '
            '-----------------------------------------------------
            ' 計算 実行 ＭＭＴＦのバッチ処理を行なう
            '-----------------------------------------------------
            If EvalInterFace = 7 Then
                ' Kind 7 runs the five-field batch, and every other kind that passed the checks
                ' runs the single evaluation.
                Call EvalMultiMTF()
            Else
                Call EvalSingle()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The whole report is rebuilt on each Paint. A 30-pixel top margin and a 60-pixel bottom text
    ''' band are reserved, and the rest is split into halves. Example: an 800x600 client area gives
    ''' panels 400 wide, with DrawP 270 high starting at y=30.
    ''' </summary>
    Private Sub GraphReport_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim iErrFlag As Short
        Dim OldHeight As Single
        '+++++++++++++++++++++++++++++++++++++++++++++++++
        '
        OldHeight = (Me.ClientRectangle.Height - 30 - 60) / 2
        '
        If Language = "ENG" Then
            Text = "Graphic Report"
        Else
            Text = "一覧グラフ"
        End If
        '
        LenStaSurf = 1                          ' 開始面
        ' Surfaces 1 through Msurf-1 are drawn, so the final surface is not included.
        LenEndSurf = Msurf - 1                ' 終了面
        '
        If (Abs(Th(0) + Th(1)) < 0.00001 And LenStaSurf = 1 _
            And Abs(Rn(1, 1) - 1) < 0.00001) Then
            ' This applies when Th(0)+Th(1) is near zero and Rn(1,1) is near 1, both within 1e-5.
            LenStaSurf = 2                        ' ミラー面では光源の面表示は省略する
        End If
        '---------------------------------------------
        '   第1の区画　レンズ断面図
        '---------------------------------------------
        DrawP.Top = 30                                ' 第1の区画のスタート位置
        DrawP.Left = 0
        DrawP.Width = Me.ClientRectangle.Width * 0.5
        DrawP.Height = (Me.ClientRectangle.Height - 60) * 0.5
        '
        LensDrawnFlag = 0      ' FirstDraw
        ' LensDrawnFlag 0 marks the coming draw as the first one for this report.
        AddSingleRay.Visible = False

        '-------------------------------------------------------------------
        '   Draw Ray Trace Diagram
        '-------------------------------------------------------------------
        Call DrawBase()          ' 製図領域等の基本データの設定
        ' The drawing setup is done here and then again inside LensDefalt, which also resets the
        ' scale before redrawing.
        Call DrawBaseQ()         ' 計算用データの設定
        Call DrawLensData()      ' レンズデータの画面表示
        Call LensDefalt()
        '
        If LenRayPlot = 1 Then
            ' With RayAiming=1, DrawRays is always used. Otherwise AplanaticAiming chooses between
            ' the ordinary and the aplanatic ray drawing.
            If RayAiming = 1 Then
                Call DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
        '------------------------------------------------------------------------------
        '   Chart 領域の大きさの設定
        '------------------------------------------------------------------------------
        DrawR.Top = DrawP.Height                     ' チャートのスタート y
        DrawR.Left = 0                               ' x座標位置
        DrawR.Width = Me.ClientRectangle.Width * 0.5             ' チャートの幅
        DrawR.Height = (Me.ClientRectangle.Height - 60) * 0.5         ' チャートの深さ
        '
        Call SchemePlotLAYbase()
        ' Each of the four chart types is drawn into DrawR as a base call followed by its data
        ' call.
        Call SchemePlotLAYdata()
        Call SchemePlotASTbase()
        Call SchemePlotASTdata()
        Call SchemePlotDISTbase()
        Call SchemePlotDISTdata()
        Call SchemePlotCOLbase()
        Call SchemePlotCOLdata()
        '
        '------------------------------------------------------------------------------
        '   DrawU
        '------------------------------------------------------------------------------
        DrawU.Height = DrawP.Height
        DrawU.Top = 30
        DrawU.Left = Me.ClientRectangle.Width * 0.5
        DrawU.Width = Me.ClientRectangle.Width * 0.5
        '
        If GraphReportFlag = 1 Or GraphReportFlag = 3 Then
            '--------------------------------------------------------------------------
            '   0= 成功　、　0以外は未定義エラー
            If iErrFlag <> 0 Then GoTo Error_Quit
            ' Modes 1 and 3 fill DrawU with the meridional pair and then the sagittal pair of
            ' plots.
            Call PlotDYbase()                                           '   メリディオナル面
            Call PlotDYdata()

            Call PlotDXbase()                                           '   サジタル面
            Call PlotDXdata()
            '
        ElseIf GraphReportFlag = 2 Then
            If iErrFlag <> 0 Then GoTo Error_Quit
            ' Mode 2 puts the multi-wavelength SPD plot in DrawU. In mode 1 the same kind of plot
            ' goes to DrawT instead.
            Call MultiSPDbase_DrawU()
            Call MultiSPDdata_DrawU()
            '
        End If
        '
        '--------------------------------------------------------------------------
        '   DrawT
        '--------------------------------------------------------------------------
        DrawT.Top = DrawR.Top                        ' Display position is same as DrawR
        ' DrawT shares DrawR's top and height, so the two lower panels line up side by side.
        DrawT.Height = DrawR.Height                  ' Display height is same as DrawR
        DrawT.Left = Me.ClientRectangle.Width * 0.5              ' x座標位置
        DrawT.Width = Me.ClientRectangle.Width * 0.5
        '
        If GraphReportFlag = 1 Then
            If iErrFlag <> 0 Then GoTo Error_Quit
            Call MultiSPDbase_DrawT()
            Call MultiSPDdata_DrawT()
        ElseIf GraphReportFlag = 2 Or GraphReportFlag = 3 Then
            '
            '------------------------------------------------------------------
            '   Multiwaveの同心円グラフ
            '------------------------------------------------------------------
            FftDirectFlag = 0
            ' GRMMTF picks the calculation mode. A nonzero value selects FftDirectFlag=1, which
            ' makes ExeMMTF default to 64 pupil divisions and a 128 grid.
            If GRMMTF <> 0 Then FftDirectFlag = 1     ' 直接光線追跡
            ' PaintOrResize is set to "Paint" before the evaluation runs.
            PaintOrResize = "Paint"
            '--------------------------------------------
            '   計算ルーチンの読み込み
            '--------------------------------------------
            ExeMMTF(iErrFlag)
            '
            If iErrFlag = 0 Then Call GMTFplot()          ' ｇｍｔｆ同心円グラフのプロット
            '
        End If
        '------------------------------------------------------------------------------
        '   底面の説明枠
        '------------------------------------------------------------------------------
        ParaxText.Top = Me.ClientRectangle.Height - 60        ' txtParaxial
        ParaxText.Height = 60
        ParaxText.Left = 0
        ParaxText.Width = Me.ClientRectangle.Width * 0.5
        ParaxText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        ParaxText.ReadOnly = False
        ' The stored paraxial text is shown in the box and then read back into ParaText, so both
        ' hold the same string.
        ParaxText.Text = ParaText
        ParaText = ParaxText.Text

        FreeText.Top = Me.ClientRectangle.Height - 40         ' txtFreeComments
        FreeText.Height = 40
        FreeText.Left = Me.ClientRectangle.Width * 0.5
        FreeText.Width = Me.ClientRectangle.Width * 0.5
        FreeText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        ' UserText makes the same round trip through the comment box.
        FreeText.Text = UserText
        UserText = FreeText.Text

        '---------------------------------------
        DrawP.Visible = True                      ' Draw for ray trace
        DrawR.Visible = True
        DrawQ.Visible = False
        ParaxText.Visible = True
        DrawU.Visible = True
        DrawT.Visible = True
        FreeText.Visible = True
        ' Focus goes to the free-comment box, so the user can type straight away.
        FreeText.Focus()
        TopMost = False
        ' Both exits, normal and error, disable MIVIRO and LensDrawG and restore the cursor.
        MIVIRO.Enabled = False
        LensDrawG.Enabled = False
        Cursor.Current = Cursors.Default                    ' Defaultに戻す
        Exit Sub
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '       計算の途中でエラーが起こった場合
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
Error_Quit:
        ' The error path shows the current iErrFlag value in its message after the same cleanup as
        ' the normal exit.
        TopMost = False
        MIVIRO.Enabled = False
        LensDrawG.Enabled = False
        Cursor.Current = Cursors.Default                    ' Defaultに戻す
        If Language = "ENG" Then
            MsgBox("Unexpected Error.--GraphReport_Resize--" & iErrFlag, MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました--GraphReport_Resize--" & iErrFlag, MsgBoxStyle.OkOnly, AppName)
        End If
    End Sub

    ''' <summary>
    ''' Resize does no work itself. Panel sizes are recomputed from the client area on the next
    ''' Paint.
    ''' </summary>
    Private Sub GraphReport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub
    '-------------------------------------------------
    '   透視図 Lens Data for Surface - xxx & Common Objects
    Private Sub LensDefalt()

        ' If the entrance pupil lies at the object surface (Th(0)+EntPupil within 1e-6 of 0), a
        ' message is shown, SCY1 is set to 0 and nothing is redrawn.
        If (Abs(Th(0) + EntPupil) <= 0.000001) Then
            Dim LCummsg As String
            '
            If (Language = "ENG") Then
                LCummsg = "Invalid STOP position."
                LCummsg = LCummsg & vbCrLf & "'Entrance pupil' and 'Object surface' have same position."
            Else
                LCummsg = "絞り面の指定が不適切です"
                LCummsg = LCummsg & vbCrLf & "入射瞳が物体面に重なります"
            End If
            MsgBox(LCummsg, MsgBoxStyle.OkOnly, AppName)
            '
            SCY1 = 0
        Else
            '--------------------------
            '   Reset an original lens scale and position
            '--------------------------
            as_xzero_move = 0
            ' Pan offsets, zoom factor and LenSca go back to their original values before the lens
            ' and rays are drawn again.
            as_yzero_move = 0
            DrawScaleFactor = 1
            LenSca = LenScaOrigin
            Call DrawBase()          ' 製図領域等の基本データの設定
            Call DrawBaseQ()         ' 計算用データの設定
            Call DrawLensData()      ' レンズデータの画面表示
            If (LenRayPlot = 1) Then
                If (RayAiming = 1) Then
                    Call DrawRays()
                Else
                    If (AplanaticAiming = 0) Then
                        Call DrawRays()
                    Else
                        Call DrawRaysAplanatic()
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Trial use blocks the option window. Otherwise GraphInterface records the current report
    ''' mode, this form is disabled, and the option window opens 50 pixels in from this form's
    ''' corner and stays on top.
    ''' </summary>
    Private Sub AbeScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AbeScale.Click

        If TrialFlag = 1 Then
            If Language = "ENG" Then
                MsgBox("Not available for Trial Use.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.OkOnly, AppName)
            End If
            Exit Sub                                 ' for Trial use
        End If
        GraphInterface = GraphReportFlag
        Me.Enabled = False
        AbeDrawOption.Top = Me.Top + 50
        AbeDrawOption.Left = Me.Left + 50
        AbeDrawOption.Show()
        AbeDrawOption.TopMost = True
    End Sub
End Class
