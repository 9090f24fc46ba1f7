' Runs a global-escape search around a damped least-squares fit, so that a lens design can leave a
' local minimum of its merit function (FMT). A first LMNoLinearFit call finds the local solution.
' Each escape round then does two fits on the shared GeC vector: one with an escape region of size
' EscapeHV by EscapeWV and its extra operands switched on, and one with them switched off. After
' each round the FMT is compared with the local and global bests, and the weighted distance from
' the local solution is logged. The round's numbers are reported through GEmessage and the
' progress window. At the end the global best variables are written back to VariabX.
Option Strict Off
Option Explicit On
Imports System.Math

Partial Friend Class LevenMarqOptim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Order matters: the local fit must run before AddEscapeOperands, and the operand count must
    ''' be reduced again before OperandRestore. The cancel path at UserCancel is only reached from
    ''' the first fit, before any escape operands exist.
    ''' </summary>
    Public Sub GE_DLS()
        '-------------------------- Global Esc with DLS optimization ----------------------------


        Dim afx As Single
        Dim afy As Single
        ' Drawing surface of the result window; it is cleared and written with the before/after
        ' FMT report at the end, and disposed on both exit paths.
        Dim GD As System.Drawing.Graphics = OptimHyouji.CreateGraphics
        Dim FontFMT As New Font("ＭＳ 明朝", 10.0, FontStyle.Regular)
        Dim myBrush As New SolidBrush(Color.Black)
        Dim theOpeTarget() As Double = {}
        Dim zz As SizeF = New SizeF()
        Dim i2 As Integer
        Dim theVariabtype As String

        'ストップウォッチ・コントロールでは自動でリセットされないのでリセット
        'Stopwatch クラスのインスタンスを作成して計測開始 
        Dim StWatch = New Stopwatch()
        ' Elapsed time is measured over the whole run and shown as the finish message.
        StWatch.Reset()
        StWatch.Start()
        ' The lens drawing window is locked while the search runs and enabled again near the end.
        If ComAnalysis.LensDrawnFlag = 1 Then

            LensDrawG.Enabled = False
        End If
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)

        If Language = "ENG" Then
            MessageLabel(1, "Exec  ...")
        Else
            MessageLabel(1, "実行中...")
        End If
        ' The run button is swapped for the escape button until one of the two exits swaps them
        ' back.
        CObj(Me.Controls("LMexeButton")).Visible = False
        CObj(Me.Controls("EscButton")).Visible = True
        Esc_ON = 0

        Dim NoperandV As Integer
        Dim rx(,), ry0() As Double 'ry0 = Target values
        Dim ry As Double  'dummy
        Dim theX() As Double
        Dim ita As Integer
        Dim itaMax As Integer
        Dim I, J As Integer
        Dim EscNbr As Short = 0
        Dim MaxEscNbr As Short = 10
        Dim EscStatus As Short = 0
        Dim GrFMT3 As Double

        Dim DifOfPrevious As Double
        Dim EscOpeValXsta, EscOpeValXsenh As Double
        Dim theGEmessage As String = ""

        Dim dXsq As Double
        Dim strMH As String
        Dim OldFMT, dsq As Double
        Dim VariaW As Double
        '_________________________ Setup Operand data and define working variables________


        'Start Global Esc Operation________________________________________
        NoperandV = Noperand
        ' The working arrays are 1-based to match OpeTarget, OpeValue and VariabX; element 0 is
        ' unused.
        ReDim rx(NoperandV, 1)
        ReDim ry0(NoperandV)

        For J = 1 To NoperandV : ry0(J) = OpeTarget(J) : Next J
        For J = 1 To NoperandV : rx(J, 1) = OpeValue(J) : Next J
        ' theX is a copy, so the starting FMT is evaluated without touching the live variable
        ' array.
        NPARMV = Nvariab
        ReDim theX(NPARMV)
        For I = 1 To NPARMV : theX(I) = VariabX(I) : Next I
        IncludeEscFlag = 0
        ' An EscapeHVtemp of -1 is used around plain (closed-escape) evaluations; 0 is used inside
        ' rounds when the escape is disabled.
        EscapeHVtemp = -1
        ' The unchanged starting design's FMT becomes the reference value printed as "before
        ' optimization" in the final report.
        Esc0FMT = getFunct(theX, 0)
        OpeStartFmt = Esc0FMT
        OldFMT = OpeStartFmt
        GlobalBestFMT = OldFMT

        ' All three vectors start equal to the starting design, so every later comparison has a
        ' defined fallback.
        For I = 1 To Nvariab
            BestC(I) = theX(I)
            GeC(I) = theX(I)
            GlobalBestC(I) = theX(I)
        Next I


        '_________ Esc0FMT = Figure of Merit for Lens data with Closed Esc ___________

        '_______________________________________________________________________
        Deriv_Approx = True ' True = First Deriv calculated with approximation Max Sense
        'DLS optimization with closed Esc

        EscapeHVtemp = -1 ' evaluate Esc lens with closed Esc
        'Call LMNoLinearFit below causes FMT value change
        ita = 0
        ' Every fit in this routine uses the same iteration cap, DlsIterMaxV; ita is reset before
        ' each call.
        itaMax = DlsIterMaxV
        EscIterSave = 0
        IncludeEscFlag = 0
        ' GeC is updated in place and carries the local solution into the escape rounds.
        Call LMNoLinearFit(rx, ry0, GeC, ry, ita, itaMax)

        ' This jump skips the escape loop entirely, so no escape operands are added and Noperand
        ' stays unchanged on this path.
        If InterruptQuit = 1 Then
            '_____ Interupted _______________________
            GoTo UserCancel
        End If
        ' VariabXL keeps the local solution fixed for the distance check made in every round.
        For I = 1 To Nvariab
            VariabXL(I) = GeC(I) 'Variab Result after DLS optimization
            BestC(I) = GeC(I)
            GlobalBestC(I) = GeC(I)
        Next I

        DlsFMT = CDbl(getFunct(GeC, 1))
        ' The global best is the first local solution here. A round replaces it only if GrFMT3 is
        ' below both DlsFMT and the best FMT so far.
        GlobalBestFMT = DlsFMT


        If Language = "ENG" Then
            MessageLabel(1, "Exec  ... Ini-DLS FMT " & DlsFMT.ToString("0.000E00") & " ")
        Else
            MessageLabel(1, "実行中... Ini-DLS FMT " & DlsFMT.ToString("0.000E00") & " ")
        End If


        ' Each run starts from the stored escape sizes EscapeHsV and EscapeWsV; the working sizes
        ' grow from there.
        EscapeHV = EscapeHsV 'Reserve original Esc size as staring for global iteration
        EscapeHVtemp = EscapeHV
        EscapeWV = EscapeWsV

        '_____ starting point before iteration________________
        AddEscapeOperands()
        '_____ Esc Loop Starts  ___________________________________
        If Language = "ENG" Then

            ' GEmessage builds the text report for the whole run; each round appends one table row
            ' and, optionally, a detail block.
            GEmessage = vbCrLf & vbCrLf & "***** GE Processing *****" & vbCrLf
            GEmessage = GEmessage & "Starting FMT (FMT of Starting data)= " &
                                                                   Esc0FMT.ToString("0.000E00") & vbCrLf
            GEmessage = GEmessage & "Local Solution FMT(After DLS optimization)= " &
                                                                   DlsFMT.ToString("0.000E+00") & vbCrLf
            strMH += "・'Saved As' is the name of the lens data for the case of successfully escaped." & vbCrLf
        Else

            GEmessage = vbCrLf & vbCrLf & "***** GEプロセス *****" & vbCrLf
            GEmessage = GEmessage & "スタートFMT(初期データの値)= " & Esc0FMT.ToString("0.000E00") & vbCrLf

            GEmessage = GEmessage & "局所解のFMT(DLSによる最適化後)= " & DlsFMT.ToString("0.000E+00") & vbCrLf
            strMH += "・'保存ファイル'は、エスケープ成功した場合のレンズデータの保存ファイル名" & vbCrLf
        End If

        GEmessage = GEmessage & strMH & vbCrLf

        ' If EscIterMaxV is below 1 the loop body never runs, and the result falls back to the
        ' local solution held in GlobalBestC.
        For EscNbr = 1 To EscIterMaxV

            ' GeC is not reset between rounds, so each round starts from where the previous round
            ' ended, not from the local solution.
            EscIterSave = EscNbr
            IncludeEscFlag = 0
            ' With the escape disabled, EscOpeValXsta is this round's starting FMT and serves as
            ' the base of the improvement percentage.
            EscapeHVtemp = 0
            '___FMT at starting Esc location_________________
            EscOpeValXsta = getFunct(GeC, 0)
            '__________________________________________________________________________


            EscapeHVtemp = EscapeHV
            ' Escape operands and the escape size are switched on together, so the next fit is
            ' pushed away from the current region.
            IncludeEscFlag = 1
            EscOpeValXsenh = getFunct(GeC, 0)
            '__________________________________________________________________________


            '___ Esc .2 rss_______________________________________

            ita = 0
            itaMax = DlsIterMaxV
            '___ Local DLS Optimization _____________________

            Call LMNoLinearFit(rx, ry0, GeC, ry, ita, itaMax) 'OK

            '_____ LM result_______________________________________

            If InterruptQuit = 1 Then
                ' A cancel inside a round leaves the loop, but control still runs the normal
                ' finish, which applies the global best found so far.
                If Language = "ENG" Then


                    MsgBox("User Cancel", MsgBoxStyle.OkOnly, AppName)
                    CloseButton.Enabled = True


                Else
                    MsgBox("中止ボタンで終了しました", MsgBoxStyle.OkOnly, AppName)
                    CloseButton.Enabled = True
                End If
                Exit For
            End If

            ' EscFMT is recorded while the escape is still active, before it is switched off.
            EscFMT = getFunct(GeC, 0) 'Figure of Mert of the best Esc 
            EscapeHVtemp = 0 ' disable Esc of lens 

            '___ Local DLS Optimization _________________________
            ita = 0
            itaMax = DlsIterMaxV
            ' The second fit returns to the plain merit function, so GrFMT3 is comparable with
            ' DlsFMT and GlobalBestFMT.
            IncludeEscFlag = 0 'disable Esc Operands_______________________
            Call LMNoLinearFit(rx, ry0, GeC, ry, ita, itaMax) '
            '_____ LM result_______________________________________
            If InterruptQuit = 1 Then
                If Language = "ENG" Then


                    MsgBox("User Cancel", MsgBoxStyle.OkOnly, AppName)
                    CloseButton.Enabled = True


                Else
                    MsgBox("中止ボタンで終了しました", MsgBoxStyle.OkOnly, AppName)
                    CloseButton.Enabled = True
                End If
                Exit For

            End If
            '!!!!! Iteration finished one round_____________________

            GrFMT3 = getFunct(GeC, 0)

            If Language = "ENG" Then


                MessageLabel(1, "Exec  ... Current Local FMT" & DlsFMT.ToString("0.000E00") & " ")


            Else
                MessageLabel(1, "実行中... 現在の局所FMT" & DlsFMT.ToString("0.000E00") & " ")


            End If

            ' * * * * * * parameter distance check from local solution

            dsq = 0
            theGEmessage = ""
            ' The per-variable breakdown is collected only when GE_SolDist or DevelopMode is 1.
            If GE_SolDist = 1 Or DevelopMode = 1 Then
                If Language = "ENG" Then

                    theGEmessage = "     -----Details of Distance from Local Solution--------------------------------------" & vbCrLf


                Else
                    theGEmessage = "     -----解距離計算内訳---------------------------------------------------------------" & vbCrLf

                End If
            End If
            '＊＊＊ X is squared difference of two Solutions
            '＊＊＊ A is weigtening coefficient depending on Variable type
            For i2 = 1 To Nvariab
                ' Any variable type not listed keeps weight 0 and adds nothing to the distance.
                VariaW = 0
                theVariabtype = VariabType(i2)
                Select Case theVariabtype
                    Case "CV"
                        VariaW = 1000
                    Case "TH"
                        VariaW = 1
                    Case "N1"
                        VariaW = 100
                    Case "NV"
                        VariaW = 10
                End Select
                ' Example: a CV variable that moved by 0.01 adds 1000*0.0001 = 0.1, and a TH
                ' variable that moved by 0.5 adds 0.25.
                dXsq = VariaW * ((GeC(i2) - VariabXL(i2)) ^ 2)

                dsq += dXsq

                If GE_SolDist = 1 Or DevelopMode = 1 Then
                    If Language = "ENG" Then


                        theGEmessage = theGEmessage & "   Variab Nbr" & RSet(i2.ToString("0"), 3)
                        theGEmessage = theGEmessage & "     Sol" & RSet(GeC(i2).ToString("0.000E+00"), 12)
                        theGEmessage = theGEmessage & " Loc Sol" & RSet(VariabXL(i2).ToString("0.000E+00"), 12)
                        theGEmessage = theGEmessage & "  Diff^2" & RSet(dXsq.ToString("0.000E+00"), 12)
                        theGEmessage = theGEmessage & " Wgt-Sum" & RSet(dsq.ToString("0.000E+00"), 12) & vbCrLf

                    Else

                        theGEmessage = theGEmessage & "     変数番号" & RSet(i2.ToString("0"), 3)
                        theGEmessage = theGEmessage & "  現在解" & RSet(GeC(i2).ToString("0.000E+00"), 12)
                        theGEmessage = theGEmessage & "  局所解" & RSet(VariabXL(i2).ToString("0.000E+00"), 12)
                        theGEmessage = theGEmessage & "    差^2" & RSet(dXsq.ToString("0.000E+00"), 12)
                        theGEmessage = theGEmessage & "  荷重和" & RSet(dsq.ToString("0.000E+00"), 12) & vbCrLf

                    End If
                End If
            Next i2
            ' Continuing the example with two variables: sqrt(0.35/2) is about 0.418, the weighted
            ' RMS distance from the local solution.
            dsq = Sqrt(dsq / Nvariab)
            If GE_SolDist = 1 Or DevelopMode = 1 Then
                theGEmessage = theGEmessage & "                                    "
                theGEmessage = theGEmessage & "                                        "
                theGEmessage = theGEmessage & "     RMS" & RSet(dsq.ToString("0.000E+00"), 12) & vbCrLf
            End If
            If Language = "ENG" Then


                ' In detail mode the header is repeated each round because detail blocks split the
                ' table; otherwise it is printed only in round 1.
                If GE_SolDist = 1 Or DevelopMode = 1 Then
                    strMH = "   Esc#        EscH        EscW   FinishFMT    Improve DistFromLocSol   Saved As" & vbCrLf

                Else
                    If EscNbr = 1 Then
                        strMH = "   Esc#        EscH        EscW   FinishFMT    Improve DistFromLocSol   Saved As" & vbCrLf
                    Else
                        strMH = ""
                    End If

                End If

            Else

                If GE_SolDist = 1 Or DevelopMode = 1 Then
                    strMH = "   Esc#        EscH        EscW  FinishFMT     改善率   局所解との距離 保存ファイル" & vbCrLf
                Else
                    If EscNbr = 1 Then

                        strMH = "   Esc#        EscH        EscW   FinishFMT     改善率   局所解との距離 保存ファイル" & vbCrLf
                    Else
                        strMH = ""
                    End If
                End If
            End If


            ' RSet pads each field to a fixed width, so the columns line up under the header.
            strMH += RSet(EscNbr, 7)
            strMH += RSet(EscapeHV.ToString("0.000E00"), 12) & RSet(EscapeWV.ToString("0.000E00"), 12)
            strMH += RSet(GrFMT3.ToString("0.000E00"), 12)


            ' The local best BestC is updated whenever the round beats the local solution.
            ' GlobalBestC also needs GrFMT3 below the best FMT so far, which only ever decreases.
            If GrFMT3 < DlsFMT Then
                '''newbest
                For I = 1 To Nvariab

                    BestC(I) = GeC(I)
                Next I

                If GrFMT3 < GlobalBestFMT Then
                    For I = 1 To Nvariab

                        GlobalBestC(I) = GeC(I)

                    Next I
                    GlobalBestFMT = GrFMT3

                End If

                '*********************************************************

                If dsq > EscapeDtTV Then

                    ' Example: a round that starts at 2.0 and finishes at 1.5 shows 25.00%; zero
                    ' or negative gains print "--".
                    DifOfPrevious = (EscOpeValXsta - GrFMT3) / EscOpeValXsta * 100
                    EscOpeValXsta = GrFMT3
                    If DifOfPrevious <= 0 Then

                        strMH += "       --  "
                    Else
                        strMH += RSet(DifOfPrevious.ToString("0.00"), 10) & "%"

                    End If
                    strMH += RSet(dsq.ToString("0.000E00"), 15)
                    ' An improved solution is saved to a file only when it also lies farther than
                    ' EscapeDtTV from the local solution; round 3 writes GE_Escape#03.miviro.
                    strMH &= "   GE_Escape#" & EscNbr.ToString("00") & ".miviro"
                    GEmessage = GEmessage & strMH & vbCrLf
                    If theGEmessage <> "" Then

                        GEmessage = GEmessage & theGEmessage & vbCrLf
                    End If
                    Dim str As String = My.Application.Info.DirectoryPath & "\GE_Escape#" & EscNbr.ToString("00") & ".miviro"
                    ' Out330 runs while file number 6 is open for output in the application
                    ' directory.
                    FileOpen(6, str, OpenMode.Output)

                    ' The count is lowered only while the file is written and restored at once, so
                    ' the next round's fits still see the escape operand.
                    Noperand -= 1 ' take out TAS additional oprands
                    Call Out330()
                    FileClose(6)
                    Noperand += 1

                Else '1204

                    ' This row matches the saved case except for the file name, because the
                    ' solution stays too close to the local one.
                    DifOfPrevious = (EscOpeValXsta - GrFMT3) / EscOpeValXsta * 100
                    EscOpeValXsta = GrFMT3
                    If DifOfPrevious <= 0 Then

                        strMH += "       --  "
                    Else
                        strMH += RSet(DifOfPrevious.ToString("0.00"), 10) & "%"

                    End If
                    strMH += RSet(dsq.ToString("0.000E00"), 15)
                    GEmessage = GEmessage & strMH & vbCrLf
                    If theGEmessage <> "" Then

                        GEmessage = GEmessage & theGEmessage & vbCrLf
                    End If
                End If
            Else '1204

                ' A round that does not beat DlsFMT shows no improvement and is never saved.
                strMH += "       --  "

                strMH += RSet(dsq.ToString("0.000E00"), 15)
                GEmessage = GEmessage & strMH & vbCrLf
                If theGEmessage <> "" Then

                    GEmessage = GEmessage & theGEmessage & vbCrLf
                End If
            End If
            ' The progress window is placed to the right of this form only once; later rounds just
            ' refresh its content.
            If EscNbr = 1 Then


                If Language = "ENG" Then


                    OptimHyouji.Text = "Optimization on the way "


                Else
                    OptimHyouji.Text = "自動補正の実行途中経過"
                End If
                OptimHyouji.Top = Me.Top
                OptimHyouji.Left = Me.Left + Me.Width
                OptimHyouji.Width = OptimHyoujiWidth
                OptimHyouji.Height = OptimHyoujiHeight
                OptimHyouji.Show()
            End If
            ' The window is hidden while OperandOut_GeOnTheWay refreshes it and shown again
            ' disabled, so it displays without accepting input during the search.
            OptimHyouji.Hide()
            OptimizeCom.OperandOut_GeOnTheWay()

            OptimHyouji.Enabled = False
            OptimHyouji.Show()
            ' When LdrawOpt is set, the lens drawing is created on first use and only activated
            ' afterwards.
            If LdrawOpt <> 0 Then
                If LensDrawnFlag = 1 Then
                    LensDrawG.Activate()

                    Cursor.Current = System.Windows.Forms.Cursors.Default

                Else

                    ComAnalysis.CreateDrawLens()
                    LensDrawnFlag = 1
                    Cursor.Current = System.Windows.Forms.Cursors.Default

                End If
            End If
            ' Setting TopMost on and off again brings the drawing to the front without keeping it
            ' above other windows.
            LensDrawG.TopMost = True
            LensDrawG.TopMost = False

            ' Sizes grow after every round but the last, so each row logs the size that round
            ' used; with scale 1.2 from 0.5, rounds use 0.5, 0.6 and 0.72.
            If EscNbr < EscIterMaxV Then
                EscapeHV *= EscHscaleV
                EscapeWV *= EscWscaleV

            End If

        Next EscNbr
        ' The flag is cleared here so that a cancel inside a round does not carry over to the next
        ' run.
        InterruptQuit = 0

        '*********************************  end of ESC iteration **********************************************

        Noperand -= 1 ' take out TAS additional oprands
        ' This line is reached after normal completion and after a cancel inside a round, so both
        ' undo the escape setup the same way.
        EscapeHVtemp = -1
        CObj(Me.Controls("LMexeButton")).Visible = True
        CObj(Me.Controls("EscButton")).Visible = False
        ' The final design is the best of all rounds, not the last round's result.
        For I = 1 To Nvariab
            VariabX(I) = GlobalBestC(I)
            GeC(I) = GlobalBestC(I)
        Next I
        OperandRestore()

        ' OpeEndFmt is evaluated with the same second argument as DlsFMT, and it is printed next
        ' to OpeStartFmt.
        OpeEndFmt = CDbl(getFunct(GeC, 1))
        StWatch.Stop()
        Dim elapsed As String
        ' Times under 100 s print with three decimals; 123.4 s prints as 1.23e02.
        If StWatch.Elapsed.TotalSeconds < 100 Then
            elapsed = StWatch.Elapsed.TotalSeconds.ToString("0.000")
        Else
            elapsed = StWatch.Elapsed.TotalSeconds.ToString("0.00e00")
        End If

        ItsSave = ita
        FinishStatus = 1
        If Language = "ENG" Then


            FinishMessage = "Exec Finished　       Elaped " & elapsed & "sec"

        Else
            FinishMessage = "実行終了しました。  経過時間 " & elapsed & "秒"

        End If

        ' An existing drawing is closed and shown again, so it reflects the final variables.
        If LensDrawnFlag = 1 Then

            LensDrawG.Close()
            LensDrawG.Show()
            Cursor.Current = System.Windows.Forms.Cursors.Default

        Else

            ComAnalysis.CreateDrawLens()
            LensDrawFlag = 1
            Cursor.Current = System.Windows.Forms.Cursors.Default

        End If

        If Language = "ENG" Then

            OptimHyouji.Text = "Optimization result"

        Else

            OptimHyouji.Text = "自動補正の実行結果"

        End If
        ' The result window is placed at the same spot as the progress window and enabled again.
        OptimHyouji.Top = Me.Top
        OptimHyouji.Left = Me.Left + Me.Width
        OptimHyouji.Width = OptimHyoujiWidth
        OptimHyouji.Height = OptimHyoujiHeight
        OptimHyouji.Enabled = True
        OptimHyouji.Show()



        Dim StopMessage As String

        ' The report is drawn directly onto the window surface, so it is not redrawn if the window
        ' repaints.
        GD.Clear(System.Drawing.Color.White)
        If Language = "ENG" Then

            StopMessage = "FMT(Figure of Merit Function) before optimization = "

        Else
            StopMessage = "自動補正実行前の評価関数値FMT(Figure of Merit Function) = "

        End If

        StopMessage = StopMessage & OpeStartFmt.ToString("0.00000E+00") & vbCrLf
        StopMessage = StopMessage & If(Language = "ENG", "FMT after optimization = ", "自動補正実行後の評価関数値FMT = ") & OpeEndFmt.ToString("0.00000E+00") & vbCrLf
        GD.DrawString(StopMessage, FontFMT, Brushes.Black, afx, afy)


        OptimHyouji.Hide()
        ' The window is hidden while OperandOut fills in the final operand values.
        OptimizeCom.OperandOut()

        OptimHyouji.Show()
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
        If LensDrawnFlag = 1 Then

            LensDrawG.TopMost = True
        End If
        If LensDrawnFlag = 1 Then

            LensDrawG.Enabled = True
        End If
        ' Focus returns to this form after the other windows have been reshown.
        Me.Activate()
        ' These objects are created at the start of the method and released on both exit paths.
        GD.Dispose() : FontFMT.Dispose() : myBrush.Dispose()
        '____setup Button and exit sub at the end____________
        Exit Sub

' Reached only when the first local fit is interrupted; the escape loop and its operands were
' never set up.
UserCancel:
        '_____ LM result_______________________________________

        StWatch.Stop()
        ' The buttons are swapped back the same way as on the normal finish.
        CObj(Me.Controls("LMexeButton")).Visible = True
        CObj(Me.Controls("EscButton")).Visible = False
        InterruptQuit = 0

        ' Unlike the normal finish, the interrupted fit's current GeC is kept, because no global
        ' best exists yet.
        For I = 1 To Nvariab
            VariabX(I) = GeC(I)
        Next I
        EscapeHVtemp = -1

        ' The design is re-evaluated with the closed escape so that the operand values match the
        ' variables kept above.
        getFunct(GeC, 1)

        If Language = "ENG" Then

            MsgBox("User Cancel", MsgBoxStyle.OkOnly, AppName)

        Else
            MsgBox("中止ボタンで終了しました", MsgBoxStyle.OkOnly, AppName)

        End If

        CloseButton.Enabled = True
        CloseButton.Focus()
        Cursor.Current = System.Windows.Forms.Cursors.Default
        GD.Dispose() : FontFMT.Dispose() : myBrush.Dispose()

    End Sub
End Class
