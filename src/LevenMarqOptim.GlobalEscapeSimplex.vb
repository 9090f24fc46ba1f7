' Runs a global-escape optimization from the form. It does one local fit, then up to ten cycles
' that each fit with an escape term of height H and width W and then fit again without it, keeping
' the best variables in BestC. Variables flow from VariabX into GeC, which every LMNoLinearFit
' call updates in place. Merits come from getFunct under whatever EscapeHVtemp holds at the time.
' The search stops when a cycle's local merit fails to beat the running best, or when the cycle
' lands farther than EscapeDtTV from the first local solution; otherwise H and W are rescaled and
' the next cycle starts. The chosen variables go back to VariabX and a before/after summary is
' drawn in OptimHyouji.
Option Strict Off
Option Explicit On
Partial Friend Class LevenMarqOptim
	Inherits System.Windows.Forms.Form

    Public Sub GE_Simplex()

        Dim i As Integer, OperandX(,) As Double, Target(), Variable1() As Double
        Dim chisq As Double
        Dim chi As Double
        ' Graphics, font and brush are disposed on both exits: the early cancel return and the
        ' normal end.
        Dim g As Graphics = OptimHyouji.CreateGraphics
        Dim drawFont As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim drawBrush As New SolidBrush(Color.Black)
        Dim x As Single = 0.0F
        Dim y As Single = 0.0F
        Dim sf As New SizeF

        'グローバル変数からローカル変数に代入
        Dim MaxTrial As Integer
        Dim TargetV(0) As Double 'Target of output parameter
        Dim ICYCL As Short = 0
        ' ICYCLALL caps the escape search at ten cycles.
        Dim ICYCLALL As Short = 10
        Dim status2 As Short = 0
        Dim Its As Integer
        Dim IterMax As Integer

        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)

        If Language = "ENG" Then
            MessageLabel(1, "Exec  ...")
        Else
            MessageLabel(1, "実行中...")
        End If

        Me.Controls("LMexeButton").Visible = False
        Me.Controls("EscButton").Visible = True
        Esc_ON = 0

        ' MaxTrial is read before AddEscapeOperands runs, so OperandX and Target keep the operand
        ' count from entry. The arrays are filled from index 1 and index 0 stays unused.
        MaxTrial = Noperand
        ReDim OperandX(MaxTrial, 1)
        ReDim Target(MaxTrial)
        For i = 1 To MaxTrial
            Target(i) = OpeTarget(i)
        Next i
        For i = 1 To MaxTrial
            OperandX(i, 1) = OpeValue(i)
        Next i

        NPARMV = Nvariab
        ReDim Variable1(NPARMV)
        For i = 1 To NPARMV
            Variable1(i) = VariabX(i)
        Next i

        ' EscapeHVtemp is -1 for every merit taken outside the cycles: at the start, on the early
        ' cancel and after the loop.
        EscapeHVtemp = -1.0#
        Esc0FMT = getFunct(Variable1, 0)
        OpeStartFmt = Esc0FMT
        For i = 1 To Nvariab
            BestC(i) = Variable1(i)
            GeC(i) = Variable1(i)
        Next i
        Deriv_Approx = True
        EscapeHVtemp = -1.0#
        Its = 0
        IterMax = DlsIterMaxV
        ' This first fit refines GeC in place, starting from the entry variables. Its result is
        ' the local solution that every later Distance is measured from.
        LMNoLinearFit(OperandX, Target, GeC, chisq, Its, IterMax)
        ' A cancel here writes the partly fitted GeC to VariabX and returns before
        ' AddEscapeOperands, so Noperand is left unchanged.
        If InterruptQuit = 1 Then
            Me.Controls("LMexeButton").Visible = True
            Me.Controls("EscButton").Visible = False
            InterruptQuit = 0
            For i = 1 To Nvariab
                VariabX(i) = GeC(i)
            Next i
            EscapeHVtemp = -1.0#
            getFunct(GeC, 1)
            If Language = "ENG" Then
                MsgBox("User Cancel", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("中止ボタンで終了しました", MsgBoxStyle.OkOnly, AppName)
            End If
            CloseButton.Enabled = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            g.Dispose()
            drawFont.Dispose()
            drawBrush.Dispose()
            Exit Sub
        End If
        ' VariabXL keeps the local solution fixed as the reference point for Distance, while BestC
        ' starts from it and may move.
        For i = 1 To Nvariab
            VariabXL(i) = GeC(i)
            BestC(i) = GeC(i)
        Next i

        DlsFMT = getFunct(GeC, 0)
        ' chi starts at the merit of the local solution, so a cycle counts as an improvement only
        ' when its LocalFMTi beats that solution.
        chi = DlsFMT
        ' H and W restart from EscapeHsV and EscapeWsV on every run, not from values scaled in a
        ' previous run.
        EscapeHV = EscapeHsV
        EscapeHVtemp = EscapeHV
        EscapeWV = EscapeWsV
        AddEscapeOperands()
        Dim FinalMessage As String
        Dim GEmessage2 As String
        If Language = "ENG" Then
            GEmessage = vbCrLf & vbCrLf & "***** GE Processing *****" & vbCrLf
			GEmessage = GEmessage & "Starting FMT(FMT of Starting data)= " + Esc0FMT.ToString("0.000E00") & vbCrLf
            GEmessage = GEmessage & "Local Solution FMT(After Simplex optimization)= " + DlsFMT.ToString("0.000E+00") & vbCrLf
            GEmessage2 = "・Estart0 is the FMT not including Escape Function value." & vbCrLf
			GEmessage2 = GEmessage2 + "・EscFMT is the FMT including Escape Function value after Simplex." & vbCrLf
			GEmessage2 = GEmessage2 + "・LocalFMT is the FMT excluding Escape Function value after Simplex." & vbCrLf & vbCrLf
			GEmessage2 = GEmessage2 + "   Esc#        EscH        EscW     Estart0      EscFMT    LocalFMT  ImprovRate  DistFromLocSol"
        Else
            GEmessage = vbCrLf & vbCrLf & "***** GEプロセス *****" & vbCrLf
            GEmessage = GEmessage & "スタートFMT(初期データのFMT)= " + Esc0FMT.ToString("0.000E00") & vbCrLf
            GEmessage = GEmessage & "スタートFMT(Simplexによる最適化後)= " + DlsFMT.ToString("0.000E00") & vbCrLf
            GEmessage2 = "・Estart0は、指定のH,Wのエスケープ関数値を含まないFMT" & vbCrLf
			GEmessage2 = GEmessage2 + "・EscFMTは、エスケープ関数値を含んでSimplex実行後のFMT" & vbCrLf
			GEmessage2 = GEmessage2 + "・LocalFMTは、続いてエスケープ関数値を外してSimplex後のFMT" & vbCrLf & vbCrLf
			GEmessage2 = GEmessage2 + "   Esc#        EscH        EscW     Estart0      EscFMT    LocalFMT    改善率          DLS解との距離"
        End If
        GEmessage = GEmessage + GEmessage2 + vbCrLf

		Dim k As Integer
		Dim Distance As Double
		Dim Estart0 As Double
		Dim EscFMTi As Double
		Dim LocalFMTi As Double
		Dim changeRate As Double
		For ICYCL = 1 To ICYCLALL 'Starting Gespace exploration
            ' As the message labels state, the merit with EscapeHVtemp at 0 excludes the escape
            ' value. Estart0 is therefore the plain merit at the cycle's starting point.
            EscapeHVtemp = 0.0#
            Estart0 = getFunct(GeC, 0)
            EscapeHVtemp = EscapeHV
            EscFMTi = getFunct(GeC, 0)
            Its = 0
            IterMax = DlsIterMaxV
            ' This fit runs with the escape term active at the current H, so GeC can be pushed
            ' away from the point the previous fit settled in.
            LMNoLinearFit(OperandX, Target, GeC, chisq, Its, IterMax)
            ' A cancel leaves the loop with BestC untouched, so the tail of the method still
            ' restores the best variables found so far.
            If InterruptQuit = 1 Then
                If Language = "ENG" Then
                    MsgBox("User Cancel", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("中止ボタンで終了しました", MsgBoxStyle.OkOnly, AppName)
                End If
                CloseButton.Enabled = True
                Exit For
            End If
            EscFMT = getFunct(GeC, 0)
            ' The escape term is turned off again, and the second fit polishes the escaped point
            ' into a new local solution, giving LocalFMTi.
            EscapeHVtemp = 0.0#
            Its = 0
            IterMax = DlsIterMaxV
            LMNoLinearFit(OperandX, Target, GeC, chisq, Its, IterMax)
            If InterruptQuit = 1 Then
                If Language = "ENG" Then
                    MsgBox("User Cancel", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("中止ボタンで終了しました", MsgBoxStyle.OkOnly, AppName)
                End If
                CloseButton.Enabled = True
                Exit For
            End If
            LocalFMTi = getFunct(GeC, 0)
            Distance = 0.0#
            For k = 1 To Nvariab
                Distance = Distance + (GeC(k) - VariabXL(k)) ^ 2
            Next k
            ' Distance is the RMS change per variable from the first local solution. For example,
            ' with two variables differing by 0.3 and 0.4, it is sqrt((0.09+0.16)/2) ≈ 0.354.
            Distance = Math.Sqrt(Distance / Nvariab)
            GEmessage2 = RSet(CStr(ICYCL), 7)
            GEmessage2 = GEmessage2 + RSet(EscapeHV.ToString("0.000E00"), 12) _
                 + RSet(EscapeWV.ToString("0.000E00"), 12)
            GEmessage2 = GEmessage2 + RSet(Estart0.ToString("0.000E00"), 12)
            GEmessage2 = GEmessage2 + RSet(EscFMT.ToString("0.000E00"), 12) _
                + RSet(LocalFMTi.ToString("0.000E00"), 12)
            ' An improvement is stored in BestC. For example, with chi = 2.0 and LocalFMTi = 1.5,
            ' changeRate is (2.0−1.5)/2.0·100 = 25, shown as "25.00% improved".
            If LocalFMTi < chi Then
                For k = 1 To Nvariab
                    BestC(k) = GeC(k)
                Next k
                ' A better point farther than EscapeDtTV from the local solution counts as a
                ' successful escape and ends the search at once.
                If Distance > EscapeDtTV Then
                    changeRate = (chi - LocalFMTi) / chi * 100
                    chi = LocalFMTi
                    If Language = "ENG" Then
                        GEmessage2 = GEmessage2 + "  Escaped  "
                    Else
                        GEmessage2 = GEmessage2 + "  エスケープ成功  "
                    End If

                    GEmessage2 = GEmessage2 + RSet(Distance.ToString("0.000E00"), 15)
                    GEmessage = GEmessage + GEmessage2 + vbCrLf
                    Exit For
                Else

                    changeRate = (chi - LocalFMTi) / chi * 100
                    chi = LocalFMTi
                    If Language = "ENG" Then
                        GEmessage2 = GEmessage2 + "  " + changeRate.ToString("00.00") + "% improved "

                    Else
                        GEmessage2 = GEmessage2 + "  " + changeRate.ToString("00.00") + "%改善      "
                    End If

                    GEmessage2 = GEmessage2 + RSet(Distance.ToString("0.000E00"), 15)
                    GEmessage = GEmessage + GEmessage2 + vbCrLf
                End If
            Else
                ' With no improvement, GeC is reset to the best point and the search stops, so the
                ' escaped but worse solution is dropped.
                For k = 1 To Nvariab
                    GeC(k) = BestC(k)
                Next k
                GEmessage2 = GEmessage2 + "  --  "
                GEmessage2 = GEmessage2 + RSet(Distance.ToString("0.000E00"), 15)
                GEmessage = GEmessage + GEmessage2 + vbCrLf
                Exit For
            End If

            ' H and W are scaled only when another cycle follows. For example, with H = 1 and
            ' EscHscaleV = 0.5, cycles use 1, 0.5, 0.25 and so on.
            If ICYCL < ICYCLALL Then
                EscapeHV = EscapeHV * EscHscaleV
                EscapeWV = EscapeWV * EscWscaleV
            End If

        Next ICYCL

        ' Noperand is lowered by one on every path that reaches this point, including a cancel
        ' inside the loop.
        Noperand = Noperand - 1
        EscapeHVtemp = -1.0#
        Me.Controls("LMexeButton").Visible = True
        Me.Controls("EscButton").Visible = False
        ' BestC is written back to both VariabX and GeC, so the form keeps the best result rather
        ' than the last fitted one.
        For i = 1 To Nvariab
            VariabX(i) = BestC(i)
            GeC(i) = BestC(i)
        Next i

        ' OpeEndFmt is taken at the best variables with EscapeHVtemp back at -1, so it compares
        ' with OpeStartFmt, which was also taken at -1.
        OpeEndFmt = getFunct(GeC, 1)
        ItsSave = Its
		FinishStatus = 1
		If Language = "ENG" Then
			' The H and W shown belong to the last cycle that ran, because scaling is skipped both
			' after the final cycle and on every early exit.
			FinishMessage = "Exec Finished.    ( H, W )=( " & EscapeHV.ToString("0.000") & " , " & EscapeWV.ToString("0.000") & " )"
		Else
			FinishMessage = "実行終了しました。( H, W )=( " & EscapeHV.ToString("0.000") & " , " & EscapeWV.ToString("0.000") & " )"

		End If

        'オートCAD描画を再描画してレンズを下まで描画
        If LensDrawnFlag = 1 Then
            LensDrawG.Close()
            LensDrawG.Show()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If


        '解析状況ウィンドウ
        If Language = "ENG" Then
            OptimHyouji.Text = "Optimization Result"
        Else
            OptimHyouji.Text = "自動補正の実行結果"
        End If
        ' The result window is placed flush against the right edge of this form.
        OptimHyouji.Top = Me.Top
        OptimHyouji.Left = Me.Left + Me.Width
        OptimHyouji.Width = CInt(OptimHyoujiWidth)
        OptimHyouji.Height = CInt(OptimHyoujiHeight)

        OptimHyouji.Show()
        g.Clear(Color.White)
        If Language = "ENG" Then
            FinalMessage = "FMT(Figure of Merit function) before optimization = "
        Else
            FinalMessage = "自動補正実行前の評価関数値FMT = "
        End If
        ' The start value shown is OpeStartFmt, taken at the entry variables, not the merit after
        ' the first local fit.
        FinalMessage = FinalMessage & OpeStartFmt.ToString("0.00000E+00") & vbCrLf

        If Language = "ENG" Then
            FinalMessage = FinalMessage & "FMT(Figure of Merit function) after optimization = "
        Else
            FinalMessage = FinalMessage & "自動補正実行後の評価関数値FMT = "
        End If
        FinalMessage = FinalMessage & OpeEndFmt.ToString("0.00000E+00") & vbCrLf
        g.DrawString(FinalMessage, drawFont, Brushes.Black, x, y)

        OptimHyouji.Hide() : OperandOut() : OptimHyouji.Show()

        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)

        If LensDrawnFlag = 1 Then LensDrawG.TopMost = True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
        Call Activate()
        g.Dispose()
        drawFont.Dispose()
        drawBrush.Dispose()

    End Sub
End Class
