' Runs the optimization from this dialog and handles keyboard entry in its setting boxes. The
' click handler first checks that the merit function, the variables and the wavelengths fit the
' run, and reads the iteration, damping and escape settings. It then locks the inputs and derives
' AbbeV for each surface from Rn. It copies each variable's current design value into VariabX and
' calls MinimizationLMP or GE_DLS according to GEflag, then unlocks the dialog and shows the
' finish message. The other handlers share one pattern: on Enter a box's text is saved in its Tag,
' Escape restores it, and pressing Enter or leaving the box rewrites the number in a fixed
' 16-character format.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class LevenMarqOptim
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナによって生成されたコード "
#End Region

    ''' <summary>
    ''' The mode flags are set before any check, so they stay set even when a check below ends the
    ''' click early.
    ''' </summary>
    Private Sub LMexeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LMexeButton.Click

        DLSflag = 1 'Leven_Machは1
        IoptimFlag = 0 '再開を不許可
        IoptimState = 3 'Leven_Mach rightafter Optimization.

        Call OperandSave()


        ' Ncc is reset for each surface in the AbbeV loop, so a surface that fails either test
        ' gets 0 rather than the previous surface's value.
        Dim Ncc As Double
        Dim ii, iv As Short
        Dim i1, ititle As String
        Dim j As Short

100:    If Noperand = 0 Then
            If Language = "ENG" Then
                MsgBox("No element defined, or Only DSP mode elemnt defined.", MsgBoxStyle.Critical)
            Else
                MsgBox("評価関数が設定されていません、または評価関数はDSPモードの要素だけで構成されています。", MsgBoxStyle.Critical)
            End If
            ' When there is nothing to optimize, the handler closes this dialog, OptimHyouji and
            ' Mout and re-enables MIVIRO; the setting checks further down keep the dialog open
            ' instead.
            Me.Close()
            OptimHyouji.Close()
            Mout.Close()
            MIVIRO.Enabled = True
            Exit Sub
        End If

102:    If Nvariab = 0 Then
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

        ' Both branches only change the message text; a trial or a registered user over MaxVariab
        ' is stopped the same way.
        If Nvariab > MaxVariab Then
            If TrialFlag = 1 Then '未登録版は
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


103:    For ii = 1 To Nvariab
104:        iv = jVariab(ii)
105:        If VariabType(ii) = "NV" And Nwave < 3 Then
                ' A single NV variable with fewer than 3 wavelengths stops the run, because its
                ' starting value comes from AbbeV, which is only computed from Rn columns 1 to 3
                ' when Nwave is at least 3.
                If Language = "ENG" Then
                    MsgBox("The number of wavelengths must be more than 3 for Variable NV.")
                Else
                    MsgBox("NVを変数とする場合は、波長数が 3以上 であることが必要です。")
                End If

                Me.Close()
                OptimHyouji.Close()
                Mout.Close()
                MIVIRO.Enabled = True
                Exit Sub
            End If
109:    Next ii


110:    RangeBox = "Variable With Bounds"
        ' Val reads only the leading number, so "12abc" gives 12, while empty or non-numeric text
        ' gives 0 and is rejected by the test below.
        DlsIterMaxV = Val(DlsIterMax.Text)

112:    If DlsIterMaxV <= 0 Then
            If Language = "ENG" Then
                MsgBox("Number of iterations must be larger than 0.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("逐次近似回数の最大値は正値が必要です。", MsgBoxStyle.OkOnly, AppName)
            End If
            ' No control has been locked yet at this point, so returning focus to the rejected box
            ' is enough for the user to correct it and click again.
            DlsIterMax.Focus()
            Exit Sub
        End If

116:    DampIniV = Val(DampIniBox.Text)
118:    If DampIniV <= 0 Then
            If Language = "ENG" Then
                MsgBox("Invalid value specified.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("正値が必要です。", MsgBoxStyle.OkOnly, AppName)
            End If
            DampIniBox.Focus()
            Exit Sub
        End If


120:    DampScaleV = Val(DampScaleBox.Text)
122:    If DampScaleV <= 0 Then
            If Language = "ENG" Then
                MsgBox("Invalid value specified.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("正値が必要です。", MsgBoxStyle.OkOnly, AppName)
            End If
            DampScaleBox.Focus()
            Exit Sub
        End If

124:    DlsMuval = Val(MuValBox.Text)
126:    If DlsMuval <= 0 Then
            If Language = "ENG" Then
                MsgBox("Invalid value specified.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("正値が必要です。", MsgBoxStyle.OkOnly, AppName)
            End If
            MuValBox.Focus()
            Exit Sub
        End If

128:    IterImproveV = Val(IterImproveBox.Text)
130:    If IterImproveV <= 0 Then
            If Language = "ENG" Then
                MsgBox("Invalid value specified.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("正値が必要です。", MsgBoxStyle.OkOnly, AppName)
            End If
            IterImproveBox.Focus()
            Exit Sub
        End If

        ' These step sizes are reset to fixed values on every run.
        Diff_Variab = 0.5
        Diff_Cv = 0.001 'CVの単位4π/mm
        Diff_Th = 0.001
        Diff_Conic = 0.001
        Diff_Coef = 0.0000001 'Aspheric coefficientのdefault値
        ' Each aspheric order's step is 1000 times smaller than the one before: 1e-7 gives 1e-10
        ' for AD, then 1e-13, 1e-16 and 1e-19 for AG.
        Diff_Ad = Diff_Coef * 0.001 'ASP 4th order coefficient
        Diff_Ae = Diff_Ad * 0.001 'ASP 6th order coefficient
        Diff_Af = Diff_Ae * 0.001 'ASP 8th order coefficient
        Diff_Ag = Diff_Af * 0.001 'ASP 10th order coefficient
        Diff_N1 = 0.0001
        Diff_NV = 0.1

        ' The escape settings are read and checked only for a global run; when GEflag is 0 their
        ' globals keep whatever values they already hold.
        If GEflag = 1 Then 'グローバル最適化の場合
            EscIterMaxV = Val(EscIterMaxBox.Text)

121:        If EscIterMaxV <= 0 Then
                If Language = "ENG" Then
                    MsgBox("Number of 'Escape Trials' must be lager than 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("エスケープ試行回数の最大値は正値が必要です。", MsgBoxStyle.OkOnly, AppName)
                End If
                EscIterMaxBox.Focus()
                Exit Sub
            End If

            EscapeHsV = Val(EscapeHsBox.Text)
125:        If EscapeHsV <= 0 Then
                If Language = "ENG" Then
                    MsgBox("Initial value of 'H' must be larger than 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("エスケープ関数の高さHの初期値は正値が必要です。", MsgBoxStyle.OkOnly, AppName)

                End If
                EscapeHsBox.Focus()
                Exit Sub
            End If

            EscHscaleV = Val(EscHscaleBox.Text)
129:        If EscHscaleV <= 0 Then
                If Language = "ENG" Then
                    MsgBox("Scaling factor of 'H' must be larger than 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("エスケープ関数の高さHのスケーリング乗数は正値が必要です。", MsgBoxStyle.OkOnly, AppName)

                End If
                EscHscaleBox.Focus()
                Exit Sub
            End If

            EscapeWsV = Val(EscapeWsBox.Text)
131:        If EscapeWsV <= 0 Then
                If Language = "ENG" Then
                    MsgBox("Initial value of 'W' must be larger than 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("エスケープ関数の幅Wの初期値は正値が必要です。", MsgBoxStyle.OkOnly, AppName)

                End If
                EscapeWsBox.Focus()
                Exit Sub
            End If

            EscWscaleV = Val(EscWscaleBox.Text)
133:        If EscWscaleV <= 0 Then
                If Language = "ENG" Then
                    MsgBox("Scaling factor of 'W' must be larger than 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("エスケープ関数の高さWのスケーリング乗数は正値が必要です。", MsgBoxStyle.OkOnly, AppName)

                End If
                EscWscaleBox.Focus()
                Exit Sub
            End If

            EscapeDtTV = Val(EscapeDtTBox.Text)

139:        If EscapeDtTV <= 0 Then
                If Language = "ENG" Then
                    MsgBox("Threshold of distance from local solution must be larger than 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("解距離の閾値は正値が必要です。", MsgBoxStyle.OkOnly, AppName)

                End If
                EscapeDtTBox.Focus()
                Exit Sub
            End If
        End If 'グローバル最適化の場合の項目入力

        OptimHyouji.Enabled = False

        ' The whole form is disabled while the inputs are locked one by one; it is enabled again
        ' just before the run.
        Me.Enabled = False
        EscButton.Enabled = True
        DlsIterMax.Enabled = False
        DampIniBox.Enabled = False
        DampScaleBox.Enabled = False
        MuValBox.Enabled = False
        IterImproveBox.Enabled = False
        EscIterMaxBox.Enabled = False
        EscapeHsBox.Enabled = False
        EscHscaleBox.Enabled = False
        EscapeWsBox.Enabled = False
        EscWscaleBox.Enabled = False
        EscapeDtTBox.Enabled = False
        Frame1.Enabled = False
        _LDrawButton_0.Enabled = False
        _LdrawButton_1.Enabled = False
        MainMenu1.Enabled = False
        ' Hiding the control box removes the title-bar close button for the duration of the run.
        ControlBox = False 'OFF

        'Ncの代入
        If Nwave >= 3 Then
149:        For j = 1 To Msurf
                ' AbbeV = (|n1| - 1) / (|n2| - |n3|), for example (1.5168 - 1) / (1.5224 - 1.5143)
                ' ≈ 63.8. It stays 0 when |n1| is at most 1e-5 or n2 equals n3. With fewer than 3
                ' wavelengths the loop is skipped and AbbeV keeps its earlier values.
                Ncc = 0.0
150:            If Math.Abs(Rn(j, 1)) > 0.00001 Then
151:                If Rn(j, 2) <> Rn(j, 3) Then
155:                    Ncc = (Math.Abs(Rn(j, 1)) - 1.0) / (Math.Abs(Rn(j, 2)) - Math.Abs(Rn(j, 3)))
157:                End If
                End If

159:            AbbeV(j) = Ncc
161:        Next j
        End If

163:    For ii = 1 To Nvariab
            ' iv is the surface index of the variable. A type not matched below leaves VariabX(ii)
            ' unchanged, and NV must be loaded after the AbbeV loop above.
            iv = jVariab(ii)
            ititle = VariabType(ii)
            Select Case ititle
                Case "CV"
167:                VariabX(ii) = cv(iv)
                Case "TH"
                    VariabX(ii) = Th(iv)
                Case "CC"
                    VariabX(ii) = Conic(iv)
                Case "AD"
                    VariabX(ii) = ASPV(iv, 1)
                Case "AE"
                    VariabX(ii) = ASPV(iv, 2)
                Case "AF"
                    VariabX(ii) = ASPV(iv, 3)
                Case "AG"
                    VariabX(ii) = ASPV(iv, 4)
                Case "N1"
                    VariabX(ii) = Rn(iv, 1)
                Case "NV"
                    VariabX(ii) = AbbeV(iv)

            End Select
200:    Next ii


202:    RangeBox = "Leven-marquart"

        ' The message is shown in blue under a wait cursor while the minimizer prepares.
        If Language = "ENG" Then
            i1 = "Pre Processing"
        Else
            i1 = "実行の前処理を行っています"
        End If

205:    Label_msg.ForeColor = System.Drawing.Color.Blue
        Label_msg.Text = i1


207:    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The form is enabled again with its inputs still locked, leaving EscButton usable during
        ' the run; CloseButton is disabled on the next line.
        Me.Enabled = True
211:    CloseButton.Enabled = False


        EscIterSave = 0 'グローバル最適化の関数計算回数リセット


        If GEflag = 0 Then 'LdrawOptは1ならば両面レンズとほぼ同様なに面の面形状と物体距離を独立に動かす。
            '0なら物体距離を動かさない。NAVEを動かさない
            LdrawOpt = 1
215:        Call MinimizationLMP()
        ElseIf GEflag = 1 Then
            ' 0 is the default, so it stays when neither drawing option is checked. A GEflag other
            ' than 0 or 1 runs neither minimizer.
            LdrawOpt = 0
            If _LdrawButton_1.Checked = True Then
                LdrawOpt = 0
            ElseIf _LDrawButton_0.Checked = True Then
                LdrawOpt = 1
            End If

218:        Call GE_DLS()
        End If
        ' A cancelled plain run closes this dialog, and its FormClosed has already given the main
        ' window and the lens drawing back.
        If IsDisposed Then Exit Sub

223:    CloseButton.Enabled = True


        ' Setting TopMost on and then off brings the lens drawing to the front without leaving it
        ' pinned there.
        LensDrawG.TopMost = True
        LensDrawG.TopMost = False


        OptimHyouji.Enabled = True

        ' Every control locked before the run is unlocked again, including the escape boxes when
        ' GEflag is 0.
        EscButton.Enabled = True
        DlsIterMax.Enabled = True
        DampIniBox.Enabled = True
        DampScaleBox.Enabled = True
        MuValBox.Enabled = True
        IterImproveBox.Enabled = True
        EscIterMaxBox.Enabled = True

        EscapeHsBox.Enabled = True
        EscHscaleBox.Enabled = True
        EscapeWsBox.Enabled = True
        EscWscaleBox.Enabled = True
        EscapeDtTBox.Enabled = True
        Frame1.Enabled = True
        _LDrawButton_0.Enabled = True
        _LdrawButton_1.Enabled = True

        CloseButton.Enabled = True


        MainMenu1.Enabled = True
        ControlBox = True



        Me.Enabled = True
        ' MIVIRO stays disabled after the run. This dialog and OptimHyouji are made its owned
        ' windows, so they stay above it; the later repeat of this line keeps it disabled after
        ' the calls between.
        MIVIRO.Enabled = False


        Me.Owner = MIVIRO

        OptimHyouji.Owner = MIVIRO

        LensDrawG.TopMost = True

        ' Shows the result from whatever FinishStatus and FinishMessage hold when the run returns.
        Call MessageLabel(FinishStatus, FinishMessage)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' Moves the grid's current cell to column LDcol, row LDrow.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow)

        OptimHyouji.TopMost = True

        MIVIRO.Enabled = False

    End Sub

    ''' <summary>
    ''' Right arrow moves focus to CloseButton.
    ''' </summary>
    Private Sub LMexeButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles LMexeButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Right Then CloseButton.Focus()
        ' On Up, focus goes to the lowest input box that is visible, which depends on
        ' whether the escape settings are shown.
        If KeyCode = System.Windows.Forms.Keys.Up Then 'Up

            ' EscapeDtTBox is checked first because, when shown, it is the last box in the column.
            If EscapeDtTBox.Visible = True Then
                EscapeDtTBox.Focus()
            Else
                If IterImproveBox.Visible = True Then
                    IterImproveBox.Focus()
                Else
                    MuValBox.Focus()
                End If
            End If

        End If
    End Sub


    ''' <summary>
    ''' Although named for Diff_NV, this handler and those below it up to DlsIterMax work on
    ''' EscWscaleBox; a click selects its whole text.
    ''' </summary>
    Private Sub Diff_NVBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EscWscaleBox.SelectAll()
    End Sub

    ''' <summary>
    ''' The text at entry is kept in Tag so that Escape in the KeyUp handler can restore it.
    ''' </summary>
    Private Sub Diff_NVBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EscWscaleBox.Tag = EscWscaleBox.Text
        EscWscaleBox.SelectAll()
    End Sub

    Private Sub Diff_NVBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Every key other than Up and Down is marked handled.
        If KeyCode = System.Windows.Forms.Keys.Up Then EscapeDtTBox.Focus()
        ' Down moves focus to the run button and Up goes back to EscapeDtTBox.
        If KeyCode = System.Windows.Forms.Keys.Down Then LMexeButton.Focus()
        If KeyCode <> System.Windows.Forms.Keys.Up And KeyCode <> System.Windows.Forms.Keys.Down Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Enter reformats the value. Any other key is passed to InpFloat with width 16 and then
    ''' swallowed, so the box only changes through InpFloat.
    ''' </summary>
    Private Sub NVScopeBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Temp As Double
        Dim KeyAsciiChar As String = Chr(KeyAscii)

        If KeyAsciiChar = Chr(13) Then
            TempText = ""
            Temp = Val(EscWscaleBox.Text)
            ' Zero is tested first; otherwise it would fall into the below-1e-5 branch and be
            ' written in exponent form.
            If Temp = 0.0# Then
                EscWscaleBox.Text = VB6.Format(Temp, "0.000000")
            ElseIf Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
                ' Values of 100000 or more, or below 1e-5, use exponent form: 250000 becomes
                ' "2.500000E+05" and 0.000002 becomes "2.000000E-06", while 0.5 becomes
                ' "0.500000".
                EscWscaleBox.Text = VB6.Format(Temp, "0.000000E+00")
            Else
                EscWscaleBox.Text = VB6.Format(Temp, "0.000000")
            End If
            ' Sixteen @ placeholders pad the text on the left with spaces to 16 characters,
            ' right-aligning the number.
            EscWscaleBox.Text = VB6.Format(EscWscaleBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            Call InpFloat(EscWscaleBox, 16, KeyAsciiChar, 0) '入力文字列の表示
            KeyAscii = 0
        End If

        ' KeyAscii is 0 in both branches, so every key press is marked handled and the text is
        ' selected again.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            EscWscaleBox.SelectAll()
        End If
    End Sub

    Private Sub NVScopeBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        'ESCキーを読む。
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Escape puts back the text saved in Tag when the box was entered.
            EscWscaleBox.Text = CStr(EscWscaleBox.Tag)
            EscWscaleBox.SelectAll()
        End If
    End Sub

    Private Sub NVScopeBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Temp As Double

        ' Leaving the box gives the same number format as pressing Enter.
        TempText = ""
        Temp = Val(EscWscaleBox.Text)
        If Temp = 0.0# Then
            EscWscaleBox.Text = VB6.Format(Temp, "0.000000")
        ElseIf Math.Abs(Temp) >= 100000.0# Or Math.Abs(Temp) < 0.00001 Then
            EscWscaleBox.Text = VB6.Format(Temp, "0.000000E+00")
        Else
            EscWscaleBox.Text = VB6.Format(Temp, "0.000000")
        End If
        EscWscaleBox.Text = VB6.Format(EscWscaleBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' A click selects the whole text so that typing replaces it.
    ''' </summary>
    Private Sub DlsIterMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DlsIterMax.Click
        DlsIterMax.SelectAll()
    End Sub

    Private Sub DlsIterMax_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DlsIterMax.Enter
        ' The entry text is saved in Tag, as for the other boxes.
        DlsIterMax.Tag = DlsIterMax.Text
        DlsIterMax.SelectAll()
    End Sub

    Private Sub DlsIterMax_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DlsIterMax.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Down moves to the damping box. Up is neither moved nor marked handled here.
        If KeyCode = System.Windows.Forms.Keys.Down Then
            'カーソルを一つ下のボックスに移す。
            DampIniBox.Focus()
        End If

        ' Suppresses every other key, including digits, in this box's KeyDown.
        If KeyCode <> System.Windows.Forms.Keys.Up And KeyCode <> System.Windows.Forms.Keys.Down Then
            eventArgs.Handled = True
        End If
    End Sub
End Class
