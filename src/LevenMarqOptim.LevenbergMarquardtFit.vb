' Runs a damped least-squares (Levenberg–Marquardt style) optimization that moves the form's
' variables so that the computed operand values approach their targets, then reports the result
' and redraws. It also holds keyboard handlers for the dialog's input boxes. MinimizationLM copies
' targets into Y, operand values into X and variables into Vars, and records the starting figure
' of merit. It then calls LMNoLinearFit, which repeatedly uses CalculateMcoef, SolveLS and chi2 to
' accept or reject trial steps while adjusting the damping factor. Esc_ON is reset before the loop
' and checked after each DoEvents. When it reads 1, the fit sets InterruptQuit, and MinimizationLM
' then skips writing the variables back and skips the report.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class LevenMarqOptim
    Inherits System.Windows.Forms.Form

    '内部ルーチン

    Public Sub MinimizationLM()
        '  パラメタチックオプチマイズ
        Dim X(,) As Double
        Dim Y() As Double, Vars() As Double
        Dim ChiSqr As Double
        Dim Nit As Integer
        Dim g1 As Graphics = OptimHyouji.CreateGraphics
        Dim strFMT As String
        Dim fnt1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim bR As SolidBrush = New SolidBrush(Color.Black)
        Dim sPnt As SizeF
        sPnt = Nothing
        Dim szx, szy As Single
        Dim Noperand, i1 As Integer
        Dim drcV(-1) As Double
        Dim sw As New Stopwatch
        Dim sElapsedTime1 As String

        ' sw times the fit plus the write-back and stops before reporting, while Test_sw times
        ' only the LMNoLinearFit call.
        sw.Reset()
        sw.Start()

        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)

        Noperand = OptimizeCom.Noperand

        ' Both arrays are filled from index 1, so element 0 and column 0 of X stay zero. chi2
        ' later walks 1 To UBound(X), which is Noperand entries.
        ReDim X(Noperand, 1)
        ReDim Y(Noperand)

        For i1 = 1 To Noperand
            Y(i1) = OpeTarget(i1)
        Next
        For i1 = 1 To Noperand
            X(i1, 1) = OpeValue(i1)
        Next

        ' Vars is sized from NPARMV, so UBound(Vars) inside the fit equals the number of
        ' variables.
        NPARMV = Nvariab

        ReDim Vars(NPARMV)

        ' The return value is ignored here, while the same call made after the fit is stored as
        ' the after-optimization figure of merit.
        getFunct0()
        For i1 = 1 To NPARMV
            Vars(i1) = VariabX(i1)
        Next i1

        Esc0FMT = getFunct(Vars, 0)

        OpeStartFmt = Esc0FMT ' Figure of merit function before optimization
        Deriv_Approx = True
        Test_sw.Reset()
        Test_sw.Start()

        ' Nit and itermax are passed ByRef. After the fit, Nit holds the iteration count and is
        ' compared with itermax to pick the finish status.
        Nit = 0
        itermax = DlsIterMaxV
        EscIterSave = 0
        ' With EscIterSave at 0, a GEflag of 1 shows the "Ini-DLS" progress text inside the loop,
        ' and a GEflag of 0 shows the DF/FMT text.
        IncludeEscFlag = 0
        ' fit
        LMNoLinearFit(X, Y, Vars, ChiSqr, Nit, itermax)
        '反復最小化関数(X, 独立変数の値, パラメータの初期値, チ二乗値, 反復数, 反復終了数)

        Test_sw.Stop()

        ' After an Esc interruption, getFunct(Vars, 1) is still called with the fit's last
        ' accepted Vars. VariabX is not updated, no report is drawn and the buttons are restored.
        ' The flag is cleared so the next run starts from 0.
        If InterruptQuit = 1 Then
            InterruptQuit = 0
            getFunct(Vars, 1)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            CloseButton.Visible = True
            LMexeButton.Visible = True
            EscButton.Visible = False
            fnt1.Dispose()
            bR.Dispose()
            g1.Dispose()
            Exit Sub
        End If

        ' Writes the fitted values back into VariabX. UBound(Vars) equals NPARMV.
        For i1 = 1 To UBound(Vars)
            VariabX(i1) = Vars(i1)
        Next i1

        OperandRestore()

        getFunct(Vars, 1)

        ' If Err holds an error number at this point, the run ends with status 2 and the error
        ' text, with no timing or drawing.
        If Err.Number Then
            ItsSave = Nit
            FinishStatus = 2
            FinishMessage = Err.Description
            MessageLabel(2, Err.Description)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            fnt1.Dispose()
            bR.Dispose()
            g1.Dispose()
            Exit Sub
        End If

        sw.Stop()
        ' For example, 12.34567 s shows as "12.346", and 123.4 s switches to scientific form
        ' "1.23e02".
        If sw.Elapsed.TotalSeconds < 100 Then
            sElapsedTime1 = sw.Elapsed.TotalSeconds.ToString("0.000")
        Else
            sElapsedTime1 = sw.Elapsed.TotalSeconds.ToString("0.00e00")
        End If

        ' Nit below itermax means the loop stopped because Nc reached Nxmax, so the status is 1.
        ' Reaching the iteration cap gives status 2. The message text is identical, and only the
        ' status code differs.
        If Nit < itermax Then
            ItsSave = Nit
            FinishStatus = 1
            If Language = "ENG" Then
                FinishMessage = "Exec Finished. Iterations: " & Str(ItsSave) & " Elapsed  " & sElapsedTime1 & "sec"
                MessageLabel(1, "Exec Finished. Iterations: " & Str(ItsSave) & " Elapsed  " & sElapsedTime1 & "sec")
            Else
                FinishMessage = "実行終了しました。探索回数: " & Str(ItsSave) & " 経過時間 " & sElapsedTime1 & "秒"
                MessageLabel(1, "実行終了しました。探索回数: " & Str(ItsSave) & " 経過時間 " & sElapsedTime1 & "秒")
            End If
        Else
            ItsSave = Nit
            FinishStatus = 2
            If Language = "ENG" Then
                FinishMessage = "Exec Finished. Iterations: " & Str(ItsSave) & " Elapsed  " & sElapsedTime1 & "sec"
                MessageLabel(2, "Exec Finished. Iterations: " & Str(ItsSave) & " Elapsed  " & sElapsedTime1 & "sec")
            Else
                FinishMessage = "実行終了しました。探索回数: " & Str(ItsSave) & " 経過時間 " & sElapsedTime1 & "秒"
                MessageLabel(2, "実行終了しました。探索回数: " & Str(ItsSave) & " 経過時間 " & sElapsedTime1 & "秒")
            End If
        End If

        ' An existing lens window is closed and shown again to refresh it. Otherwise it is created
        ' and LensDrawFlag is set.
        If LensDrawnFlag = 1 Then
            LensDrawG.Close()
            LensDrawG.Show()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Else
            CreateDrawLens()
            LensDrawFlag = 1
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If

        ' Setting TopMost true and then false brings the lens window to the front without leaving
        ' it pinned on top.
        LensDrawG.TopMost = True
        LensDrawG.TopMost = False

        OpeEndFmt = getFunct0() 'Figure of merit function after optimization

        If Language = "ENG" Then
            OptimHyouji.Text = "Optimization Resurt"
        Else
            OptimHyouji.Text = "自動補正の実行結果"
        End If
        OptimHyouji.Top = Me.Top
        OptimHyouji.Left = Me.Left + Me.Width
        OptimHyouji.Width = CInt(OptimHyoujiWidth)
        OptimHyouji.Height = CInt(OptimHyoujiHeight)
        OptimHyouji.Show()

        ' szx and szy are never assigned, so they keep 0 and the text is drawn at the window's
        ' top-left corner.
        g1.Clear(Color.White)
        If Language = "ENG" Then
            strFMT = "FMT(Figure of Merit function) before optimization = "
        Else
            strFMT = "自動補正実行前の評価関数値 = "
        End If

        strFMT = strFMT & OpeStartFmt.ToString("0.00000E+00")
        g1.DrawString(strFMT, fnt1, Brushes.Black, szx, szy)
        OptimHyouji.Hide()
        OperandOut()
        OptimHyouji.Show()
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
        If LensDrawnFlag = 1 Then LensDrawG.TopMost = True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True '描画中のレンズ図の無効化を解除

        Me.Activate()
        fnt1.Dispose()
        bR.Dispose()
        g1.Dispose()

    End Sub

    ''' <summary>
    ''' Each iteration builds the damped system with the current Lambda, solves it for a step,
    ''' clamps the trial to bounds and evaluates chi2. When rho2 (trial over best) is at most
    ''' DlsMuval, the trial is accepted and Lambda is divided by maxlam. Otherwise Lambda is
    ''' multiplied by maxlam. Nc is only ever incremented, so the loop ends after Nxmax accepted
    ''' small-improvement steps counted over the whole run, after Itmax iterations, or on Esc.
    ''' </summary>
    Public Sub LMNoLinearFit(ByRef X(,) As Double, ByRef Y() As Double, _
                     ByRef C() As Double, ByRef ch2 As Double, _
                     ByRef Niter As Integer, _
                     Optional ByRef Itmax As Integer = 10000)
        '
        ' X = the operand values.
        ' Y = the operand targets.
        ' C = the array of variables.
        ' ch2 = the RMS error between the computed operands and Y.
        ' Niter = number of iterations performed.
        ' Itmax = the maximum number of iterations allowed.
        '

        Dim DefJ As Double
        Dim rho2 As Double
        Dim Nc, ii, Nxmax As Short
        Dim ChaZX(-1, -1) As Double
        Dim Cslv() As Double, BetaJ() As Double
        Dim Lambda, Xrms, EscBest0chi2, Lambdaprev, Eps, maxlam As Double
        Dim Nparm As Single

        Nparm = UBound(C)

        ReDim BetaJ(Nparm), Cslv(Nparm)

        ' Each higher coefficient step is 0.001 times the previous one: 0.001, 1e-6, 1e-9, 1e-12
        ' and 1e-15. These are set before the first CalculateMcoef call.
        Diff_Variab = 0.5
        Diff_Cv = 0.001
        Diff_Th = 0.001
        Diff_Conic = 0.001
        Diff_Coef = 0.001
        Diff_Ad = Diff_Coef * 0.001
        Diff_Ae = Diff_Ad * 0.001
        Diff_Af = Diff_Ae * 0.001
        Diff_Ag = Diff_Af * 0.001
        Diff_N1 = 0.0001
        Diff_Nv = 0.1

        ' With GEflag 0 this method manages its own UI, showing the Esc button and clearing
        ' Esc_ON. Otherwise the caller keeps those settings.
        If GEflag = 0 Then
            If Language = "ENG" Then
                MessageLabel(0, "Exec  ...")
            Else
                MessageLabel(0, "実行中...")
            End If
            CObj(Me.Controls("LMexeButton")).Visible = False
            CObj(Me.Controls("EscButton")).Visible = True
            Esc_ON = 0
        End If

        Lambda = DampIniV
        Lambdaprev = Lambda

        Nc = 0   'no. of consecutive iterations with small improvement in Chi squared
        Niter = 0         'no. of iterations performed
        maxlam = DampScaleV
        Eps = 2.0E-16
        ' CShort rounds half to even. Itmax 10000 gives 2500, while Itmax 10 gives 2.5, which
        ' becomes 2.
        Nxmax = CShort(Itmax / 4)

        'initial chi square calculation
        EscBest0chi2 = chi2(X, Y, C)
        ' ch2 is set here so it holds a valid value even if the loop body never runs, for example
        ' when Itmax is 0.
        ch2 = EscBest0chi2

        InterruptQuit = 0

        ' Resets the lens drawing range and scale when live drawing is requested and no lens
        ' window has been drawn yet.
        If LdrawOpt <> 0 And LensDrawFlag = 0 Then
            LenSca = 0
            LenScaX = 0
            LenScaY = 0
            LenStaSurf = 1
            LenEndSurf = Msurf - 1
            LenBeforeU = LenBeforeUsaved
            LenAfterU = LenAfterUsaved
        End If

        'マーカート法
        Do While Nc < Nxmax And Niter < Itmax
            'iterations loop
            If GEflag = 0 Then
                If Language = "ENG" Then
                    MessageLabel(1, "Exec  ... (DLS# " & CStr(Niter + 1) & " DF= " & Lambda.ToString("0.000E00") & ") FMT=" & EscBest0chi2.ToString("0.000E00") & " ")
                Else
                    MessageLabel(1, "実行中... (DLS# " & CStr(Niter + 1) & " DF= " & Lambda.ToString("0.000E00") & ") FMT=" & EscBest0chi2.ToString("0.000E00") & " ")
                End If
            ElseIf GEflag = 1 And EscIterSave = 0 Then
                If Language = "ENG" Then
                    MessageLabel(1, "Exec  ... (Ini-DLS# " & CStr(Niter + 1) & ")")
                Else
                    MessageLabel(1, "実行中... (Ini-DLS# " & CStr(Niter + 1) & "回目)")
                End If
            ElseIf GEflag = 1 And EscIterSave >= 1 Then
                If IncludeEscFlag = 1 Then
                    If Language = "ENG" Then
                        MessageLabel(1, "Exec  ... (Esc# " & CStr(EscIterSave) & "  IncEsc-DLS#" & CStr(Niter + 1) & ")")
                    Else
                        MessageLabel(1, "実行中... (Esc# " & CStr(EscIterSave) & "  IncEsc-DLS#" & CStr(Niter + 1) & ")")
                    End If
                Else
                    If Language = "ENG" Then
                        MessageLabel(1, "Exec  ... (Esc# " & CStr(EscIterSave) & "  NonEsc-DLS#" & CStr(Niter + 1) & ")")
                    Else
                        MessageLabel(1, "実行中... (Esc# " & CStr(EscIterSave) & "  NonEsc-DLS#" & CStr(Niter + 1) & ")")
                    End If
                End If
            End If

            'Calculate delta_w
            CalculateMcoef(X, Y, C, ChaZX, Lambda)

            ' Trial solution using delta_w in BetaJ
            SolveLS(ChaZX, BetaJ, DefJ)
            ' A variable is clamped only when at least one of its bounds is nonzero, so both
            ' bounds at 0 means unbounded. For example, with Lo 0 and Up 5, a trial of 7 becomes
            ' 5. With Lo -1 and Up 0, a trial of 3 becomes 0.
            For ii = 1 To Nparm
                Cslv(ii) = C(ii) + BetaJ(ii)
                ' Replace any elements of Cslv that violate bounds with the bounds.
                If VariabLo(ii) <> 0 Or VariabUp(ii) <> 0 Then
                    If Cslv(ii) > VariabUp(ii) Then
                        Cslv(ii) = VariabUp(ii)
                    ElseIf Cslv(ii) < VariabLo(ii) Then
                        Cslv(ii) = VariabLo(ii)
                    End If
                End If
            Next ii

            'New trial solution is now in Cslv. calculate ch2
            ch2 = chi2(X, Y, Cslv)
            ' chi2 returns at least 1e15 when it contains a failed operand. The step is then
            ' undone, but ch2 stays large, so rho2 becomes large and the step is rejected unless
            ' DlsMuval exceeds it.
            If ch2 >= 1.0E+15 Then
                For ii = 1 To Nparm
                    BetaJ(ii) = 0
                    Cslv(ii) = C(ii)
                Next ii
            End If

            ' rho2 is only updated when ch2 exceeds Eps. Otherwise it keeps the previous ratio,
            ' which starts at 0. For example, a best of 2.0 and a trial of 1.0 give rho2 = 0.5.
            If ch2 > Eps Then rho2 = ch2 / EscBest0chi2

            Xrms = Abs(ch2 - EscBest0chi2)
            ' This is the relative change in chi2. The same example gives |1.0 - 2.0| / 2.0 = 0.5,
            ' which is compared with IterImproveV only on accepted steps.
            If ch2 > Eps Then Xrms = Xrms / EscBest0chi2

            If rho2 > DlsMuval Then
                Lambda = Lambda * maxlam  'increase damping
            Else
                If Abs(Xrms) < IterImproveV Then Nc = Nc + 1  'consecutive iterations with small improvement in Chi squared
                Lambda = Lambda / maxlam    'reduce damping factor for next iteration
                For ii = 1 To Nparm
                    C(ii) = Cslv(ii)
                Next ii
                EscBest0chi2 = ch2
            End If

            ' On iterations 0, 4, 8 and so on, if Lambda is unchanged since the last check, the
            ' scale factor shrinks by 5. Otherwise it is reset to DampScaleV. For example, with
            ' DampScaleV 10, one accept and one reject return Lambda to the same value, so maxlam
            ' becomes 2.
            If Niter Mod 4 = 0 Then
                If Lambdaprev = Lambda Then
                    maxlam = maxlam / 5
                Else
                    maxlam = DampScaleV
                End If
                Lambdaprev = Lambda
            End If
            Niter = Niter + 1

            ' Lets pending UI messages run, including the Esc button, before Esc_ON is checked.
            System.Windows.Forms.Application.DoEvents()

            'Esc 押下での中断を付加
            If Esc_ON = 1 Then
                Esc_ON = 0
                GoTo LOOP_EXIT1
            End If

            If LdrawOpt <> 0 Then
                LensDrawG.Activate()
                LensDrawG.TopMost = True
            End If

        Loop

        ' The final damping factor is stored so it can be shown or reused after a normal exit.
        DampEndV = Lambda

        If GEflag = 0 Then
            CObj(Me.Controls("LMexeButton")).Visible = True
            CObj(Me.Controls("EscButton")).Visible = False
        End If
        Exit Sub

LOOP_EXIT1:

        ' ch2 is recomputed from C, which holds the last accepted variables, not the last trial.
        InterruptQuit = 1
        ch2 = chi2(X, Y, C)
        OpeEndFmt = ch2
        DampEndV = Lambda
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub

    End Sub

    ''' <summary>
    ''' Operand values come from FunctM when DLSflag is 1, otherwise from Funct or Funct2 by
    ''' AspD3func. A value of at least 1e15 adds exactly 1e15. "HIB" counts only when the computed
    ''' value exceeds the target, "LOB" counts only when it falls below, and "DSP" never counts. All
    ''' other residuals are weighted and squared. For example, two operands with weight 1 and
    ''' residuals 3 and 4, with Noperand 2, give Sqrt(25 / 2) ≈ 3.54.
    ''' </summary>
    Private Function chi2(ByRef X(,) As Double, ByRef Y() As Double, _
                 ByRef C() As Double) As Double
        ' X, Y, C() as in LMNoLinearFit.
        ' Return the RMS measure of goodness of fit.

        Dim i As Short
        Dim resd As Double, Ytmp() As Double
        Dim resd1 As Double

        ReDim Ytmp(-1)
        If DLSflag = 1 Then
            FunctM(Ytmp, C, X)
        ElseIf AspD3func = 1 Then
            Funct(Ytmp, C, X)
        ElseIf AspD3func = 2 Then
            Funct2(Ytmp, C, X)
        End If

        resd = 0.0#
        For i = 1 To UBound(X)
            If Ytmp(i) >= 1.0E+15 Then
                resd1 = 1.0E+15
            Else
                If OpeTgtMode(i) = "HIB" And Ytmp(i) <= Y(i) Then
                    resd1 = 0
                ElseIf OpeTgtMode(i) = "HIB" And Ytmp(i) > Y(i) Then
                    resd1 = OpeWeight(i) * (Y(i) - Ytmp(i)) ^ 2
                ElseIf OpeTgtMode(i) = "LOB" And Y(i) <= Ytmp(i) Then
                    resd1 = 0
                ElseIf OpeTgtMode(i) = "LOB" And Y(i) > Ytmp(i) Then
                    resd1 = OpeWeight(i) * (Y(i) - Ytmp(i)) ^ 2
                ElseIf OpeTgtMode(i) = "DSP" Then
                    resd1 = 0
                Else
                    resd1 = OpeWeight(i) * (Y(i) - Ytmp(i)) ^ 2
                End If
            End If

            resd = resd + resd1

        Next i

        chi2 = Sqrt(resd / Noperand)
        Exit Function

    End Function

    ''' <summary>
    ''' Closes this dialog, the result window and Mout, and re-enables the main window.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        Me.Close()
        OptimHyouji.Close()
        Mout.Close()
        MIVIRO.Enabled = True
    End Sub

    ''' <summary>
    ''' The Up arrow moves focus to the first visible box among EscapeDtTBox, IterImproveBox and
    ''' MuValBox, in that order. The Left arrow moves focus to the run button.
    ''' </summary>
    Private Sub CloseButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CloseButton.KeyDown
        Dim eventKeyCode As Short = eventArgs.KeyCode
        Dim eventKeyData As Short = eventArgs.KeyData \ &H10000

        If eventKeyCode = System.Windows.Forms.Keys.Up Then
            If EscapeDtTBox.Visible = True Then
                EscapeDtTBox.Focus()
            ElseIf IterImproveBox.Visible = True Then
                IterImproveBox.Focus()
            Else
                MuValBox.Focus()
            End If

        ElseIf eventKeyCode = System.Windows.Forms.Keys.Left Then
            LMexeButton.Focus()
        End If

    End Sub

    Private Sub EscapeWsBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscapeWsBox.Click
        EscapeWsBox.SelectAll()
    End Sub

    ''' <summary>
    ''' The text on entry is saved in Tag so that Escape in KeyUp can restore it.
    ''' </summary>
    Private Sub EscapeWsBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EscapeWsBox.Enter
        EscapeWsBox.Tag = EscapeWsBox.Text
        EscapeWsBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up and Down move focus between neighbouring boxes, and every other key is marked handled.
    ''' </summary>
    Private Sub EscapeWsBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EscapeWsBox.KeyDown
        Dim eventKeyCode As Short = eventArgs.KeyCode
        Dim eventKeyData As Short = eventArgs.KeyData \ &H10000

        If eventKeyCode = System.Windows.Forms.Keys.Up Then
            EscHscaleBox.Focus()
        ElseIf eventKeyCode = System.Windows.Forms.Keys.Down Then
            EscWscaleBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Every key is consumed here, so typed characters reach the box only through InpFloat. Enter
    ''' normalizes the number instead.
    ''' </summary>
    Private Sub EscapeWsBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EscapeWsBox.KeyPress
        Dim eventKeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim strKey As String
        Dim XX As Double

        strKey = Chr(eventKeyAscii)

        If strKey = vbCr Then '改行キー

            Temptext = ""

            XX = Val(EscapeWsBox.Text)
            ' A value of 0 gives "0.000000". A nonzero magnitude of at least 1e5 or below 1e-5
            ' goes scientific, so 123456 gives "1.234560E+05". Others stay fixed, so 1.5 gives
            ' "1.500000".
            If XX = 0 Then
                EscapeWsBox.Text = VB6.Format(XX, "0.000000")
            ElseIf System.Math.Abs(XX) >= 100000 Or System.Math.Abs(XX) < 0.00001 Then
                EscapeWsBox.Text = VB6.Format(XX, "0.000000E+00")
            Else
                EscapeWsBox.Text = VB6.Format(XX, "0.000000")
            End If

            ' The "@" placeholders pad the text to 16 characters, right-aligned with leading
            ' spaces.
            EscapeWsBox.Text = VB6.Format(EscapeWsBox.Text, "@@@@@@@@@@@@@@@@")

            eventKeyAscii = 0

        Else

            InpFloat(EscapeWsBox, 16, strKey, 0)
            eventKeyAscii = 0

        End If

        eventArgs.KeyChar = Chr(eventKeyAscii)

        If eventKeyAscii = 0 Then
            eventArgs.Handled = True
            EscapeWsBox.SelectAll()
        End If

    End Sub

    Private Sub EscapeWsBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EscapeWsBox.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            EscapeWsBox.Text = CStr(EscapeWsBox.Tag)
            EscapeWsBox.SelectAll()
        End If
    End Sub

    Private Sub EscapeWsBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EscapeWsBox.Leave
        Dim TranDutyMAV As Double

        Temptext = ""

        ' Applies the same normalization as the Enter key, so the box holds formatted text even
        ' when focus leaves without Enter.
        TranDutyMAV = Val(EscapeWsBox.Text)
        If TranDutyMAV = 0 Then
            EscapeWsBox.Text = VB6.Format(TranDutyMAV, "0.000000")
        ElseIf System.Math.Abs(TranDutyMAV) >= 100000 Or System.Math.Abs(TranDutyMAV) < 0.00001 Then
            EscapeWsBox.Text = VB6.Format(TranDutyMAV, "0.000000E+00")
        Else
            EscapeWsBox.Text = VB6.Format(TranDutyMAV, "0.000000")
        End If
        EscapeWsBox.Text = VB6.Format(EscapeWsBox.Text, "@@@@@@@@@@@@@@@@")

    End Sub

    Private Sub DampScaleBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DampScaleBox.Click
        DampScaleBox.SelectAll()
    End Sub

    Private Sub DampScaleBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DampScaleBox.Enter
        ' Saves the text on entry, as the other boxes do, for restoring on Escape.
        DampScaleBox.Tag = DampScaleBox.Text
        DampScaleBox.SelectAll()
    End Sub

    Private Sub DampScaleBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DampScaleBox.KeyDown
        Dim eventKeyCode As Short = eventArgs.KeyCode
        Dim eventKeyData As Short = eventArgs.KeyData \ &H10000

        ' The Up arrow moves focus to DampIniBox and the Down arrow to MuValBox. Other keys are
        ' marked handled.
        If eventKeyCode = System.Windows.Forms.Keys.Up Then
            DampIniBox.Focus()
        ElseIf eventKeyCode = System.Windows.Forms.Keys.Down Then
            MuValBox.Focus()
        Else
            eventArgs.Handled = True
        End If

    End Sub

End Class
