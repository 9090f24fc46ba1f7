' Runs a global search on top of a Nelder–Mead minimizer. It first minimizes locally from the
' current variables, in scaled coordinates and optionally inside a constraint box. It then repeats
' rounds that minimize with an escape term switched on and then off again, keeping the lowest
' local FMT and growing the escape height and width geometrically each round. Results go into the
' shared arrays VariabX, BestC, VariabXL and GeC and into the GEmessage summary, and the final
' figures are drawn in OptimHyouji. The error, interrupt and normal paths each restore the buttons
' and dispose the drawing objects before leaving. The remaining handlers close the related
' windows, move focus on arrow keys and format CoefScopeBox input.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Partial Friend Class NelderMeadOptim
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
#End Region

    '##### メソッド＝＞GE_NMS() ########################################################

    '機能: NelderMeadアルゴリズムによる最適化の実行

    '***************************************************************************
    Private Sub GE_NMS()
        '***************************************************************************
        Dim NelderMeadTemp(,) As Double, VXreturn() As Double = New Double() {}
        Dim NMS_Fmt As Double, NX As Short, i As Short, j As Short, NMS_FTOL As Double
        Dim NM_Iters As Integer
        Dim IniNmsFMT As Double
        ' The Graphics, font and brush made here are disposed on each of the four exits of this
        ' procedure, so a new exit path must dispose them too.
        Dim PictRect As Graphics = OptimHyouji.CreateGraphics() '計算ループリセットのためのdeclaration　2014.5.23
        Dim Textout As String

        Dim Outfont As New Font("ＭＳ 明朝", 10, FontStyle.Regular) '2014.5.23
        Dim OutBrush As New SolidBrush(Color.Black) '2014.x

        Dim Textout0 As SizeF : Textout0 = New SizeF()
        Dim MinDX As Single, MinDY As Single '2014.5.22
        Dim EscIterCnt As Short = 0 ' LocalIterCntを初期化
        Dim LocalIterCnt As Short = 0
        Dim MesDist As String, Dist As Double, Its As Integer
        Dim StartFMT As Double, LocalFMT As Double, StartEscFMT As Double, FMinsaveFMT As Double
        Dim ImpRate As Double
        Dim RangeFlag As Boolean
        Dim loc_sol_dist As String = "" '2014.11.26
        Dim dx As Double, sq As Double '2014.11.28

        Dim msg As String '2015.2.27
        '=== 2014.12.31追加
        Dim NM_sw As Stopwatch
        Dim NM_stw As String
        NM_sw = New Stopwatch()
        NM_sw.Reset()
        ' The stopwatch runs until the normal or interrupt ending, and the elapsed seconds feed
        ' FinishMessage.
        NM_sw.Start()
        '===

        '深掘ループで必要な設定 2016.1.5---
        If LensDrawnFlag = 1 Then
            ' The lens drawing window is disabled while optimizing and re-enabled on the error
            ' path and at the normal end.
            LensDrawG.Enabled = False
        End If

        MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow) '深掘ループで必要な設定----2016.1.5

        If Language = "ENG" Then
            MessageLabel(1, "Exec  ...")
        Else
            MessageLabel(1, "実行中...")
        End If

        NMexeButton.Visible = False
        EscButton.Visible = True
        ' The run button is hidden and the escape button shown for the whole run; the buttons are
        ' swapped back on every exit.
        Esc_ON = 0

        NX = Noperand
        EscapeHVtemp = -1.0#
        Esc0FMT = getFunct0() ' Escape操作前の初期のFMT値を計算　2014.1.1
        ' Esc0FMT is the merit of the untouched starting data and is reported as the Starting FMT
        ' in the summary.
        OpeStartFMT = Esc0FMT '計算過程の比較用のFMT -- 2014.1.1

        FMinsaveFMT = OpeStartFMT '2014.6.16 追加　最小解の開始時点値を保存

        'Optimized result
        For i = 1 To Nvariab
            BestC(i) = VariabX(i)
            ' BestC and GeC start at the input point, so they hold a valid point before any
            ' simplex result exists.
            GeC(i) = VariabX(i) '摂動開始時の情報初期化に追加　2015.1.29
        Next i
        EscapeHVtemp = -1.0# '余分な下駄を履かせ計算された値をリセット----2016.1.14

        NMS_FTOL = 0.000000000001 '1.0E-12 '収束条件
        ' NX ends up as the variable count; the simplex has NX+1 vertices of NX coordinates each.
        NX = Nvariab
        ' Val gives 0 for non-numeric text, and the Double is rounded into an Integer;
        ' NM_ItMaxSave keeps the requested count.
        NM_Iters = Val(TextBox_Iters.Text)
        NM_ItMaxSave = NM_Iters '収束に要した実回数を求める必要上ここに配置="-------2015.2.24

        OpeStartFMT = getFunct0() 'Nelder Mead滑降単体処理を実行　-----開始 FMT値取得2016.8.4
        ReDim Box(NX, 2)
        ' From here on runtime errors are recorded in Err instead of thrown. Only the check after
        ' the first simplex run reads Err, and Err is not cleared before it, so errors from the
        ' box and scaling steps also land there.
        On Error Resume Next '---2016.8.31

        ' A non-empty RangeBox selects constrained mode: scaling comes from the box and each
        ' variable is divided by its XscaleNM. Results are multiplied back by XscaleNM later, so
        ' the simplex works in scaled units.
        If RangeBox <> "" Then
            getConstrainBox(Box)
            XScaling(Box)
            For i = 1 To NX
                VariabX(i) = VariabX(i) / XscaleNM(i)
            Next i
            RangeFlag = True
        Else
            XScaling(VariabX)
            RangeFlag = False
        End If
        ' This scaled evaluation replaces the earlier value and is what the result window shows as
        ' the FMT before optimization.
        OpeStartFMT = getFunct(VariabX, 0)

        ' Rows 1..NX+1 are simplex vertices and columns 1..NX their coordinates; index 0 is not
        ' used.
        ReDim NelderMeadTemp(NX + 1, NX)
        If RangeFlag = False Then
            For i = 1 To NX + 1
                For j = 1 To NX
                    NelderMeadTemp(i, j) = VariabX(j)
                    ' Vertex i is shifted by 0.1 along axis i, and vertex NX+1 is the start point
                    ' itself. For NX=2 the vertices are (x1+0.1,x2), (x1,x2+0.1) and (x1,x2).
                    If i = j Then NelderMeadTemp(i, j) += 0.1 '#1
                Next j
            Next i
        Else
            Constrain_Point(VariabX)
            For i = 1 To NX + 1
                For j = 1 To NX
                    ' Each coordinate is the mean of the current value and both box bounds. For
                    ' value 0 and bounds 0 and 6 that gives 2.
                    NelderMeadTemp(i, j) = (VariabX(j) + Box(j, 1) + Box(j, 2)) / 3
                    ' Rnd is in [0,1), so vertex i gets a jitter in [-0.05,0.05) along axis i; the
                    ' last vertex gets none.
                    If i = j Then NelderMeadTemp(i, j) += 0.1 * (Rnd() - 0.5)
                Next j
            Next i
        End If

        ' EscIterSave stays 0 if the escape loop never runs; the first run is a plain local
        ' minimization without the escape factor.
        EscIterSave = 0 'escape動作無しの場合にエラーを回避----2015.12.23
        IncludeEscFlag = 0 ' Local Solution を求める場合は、エスケープファクターは含めない
        NMsimplex(NelderMeadTemp, VXreturn, NMS_Fmt, NMS_FTOL, NM_Iters, Its, RangeFlag)

        'Local Minimumの実行後の処理---2016.8.31
        If Err.Number <> 0 Then
            ItsSave = Its
            FinishStatus = 2
            FinishMessage = Err.Description
            MessageLabel(2, Err.Description)
            NMexeButton.Visible = True
            EscButton.Visible = False
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            EscapeHVtemp = -1.0#
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            PictRect.Dispose() : Outfont.Dispose() : OutBrush.Dispose()
            Exit Sub
        Else
            For i = 1 To Nvariab
                ' VariabXL keeps the first local solution in unscaled units; every later distance
                ' is measured against it. BestC stays in scaled units.
                VariabXL(i) = VXreturn(i) * XscaleNM(i)
                BestC(i) = VXreturn(i)
                GeC(i) = VXreturn(i) * XscaleNM(i) '摂動開始時の情報初期化に追加　2015.1.29
            Next i
        End If
        ' An interrupt during the first run only re-enables Close here; control then falls to the
        ' cancel handling after this If block.
        If InterruptQuit = 1 Then ' Local Minimumの実行後の処理---2016.8.31
            CloseButton.Enabled = True  '2015.8.5
        Else

            'local minimalの後処理---2019.1.2
            '-------------------------------------------------------------
            '2015.2.27
            IniNmsFMT = getFunct(VXreturn, 0) ' Get NM_FMT 2014.11.28 -15.3.3
            NmsFMT = IniNmsFMT

            ' The first local minimum's merit becomes the baseline for improvement rates,
            ' replacing the starting value.
            FMinsaveFMT = IniNmsFMT '2016.8.1 add

            If Language = "ENG" Then
                MessageLabel(1, "Exec  ... Ini-Iter FMT" & NmsFMT.ToString("0.000E00"))
            Else
                MessageLabel(1, "実行中... Ini-Iter FMT" & NmsFMT.ToString("0.000E00"))
            End If

            EscapeHV = EscapeHsV '------ 2016.3.3 下駄値になっていない事を確認 同一のH値に戻す
            ' Height and width are reset from their saved start values, so growth from a previous
            ' run does not carry over.
            EscapeHVtemp = EscapeHV
            EscapeWV = EscapeWsV ' ------ 2016.3.3
            AddEscapeOperandsForNMS() ' Escape Itertion毎にEscape Operandを再設定する

            'Exec Summmar-' Exec Summary　へ移動 2015.3.4 ============================
            If Language = "ENG" Then
                GEmessage = vbCrLf & vbCrLf & "***** GE Processing *****" & vbCrLf ' **********
                GEmessage &= "Starting FMT (FMT of Starting data)= " & Esc0FMT.ToString("0.000E00") & vbCrLf ''2015.3.4
                GEmessage &= "Initial local solution FMT(After optimization)= " & NmsFMT.ToString("0.000E+00") & vbCrLf ''2015.3.4
                msg = "・Estart0 is FMT not including Escape Function value." & vbCrLf
                msg = msg & "・EscFMT is FMT including Escape Function value after local optimization." & vbCrLf
                msg = msg & "・LocalFMT is FMT excluding Escape Function value after local optimization." & vbCrLf & vbCrLf
                ' These column headers match the row built for each escape round further down.
                msg = msg & "   Esc#        EscH        EscW     Estart0      EscFMT    LocalFMT  ImprovRate  DistFromLocSol" '2014.11.26
            Else
                GEmessage = vbCrLf & vbCrLf & "***** GEプロセス *****" & vbCrLf ' **********==2016.6.20修正
                GEmessage &= "スタートFMT(初期データのFMT)= " & Esc0FMT.ToString("0.000E+00") & vbCrLf ''2015.3.4
                GEmessage &= "初期局所解のFMT= " & NmsFMT.ToString("0.000E+00") & vbCrLf ''2015.3.4
                msg = "・Estart0は、指定のH,Wのエスケープ関数値を含まない評価関数値" & vbCrLf
                msg = msg & "・EscFMTは、エスケープ関数値を含んで局所最適化実行後の評価関数値" & vbCrLf
                msg = msg & "・LocalFMTは、続いてエスケープ関数値を外して局所最適化後の評価関数値" & vbCrLf & vbCrLf
                msg = msg & "   Esc#        EscH        EscW     Estart0      EscFMT    LocalFMT     改善率   初期局所解との距離" '2014.11.26
            End If
            GEmessage &= msg & vbCrLf

            '############################################################
            'After Local Optimization - Add:2015.1.29 ##################
            '############################################################
            For EscIterCnt = 1 To EscIterMaxV
                EscIterSave = EscIterCnt
                ' EscapeHVtemp 0 gives StartFMT, shown as Estart0; setting it to EscapeHV gives
                ' StartEscFMT, which is not displayed.
                EscapeHVtemp = 0.0#
                StartFMT = getFunct(VXreturn, 0) ' Get NM_FMT 2014.11.28 -15.3.3

                'save求めたnelder meadを保存しておく 2016.8.1=====================
                EscapeHVtemp = EscapeHV
                StartEscFMT = getFunct(VXreturn, 0) ' Get NM_FMT 2014.11.28 -15.3.3
                '###################################

                IncludeEscFlag = 1

                '======2016.8.31
                NMsimplex(NelderMeadTemp, VXreturn, NMS_Fmt, NMS_FTOL, NM_Iters, Its, RangeFlag)

                ' A cancel ends the loop early; the interrupt handling after the loop then stores
                ' the last returned point.
                If InterruptQuit = 1 Then
                    If Language = "ENG" Then
                        MsgBox("User Cancel", , AppName)
                    Else
                        MsgBox("中止ボタンで終了しました", , AppName)
                    End If
                    CloseButton.Enabled = True
                    Exit For
                End If

                'Exec Summar
                '=====================================================================================
                EscFMT = getFunct(VXreturn, 0) '2015.2.18

                'Exec Summmar-
                '=====================================================================================

                EscapeHVtemp = 0.0#
                ' The second run of the round minimizes again without the escape factor; its merit
                ' becomes LocalFMT.
                IncludeEscFlag = 0
                '===2016.8.31
                NMsimplex(NelderMeadTemp, VXreturn, NMS_Fmt, NMS_FTOL, NM_Iters, Its, RangeFlag)

                If InterruptQuit = 1 Then
                    If Language = "ENG" Then
                        MsgBox("User Cancel", , AppName)
                    Else
                        MsgBox("中止ボタンで終了しました", , AppName)
                    End If
                    CloseButton.Enabled = True
                    Exit For
                End If

                LocalFMT = getFunct(VXreturn, 0)

                If Language = "ENG" Then
                    MessageLabel(1, "Exec  ... Current Local Val" & LocalFMT.ToString("0.000E00") & " ")
                Else
                    MessageLabel(1, "実行中... Current Local Val" & LocalFMT.ToString("0.000E00") & " ")
                End If
                'Inverse Dist from Exec Summary　へ移動 2015.3.4 ============================
                Dist = 0
                loc_sol_dist = ""
                '遠さ数値順（近さの逆数）表示とする '2014.11.26
                If GE_SolDist = 1 Or DevelopMode = 1 Then
                    If Language = "ENG" Then
                        loc_sol_dist = "     -----Details of Distance from Local Solution--------------------------------------" & vbCrLf
                    Else
                        loc_sol_dist = "     -----解距離計算内訳---------------------------------------------------------------" & vbCrLf
                    End If
                End If
                For i = 1 To Nvariab
                    dx = VXreturn(i) * XscaleNM(i)
                    ' Squared differences are taken in unscaled units, because dx is multiplied
                    ' back by XscaleNM.
                    sq = (dx - VariabXL(i)) ^ 2
                    Dist = Dist + sq
                    If GE_SolDist = 1 Or DevelopMode = 1 Then
                        If Language = "ENG" Then
                            loc_sol_dist &= "   " & "Variab Nbr" & RSet(i.ToString("0"), 3)
                            loc_sol_dist &= "     " & "Sol" & RSet(dx.ToString("0.000E+00"), 12)
                            loc_sol_dist &= " " & "Loc Sol" & RSet(VariabXL(i).ToString("0.000E+00"), 12)
                            loc_sol_dist &= "  " & "Dist^2" & RSet(sq.ToString("0.000E+00"), 12)
                            loc_sol_dist &= "     " & "Sum" & RSet(Dist.ToString("0.000E+00"), 12) & vbCrLf
                        Else
                            loc_sol_dist &= "     " & "変数番号" & RSet(i.ToString("0"), 3)
                            loc_sol_dist &= "  " & "現在解" & RSet(dx.ToString("0.000E+00"), 12)
                            loc_sol_dist &= "  " & "局所解" & RSet(VariabXL(i).ToString("0.000E+00"), 12)
                            loc_sol_dist &= "  " & "距離^2" & RSet(sq.ToString("0.000E+00"), 12)
                            loc_sol_dist &= "  " & "自乗和" & RSet(Dist.ToString("0.000E+00"), 12) & vbCrLf
                        End If
                    End If
                Next i
                ' Dist is the RMS distance from the first local solution: differences 3 and 4 with
                ' Nvariab=2 give sqrt(25/2), about 3.54.
                Dist = Sqrt(Dist / Nvariab)

                If GE_SolDist = 1 Or DevelopMode = 1 Then
                    loc_sol_dist &= "                                    "
                    loc_sol_dist &= "                                        "
                    loc_sol_dist &= "     " & "RMS" & RSet(Dist.ToString("0.000E+00"), 12) & vbCrLf
                End If
                'Exec Summmar-
                '=====================================================================================

                MesDist = RSet(EscIterCnt, 7)
                MesDist += RSet(EscapeHV.ToString("0.000E+00"), 12) + RSet(EscapeWV.ToString("0.000E+00"), 12)
                MesDist += RSet(StartFMT.ToString("0.000E+00"), 12) '12 to 11
                MesDist += RSet(EscFMT.ToString("0.000E+00"), 12) + RSet(LocalFMT.ToString("0.000E+00"), 12) ' EscFMT　追加--2014.11.29

                '########################################################
                If LocalFMT < FMinsaveFMT Then '2014.6.16 add 増分を求めてHyojiする
                    For i = 1 To Nvariab : BestC(i) = VXreturn(i) : Next i '--2016.7.19 bugfix
                    ' A better solution farther than EscapeDtTV from the first local solution ends
                    ' the search; a nearer one is recorded and the rounds continue.
                    If Dist > EscapeDtTV Then
                        ' The rate is relative to the previous best: a best of 2.0 and a LocalFMT
                        ' of 1.5 give 25.00%.
                        ImpRate = (FMinsaveFMT - LocalFMT) / FMinsaveFMT * 100 '摂動量と改善率を計算
                        FMinsaveFMT = LocalFMT
                        MesDist += RSet(ImpRate.ToString("0.00"), 10) + "%"
                        MesDist += RSet(Dist.ToString("0.000E+00"), 15)
                        GEmessage = GEmessage & MesDist & vbCrLf
                        If loc_sol_dist <> "" Then
                            GEmessage = GEmessage & loc_sol_dist & vbCrLf
                        End If

                        Exit For ' ===追加 2016.1.7
                    Else
                        ImpRate = (FMinsaveFMT - LocalFMT) / FMinsaveFMT * 100 '摂動量と改善率を計算
                        FMinsaveFMT = LocalFMT
                        MesDist += RSet(ImpRate.ToString("0.00"), 10) + "%"
                        MesDist += RSet(Dist.ToString("0.000E+00"), 15)
                        GEmessage = GEmessage & MesDist & vbCrLf
                        If loc_sol_dist <> "" Then
                            GEmessage = GEmessage & loc_sol_dist & vbCrLf
                        End If
                    End If
                Else
                    MesDist += "       --  "
                    MesDist += RSet(Dist.ToString("0.000E+00"), 15)
                    GEmessage = GEmessage & MesDist & vbCrLf
                    If loc_sol_dist <> "" Then
                        GEmessage = GEmessage & loc_sol_dist & vbCrLf
                    End If
                End If
                '########################################################

                If EscIterCnt < EscIterMaxV Then
                    ' Growth is geometric: with start height 1 and scale 2, rounds use heights 1,
                    ' 2 and 4. Nothing is scaled after the last round.
                    EscapeHV = EscapeHV * EscHscaleV
                    EscapeWV = EscapeWV * EscWscaleV
                End If
            Next EscIterCnt

            Noperand = Noperand - 1
            ' EscapeHVtemp goes back to -1 so later plain Nelder–Mead runs are not affected by the
            ' escape settings.
            EscapeHVtemp = -1.0# ' 元に戻さないとNelder Meadが使えない　2016.1.8
            Me.Controls("NMexeButton").Visible = True
            Me.Controls("EscButton").Visible = False
            ' On cancel inside the loop, VariabX takes the last returned point rather than the
            ' best one and is re-evaluated with flag 1.
            If InterruptQuit = 1 Then
                NM_sw.Stop()
                InterruptQuit = 0
                For i = 1 To Nvariab
                    VariabX(i) = VXreturn(i)
                Next i
                getFunct(VariabX, 1)
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                PictRect.Dispose() : Outfont.Dispose() : OutBrush.Dispose()
                Exit Sub
            End If

            For i = 1 To Nvariab
                ' On a normal finish the lowest point found, BestC, is installed in both arrays
                ' before the final evaluation.
                VariabX(i) = BestC(i) : VXreturn(i) = BestC(i) '最終的な最小の点をセット---2016.7.19
            Next i

            OpeEndFMT = getFunct(VXreturn, 1) '-----終了時のFMT取得

            NM_sw.Stop()

            ' Times under 100 seconds are shown in fixed notation, longer ones in exponent
            ' notation.
            If NM_sw.Elapsed.TotalSeconds < 100 Then
                NM_stw = NM_sw.Elapsed.TotalSeconds.ToString("0.000")
            Else
                NM_stw = NM_sw.Elapsed.TotalSeconds.ToString("0.00e00")
            End If
            'こっちに移動--Exec Summmar- 2015.2.24 =============================================
            ItsSave = Its
            ' FinishStatus 1 marks a normal finish, 2 an error; ItsSave keeps the last simplex
            ' iteration count.
            FinishStatus = 1 ' 0 not finish, 1 Finished Normally 2 Error
            If Language = "ENG" Then
                FinishMessage = "Exec Finished" & "　      " & "Elaped " & NM_stw & "sec"
            Else
                FinishMessage = "実行終了しました。" & " 経過時間 " & NM_stw & "秒"
            End If

            ' An open lens drawing window is closed and shown again; otherwise a new one is
            ' created and LensDrawFlag set.
            If LensDrawnFlag = 1 Then
                LensDrawG.Close()
                LensDrawG.Show()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Else
                CreateDrawLens()
                LensDrawFlag = 1

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If

            If Language = "ENG" Then
                OptimHyouji.Text = "Optimization result"
            Else
                OptimHyouji.Text = "自動補正の実行結果"
            End If

            OptimHyouji.Top = Me.Top '2014.5.23
            ' The result window is placed directly to the right of this form, aligned with its top
            ' edge.
            OptimHyouji.Left = Me.Left + Me.Width '2014.5.23
            OptimHyouji.Width = OptimHyoujiWidth '2014.5.23
            OptimHyouji.Height = OptimHyoujiHeight '2014.5.23

            OptimHyouji.Show() '2014.5.23
            PictRect.Clear(Color.White)
            If Language = "ENG" Then
                Textout = "FMT(Figure of Merit function) before optimization = "
            Else
                Textout = "自動補正実行前の評価関数値FMT = "
            End If
            Textout &= OpeStartFMT.ToString("0.00000E+00") & vbCrLf
            If Language = "ENG" Then
                Textout &= "FMT(Figure of Merit function) after optimization = "
            Else
                Textout &= "自動補正実行後の評価関数値FMT = "
            End If
            Textout &= OpeEndFMT.ToString("0.00000E+00") & vbCrLf
            ' The before and after FMT values are drawn as two lines of text on the cleared result
            ' window.
            PictRect.DrawString(Textout, Outfont, System.Drawing.Brushes.Black, MinDX, MinDY) '2014.5.23
            OptimHyouji.Hide()

            OperandOut()

            OptimHyouji.Show()
            MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow) '深掘ループで必要な設定 2016.1.25
            If LensDrawnFlag = 1 Then LensDrawG.TopMost = True
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = True '2016.2.4
            Activate() 'ELSフォームをトップに戻す 2014.10.23
            PictRect.Dispose() : Outfont.Dispose() : OutBrush.Dispose()
            Exit Sub
        End If

        'Local Minimumの実行後の処理---2016.8.31
        NM_sw.Stop()

        ' This tail runs only when the first local run was interrupted: it restores the buttons
        ' and clears InterruptQuit.
        Me.Controls("NMexeButton").Visible = True
        Me.Controls("EscButton").Visible = False
        InterruptQuit = 0

        '2014.12.15 追加　GE探索でbm_pmtrがdefaultに戻る現象の修正　2015.1.4
        For i = 1 To Nvariab
            VariabX(i) = VXreturn(i)
        Next
        EscapeHVtemp = -1.0#
        ' EscapeHVtemp is reset first, so this re-evaluation of the last returned point runs with
        ' the escape settings restored.
        getFunct(VariabX, 1) ' 最後に引数なしのVariabXの状態で計算更新している --15.5.19

        If Language = "ENG" Then
            MsgBox("User Cancel", , AppName)
        Else
            MsgBox("中止ボタンで終了しました", , AppName)
        End If
        CloseButton.Enabled = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        PictRect.Dispose() : Outfont.Dispose() : OutBrush.Dispose()
    End Sub

    '##### メソッド＝＞CloseButton_Click() ######################################################

    '#############################################################################
    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        '#############################################################################

        Me.Close() '2014.5.16
        ' Closing the dialog also closes the result and Mout windows and re-enables the main MIVIRO
        ' form.
        OptimHyouji.Close()
        Mout.Close() '2014.10.22
        MIVIRO.Enabled = True '2014.10.22

    End Sub

    '##### メソッド＝＞CloseButton_KeyDown() ###################################################

    '#############################################################################
    Private Sub CloseButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CloseButton.KeyDown

        '#############################################################################

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Up moves focus to CoefScopeBox and Left to NMexeButton; other keys keep their default
        ' handling.
        Select Case KeyCode
            Case System.Windows.Forms.Keys.Up
                CoefScopeBox.Focus()
            Case System.Windows.Forms.Keys.Left
                NMexeButton.Focus()
        End Select
    End Sub
    '##### メソッド＝＞CoefScopeBox_Click() ####################################################

    '#############################################################################
    Private Sub CoefScopeBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CoefScopeBox.Click
        '#############################################################################

        CoefScopeBox.SelectAll()
    End Sub

    '##### メソッド＝＞CoefScopeBox_Enter() ####################################################

    '#############################################################################
    Private Sub CoefScopeBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CoefScopeBox.Enter
        '#############################################################################

        CoefScopeBox.Tag = CoefScopeBox.Text
        ' Selecting all on entry lets typing replace the whole value.
        CoefScopeBox.SelectAll()

    End Sub

    '##### メソッド＝＞CoefScopeBox_KeyDown() ##################################################

    '#############################################################################
    Private Sub CoefScopeBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CoefScopeBox.KeyDown
        '#############################################################################

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        ' Up and Down move focus between the scope boxes; every other key is marked handled.
        Select Case KeyCode
            Case System.Windows.Forms.Keys.Up
                ConicScopeBox.Focus()
            Case System.Windows.Forms.Keys.Down
                N1ScopeBox.Focus()
            Case Else
                eventArgs.Handled = True
        End Select

    End Sub

    '##### メソッド＝＞CoefScopeBox_KeyPress() #################################################

    '#############################################################################
    Private Sub CoefScopeBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CoefScopeBox.KeyPress
        '#############################################################################
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim sValidate As String
        Dim wWork As Double

        sValidate = Chr(KeyAscii)

        Select Case sValidate
            Case vbCr

                tempText = ""

                ' Enter reformats the value: 0 gives "0.000000", magnitudes of at least 1e5 or
                ' below 1e-5 use exponent form (123456 gives "1.234560E+05"), and others use six
                ' decimals (0.5 gives "0.500000").
                wWork = Val(CoefScopeBox.Text)
                If wWork = 0 Then
                    CoefScopeBox.Text = VB6.Format(wWork, "0.000000")
                ElseIf Abs(wWork) >= 100000 Or Abs(wWork) < 0.00001 Then
                    CoefScopeBox.Text = VB6.Format(wWork, "0.000000E+00")
                Else
                    CoefScopeBox.Text = VB6.Format(wWork, "0.000000")
                End If

                ' The "@" pattern right-justifies the formatted text in a 16-character field.
                CoefScopeBox.Text = VB6.Format(CoefScopeBox.Text, "@@@@@@@@@@@@@@@@")

                'FactorsCom.Chengeの処理内でENTERに対する処理を実行する

                KeyAscii = 0

            Case Else

                ' Any other key goes to InpFloat with a 16-character limit, and the key itself is
                ' cancelled, so the default insertion never happens.
                Call InpFloat(CoefScopeBox, 16, sValidate, 0) '2014.6.17
                KeyAscii = 0

        End Select

        eventArgs.KeyChar = Chr(KeyAscii)
        ' Both branches set KeyAscii to 0, so every keypress is marked handled and the whole text
        ' is selected again.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            CoefScopeBox.SelectAll()
        End If
    End Sub

End Class
