' Runs the optimization when the Run button is pressed, and gives arrow-key movement and
' select-all behaviour to the NV scope box. The click handler checks the operands, the variable
' count and the escape settings. It reads the scope boxes and turns each variable's current lens
' value into a start value with lower and upper bounds in the shared arrays VariabX, VariabLoT and
' VariabUpT. It then locks the dialog's inputs and calls Minimization1 or GE_NMS, depending on
' GEflag. When that call returns, it unlocks the inputs and reports the finish status. The checks
' must all pass before anything is disabled, so an early exit leaves the dialog usable.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class NelderMeadOptim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps run in a fixed order: reset flags, save operands, validate, read scopes, compute Abbe
    ''' values, build bounds, run the minimizer, then restore the UI. The bounds loop reads AbbeV,
    ''' so the Abbe step must come before it.
    ''' </summary>
    Private Sub NMexeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NMexeButton.Click
        Dim Is_Renamed As Short
        Dim Xsave, Sinscope As Double
        Dim jV As Short
        Dim Ab As Double

        ' These flags and the state value are set before OperandSave and before any check, so they
        ' are already set even when a check below exits.
        DLSflag = 0
        IoptimFlag = 0
        IoptimState = 3
        OperandSave()
        ' Noperand is tested only after OperandSave has run, so the test sees the operand list as
        ' just saved.
        If Noperand = 0 Then
            If Language = "ENG" Then
                MsgBox("No element defined, or Only DSP mode elemnt defined.", MsgBoxStyle.Critical)
            Else
                MsgBox("評価関数が設定されていません、または評価関数はDSPモードの要素だけで構成されています。", MsgBoxStyle.Critical)
            End If
            ' Every early exit closes the output windows and re-enables MIVIRO. MIVIRO was disabled when
            ' this dialog opened, and without this the main window would stay locked.
            Me.Close()
            OptimHyouji.Close()
            Mout.Close()
            MIVIRO.Enabled = True
            Exit Sub
        End If
        If Nvariab = 0 Then
            If Language = "ENG" Then
                MsgBox("No Variable defined.", MsgBoxStyle.Critical)
            Else
                MsgBox("変数が設定されていません", MsgBoxStyle.Critical)
            End If
            Me.Close()
            OptimHyouji.Close()
            Mout.Close()
            MIVIRO.Enabled = True
            Exit Sub
        End If

        ' Every NV variable needs at least three wavelengths, because its start value comes from
        ' AbbeV, which is built from Rn columns 1 to 3 below.
        For Is_Renamed = 1 To Nvariab
            jV = jVariab(Is_Renamed)
            If VariabType(Is_Renamed) = "NV" And Nwave < 3 Then
                If Language = "ENG" Then
                    MsgBox("The number of wavelengths must be more than 3 for Variable NV.", MsgBoxStyle.OkOnly)
                Else
                    MsgBox("NVを変数とする場合は、波長数が 3以上 であることが必要です。", MsgBoxStyle.OkOnly)
                End If
                Me.Close()
                OptimHyouji.Close()
                Mout.Close()
                MIVIRO.Enabled = True
                Exit Sub
            End If
        Next Is_Renamed
        ' TrialFlag only changes the wording of the message. Either way the run is refused and the
        ' windows are closed.
        If Nvariab > MaxVariab Then
            If TrialFlag = 1 Then
                If Language = "ENG" Then
                    MsgBox("Number of variables exceeds the limit for unregistered user.", MsgBoxStyle.Critical)
                Else
                    MsgBox("変数の数が未登録版の制限値（" & VB6.Format(MaxVariab, "0") & ")を超えています）", MsgBoxStyle.Critical)
                End If
            Else
                If Language = "ENG" Then
                    MsgBox("Number of variables exceeds the limit.", MsgBoxStyle.Critical)
                Else
                    MsgBox("変数の数が制限値（" & MaxVariab.ToString("0") & "を超えています）", MsgBoxStyle.Critical)
                End If
            End If
            Me.Close()
            OptimHyouji.Close()
            Mout.Close()
            MIVIRO.Enabled = True
            Exit Sub
        End If

        NMinterface.RangeBox = "Variable With Bounds"

        ' Val takes the leading number of the text and gives 0 when there is none. A scope of 0
        ' makes the fallback box for a near-zero value collapse to that value.
        VariabScope = Val(VariScopeBox.Text)
        CvScope = Val(CvScopeBox.Text)
        ThScope = Val(ThScopeBox.Text)
        ConicScope = Val(ConicScopeBox.Text)
        CoefScope = Val(CoefScopeBox.Text)
        AdScope = Val(CoefScopeBox.Text)
        ' Each higher aspheric term falls back to a thousandth of the term before it. For example,
        ' AdScope 0.001 gives AeScope 1e-6, AfScope 1e-9 and AgScope 1e-12.
        AeScope = AdScope * 0.001
        AfScope = AeScope * 0.001
        AgScope = AfScope * 0.001
        N1scope = Val(N1ScopeBox.Text)
        NVscope = Val(NVScopeBox.Text)
        ' The escape settings are checked only when GEflag is 1. A failure puts focus on the bad
        ' box and returns. Unlike the exits above, it leaves the dialog and the other windows
        ' open, so the user can correct the value and press Run again.
        If GEflag = 1 Then
            ' CShort raises an overflow exception when the number is outside the Short range.
            EscIterMaxV = CShort(Val(EscIterMaxBox.Text))
            If EscIterMaxV <= 0 Then
                If Language = "ENG" Then
                    MsgBox("Number of 'Escape Trials' must be lager than 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("エスケープ試行回数の最大値は正値が必要です。", MsgBoxStyle.OkOnly, AppName)
                End If
                EscIterMaxBox.Focus() : Exit Sub
            End If
            EscapeHsV = Val(EscapeHsBox.Text)
            If EscapeHsV <= 0.0# Then
                If Language = "ENG" Then
                    MsgBox("Initial value of 'H' must be larger than 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("エスケープ関数の高さHの初期値は正値が必要です。", MsgBoxStyle.OkOnly, AppName)
                End If
                EscapeHsBox.Focus() : Exit Sub
            End If
            EscHscaleV = Val(EscHscaleBox.Text)
            If EscHscaleV <= 0.0# Then
                If Language = "ENG" Then
                    MsgBox("Scaling factor of 'H' must be larger than 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("エスケープ関数の高さHのスケーリング乗数は正値が必要です。", MsgBoxStyle.OkOnly, AppName)
                End If
                EscHscaleBox.Focus() : Exit Sub
            End If
            EscapeWsV = Val(EscapeWsBox.Text)
            If EscapeWsV <= 0.0# Then
                If Language = "ENG" Then
                    MsgBox("Initial value of 'W' must be larger than 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("エスケープ関数の幅Wの初期値は正値が必要です。", MsgBoxStyle.OkOnly, AppName)
                End If
                EscapeWsBox.Focus() : Exit Sub
            End If
            EscWscaleV = Val(EscWscaleBox.Text)
            If EscWscaleV <= 0.0# Then
                If Language = "ENG" Then
                    MsgBox("Scaling factor of 'W' must be larger than 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("エスケープ関数の高さWのスケーリング乗数は正値が必要です。", MsgBoxStyle.OkOnly, AppName)
                End If
                EscWscaleBox.Focus() : Exit Sub
            End If
            ' エスケープ関数をのせるための作業域への値の転送
            EscapeDtTV = Val(EscapeDtTBox.Text)
            If EscapeDtTV <= 0.0# Then
                If Language = "ENG" Then
                    MsgBox("Threshold of distance from local solution must be larger than 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("解距離の閾値は正値が必要です。", MsgBoxStyle.OkOnly, AppName)
                End If
                EscapeDtTBox.Focus() : Exit Sub
            End If
        End If
        ' The inputs are locked for the run. EscButton is the one control set to enabled here.
        MIVIRO.Enabled = False
        OptimHyouji.Enabled = False
        Me.Enabled = False
        EscButton.Enabled = True
        TextBox_Iters.Enabled = False
        VariScopeBox.Enabled = False
        CvScopeBox.Enabled = False
        ThScopeBox.Enabled = False
        ConicScopeBox.Enabled = False
        CoefScopeBox.Enabled = False
        N1ScopeBox.Enabled = False
        NVScopeBox.Enabled = False
        Frame1.Enabled = False

        RanButton.Item(0).Enabled = False
        RanButton.Item(1).Enabled = False
        CloseButton.Enabled = False
        MainMenu1.Enabled = False

        ' Hiding the control box removes the title-bar close button while the run is in progress.
        ControlBox = False
        ' With three or more wavelengths, each surface gets AbbeV = (|n1| - 1) / (|n2| - |n3|). A
        ' surface stays at 0 when n1 is within 1e-5 of 1, or when n2 equals n3, which also avoids
        ' dividing by zero.
        If Nwave >= 3 Then
            ' Set AbbeV values for a few waves.
            For jV = 1 To Msurf : Ab = 0.0#
                If Math.Abs(Rn(jV, 1) - 1.0#) > 0.00001 Then
                    ' Example: n1 = 1.5168, n2 = 1.52238 and n3 = 1.51432 give 0.5168 / 0.00806,
                    ' which is about 64.12.
                    If Rn(jV, 2) <> Rn(jV, 3) Then Ab = (Math.Abs(Rn(jV, 1)) - 1.0#) / (Math.Abs(Rn(jV, 2)) - Math.Abs(Rn(jV, 3)))
                End If
                AbbeV(jV) = Ab : Next
        End If
        ' For each variable, the start value is copied into VariabX. The box is the start value
        ' plus or minus Sinscope. This box is then clipped by the user bounds whenever the user
        ' bounds are not both zero.
        For Is_Renamed = 1 To Nvariab
            jV = jVariab(Is_Renamed)
            ' Set Lower and Upper Boundary
            If VariabType(Is_Renamed) = "CV" Then
                VariabX(Is_Renamed) = cv(jV)
                VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                ' Sinscope is relative to the value. For example, cv = 0.02 with VariabScope 0.1
                ' gives a box of 0.018 to 0.022. A value within 1e-5 of zero would give an almost
                ' empty box, so CvScope is used instead as a fixed half-width.
                Xsave = cv(jV) : Sinscope = Math.Abs(Xsave) * VariabScope
                If Math.Abs(Xsave) <= 0.00001 Then Sinscope = CvScope
                VariabLoT(Is_Renamed) = Xsave - Sinscope
                VariabUpT(Is_Renamed) = Xsave + Sinscope
                ' If both user bounds are 0, the variable has no user limit. If either one is
                ' nonzero, both are applied, so a zero in the other bound acts as a real limit.
                ' For example, Lo = 0 and Up = 5 clip the box 0.018 to 0.022 to 0.018 to 0.022,
                ' but a box of -0.5 to 0.5 becomes 0 to 0.5.
                If VariabLo(Is_Renamed) <> 0.0# Or VariabUp(Is_Renamed) <> 0.0# Then
                    If VariabLoT(Is_Renamed) < VariabLo(Is_Renamed) Then VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                    If VariabUp(Is_Renamed) < VariabUpT(Is_Renamed) Then VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                End If
            ElseIf VariabType(Is_Renamed) = "TH" Then
                VariabX(Is_Renamed) = th(jV)
                VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                Xsave = th(jV) : Sinscope = Math.Abs(Xsave) * VariabScope
                If Math.Abs(Xsave) <= 0.00001 Then Sinscope = ThScope
                VariabLoT(Is_Renamed) = Xsave - Sinscope
                VariabUpT(Is_Renamed) = Xsave + Sinscope
                If VariabLo(Is_Renamed) <> 0.0# Or VariabUp(Is_Renamed) <> 0.0# Then
                    If VariabLoT(Is_Renamed) < VariabLo(Is_Renamed) Then VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                    If VariabUp(Is_Renamed) < VariabUpT(Is_Renamed) Then VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                End If
            ElseIf VariabType(Is_Renamed) = "CC" Then
                VariabX(Is_Renamed) = conic(jV)
                VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                Xsave = conic(jV) : Sinscope = Math.Abs(Xsave) * VariabScope
                If Math.Abs(Xsave) <= 0.00001 Then Sinscope = ConicScope
                VariabLoT(Is_Renamed) = Xsave - Sinscope
                VariabUpT(Is_Renamed) = Xsave + Sinscope
                If VariabLo(Is_Renamed) <> 0.0# Or VariabUp(Is_Renamed) <> 0.0# Then
                    If VariabLoT(Is_Renamed) < VariabLo(Is_Renamed) Then VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                    If VariabUp(Is_Renamed) < VariabUpT(Is_Renamed) Then VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                End If
            ElseIf VariabType(Is_Renamed) = "AD" Then
                VariabX(Is_Renamed) = ASPV(jV, 1)
                VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                Xsave = ASPV(jV, 1) : Sinscope = Math.Abs(Xsave) * VariabScope
                If Math.Abs(Xsave) <= 0.00001 Then Sinscope = AdScope
                VariabLoT(Is_Renamed) = Xsave - Sinscope
                VariabUpT(Is_Renamed) = Xsave + Sinscope
                If VariabLo(Is_Renamed) <> 0.0# Or VariabUp(Is_Renamed) <> 0.0# Then
                    If VariabLoT(Is_Renamed) < VariabLo(Is_Renamed) Then VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                    If VariabUp(Is_Renamed) < VariabUpT(Is_Renamed) Then VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                End If
            ElseIf VariabType(Is_Renamed) = "AE" Then
                VariabX(Is_Renamed) = ASPV(jV, 2)
                VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                Xsave = ASPV(jV, 2) : Sinscope = Math.Abs(Xsave) * VariabScope
                If Math.Abs(Xsave) <= 0.00001 Then Sinscope = AeScope
                VariabLoT(Is_Renamed) = Xsave - Sinscope
                VariabUpT(Is_Renamed) = Xsave + Sinscope
                If VariabLo(Is_Renamed) <> 0.0# Or VariabUp(Is_Renamed) <> 0.0# Then
                    If VariabLoT(Is_Renamed) < VariabLo(Is_Renamed) Then VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                    If VariabUp(Is_Renamed) < VariabUpT(Is_Renamed) Then VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                End If
            ElseIf VariabType(Is_Renamed) = "AF" Then
                VariabX(Is_Renamed) = ASPV(jV, 3)
                VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                Xsave = ASPV(jV, 3) : Sinscope = Math.Abs(Xsave) * VariabScope
                If Math.Abs(Xsave) <= 0.00001 Then Sinscope = AfScope
                VariabLoT(Is_Renamed) = Xsave - Sinscope
                VariabUpT(Is_Renamed) = Xsave + Sinscope
                If VariabLo(Is_Renamed) <> 0.0# Or VariabUp(Is_Renamed) <> 0.0# Then
                    If VariabLoT(Is_Renamed) < VariabLo(Is_Renamed) Then VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                    If VariabUp(Is_Renamed) < VariabUpT(Is_Renamed) Then VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                End If
            ElseIf VariabType(Is_Renamed) = "AG" Then
                VariabX(Is_Renamed) = ASPV(jV, 4)
                VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                Xsave = ASPV(jV, 4) : Sinscope = Math.Abs(Xsave) * VariabScope
                If Math.Abs(Xsave) <= 0.00001 Then Sinscope = AgScope
                VariabLoT(Is_Renamed) = Xsave - Sinscope
                VariabUpT(Is_Renamed) = Xsave + Sinscope
                If VariabLo(Is_Renamed) <> 0.0# Or VariabUp(Is_Renamed) <> 0.0# Then
                    If VariabLoT(Is_Renamed) < VariabLo(Is_Renamed) Then VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                    If VariabUp(Is_Renamed) < VariabUpT(Is_Renamed) Then VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                End If
            ElseIf VariabType(Is_Renamed) = "N1" Then
                VariabX(Is_Renamed) = Rn(jV, 1)
                VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                ' Refractive index variables use only the fixed N1scope half-width, with no
                ' relative part, so a box such as 1.5168 plus or minus 0.05 does not depend on the
                ' size of the index.
                Xsave = Rn(jV, 1) : Sinscope = N1scope
                VariabLoT(Is_Renamed) = Xsave - Sinscope
                VariabUpT(Is_Renamed) = Xsave + Sinscope
                If VariabLo(Is_Renamed) <> 0.0# Or VariabUp(Is_Renamed) <> 0.0# Then
                    If VariabLoT(Is_Renamed) < VariabLo(Is_Renamed) Then VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                    If VariabUp(Is_Renamed) < VariabUpT(Is_Renamed) Then VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                End If
            ElseIf VariabType(Is_Renamed) = "NV" Then
                VariabX(Is_Renamed) = AbbeV(jV)
                VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                ' The start value is the AbbeV computed above. The earlier NV check means this
                ' branch is reached only when Nwave is 3 or more, so AbbeV has been filled.
                Xsave = AbbeV(jV) : Sinscope = NVscope
                VariabLoT(Is_Renamed) = Xsave - Sinscope
                VariabUpT(Is_Renamed) = Xsave + Sinscope
                If VariabLo(Is_Renamed) <> 0.0# Or VariabUp(Is_Renamed) <> 0.0# Then
                    If VariabLoT(Is_Renamed) < VariabLo(Is_Renamed) Then VariabLoT(Is_Renamed) = VariabLo(Is_Renamed)
                    If VariabUp(Is_Renamed) < VariabUpT(Is_Renamed) Then VariabUpT(Is_Renamed) = VariabUp(Is_Renamed)
                End If
            End If
        Next Is_Renamed


        '! ---------------------------------------------------
        '!  NelderMead
        '! ---------------------------------------------------
        NMinterface.RangeBox = "Nelder-Mead"

        Dim Message As String

        If Language = "ENG" Then
            Message = "Pre Processing"
        Else
            Message = "実行の前処理を行っています"
        End If
        ' The code -1 goes with the pre-processing text. The final call below passes FinishStatus
        ' instead.
        MessageLabel(-1, Message)

        Dim Ran As Double
        ' In VB, Rnd called with a negative argument reseeds the generator from that argument.
        ' This option therefore starts every run from the same random sequence. The other option
        ' carries on from the current sequence.
        If RanButton.Item(0).Checked Then
            Ran = -5.0#
            Rnd(CSng(Ran))
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The form is enabled again, but its inputs stay individually disabled. EscButton, which
        ' was left enabled, can therefore still be clicked during the run.
        Me.Enabled = True
        CloseButton.Enabled = False
        ' EscIterSave is cleared before each run. GEflag chooses GE_NMS, the variant with the
        ' escape settings checked above, or plain Minimization1.
        EscIterSave = 0
        If GEflag = 0 Then
            Minimization1()
        Else
            GE_NMS()
        End If
        CloseButton.Enabled = True

        ' The dialog and OptimHyouji get their inputs back. MIVIRO itself is left disabled here.
        MIVIRO.Enabled = False
        OptimHyouji.Enabled = True
        Me.Enabled = True
        TextBox_Iters.Enabled = True
        VariScopeBox.Enabled = True
        CvScopeBox.Enabled = True
        ThScopeBox.Enabled = True
        ConicScopeBox.Enabled = True
        CoefScopeBox.Enabled = True
        N1ScopeBox.Enabled = True
        NVScopeBox.Enabled = True
        Frame1.Enabled = True

        RanButton.Item(0).Enabled = True
        RanButton.Item(1).Enabled = True
        CloseButton.Enabled = True
        EscButton.Enabled = True
        CloseButton.Enabled = True
        MainMenu1.Enabled = True

        ControlBox = True
        ' Both dialogs are made owned by MIVIRO again. LensDrawG and OptimHyouji are set topmost,
        ' so they stay in view after the run.
        Me.Owner = MIVIRO
        OptimHyouji.Owner = MIVIRO
        LensDrawG.TopMost = True
        ' FinishStatus and FinishMessage are not set in this handler. The label shows whatever
        ' values they hold when the minimizer returns.
        Call MessageLabel(FinishStatus, FinishMessage)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' The lens grid's current cell is moved back to the column and row held in LDcol and
        ' LDrow.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
        OptimHyouji.TopMost = True

    End Sub

    ''' <summary>
    ''' Right moves focus to CloseButton, and Up moves it to the last escape box. Other keys pass
    ''' through.
    ''' </summary>
    Private Sub NMexeButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NMexeButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Right Then
            CloseButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            EscapeDtTBox.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Selecting all the text on a click means that typing replaces the whole value.
    ''' </summary>
    Private Sub NVScopeBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NVScopeBox.Click
        NVScopeBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Tag keeps the text as it stood when focus arrived.
    ''' </summary>
    Private Sub NVScopeBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NVScopeBox.Enter
        NVScopeBox.Tag = NVScopeBox.Text
        NVScopeBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up goes back to N1ScopeBox. Down goes to whichever random option is checked, so focus lands
    ''' on the current choice. Every other key is marked as handled.
    ''' </summary>
    Private Sub NVScopeBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NVScopeBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            N1ScopeBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            If RanButton.Item(0).Checked Then
                RanButton.Item(0).Focus()
            Else
                RanButton.Item(1).Focus()
            End If
        Else
            eventArgs.Handled = True
        End If
    End Sub


End Class
