' Event handlers for the optimization settings dialog. Load saves the current state to a backup
' file, builds the optimization tables, and lays out and labels the controls for DLS mode or
' Global Explorer mode (by GEflag and Language), then disables the main window. Activated and
' Shown fill every box from the stored values with one shared number layout: six decimals,
' exponent form for magnitudes of 100000 or more or below 0.00001, right-aligned in 16 characters.
' The damping scale box re-applies that layout on Enter and on leaving, and Escape restores its
' Tag text. Closing saves the dialog's offset from the main window, re-enables that window and
' closes the history window.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Class LevenMarqOptim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every key ends with KeyAscii set to 0 and Handled set, so the text box never inserts a typed
    ''' character itself. Enter reformats the box, and any other key is handed to InpFloat with a
    ''' width of 16.
    ''' </summary>
    Private Sub DampScaleBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DampScaleBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim C As String

        C = Chr(KeyAscii)
        If C = vbCr Then
            TempText = ""
            Dim Val1 As Double
            ' Val reads only the leading numeric part of the text, so text with no leading number
            ' gives 0 and is shown as 0.000000.
            Val1 = Val(DampScaleBox.Text)
            ' Zero needs its own branch because 0 is below 0.00001 and would otherwise get
            ' exponent form.
            If Val1 = 0 Then
                DampScaleBox.Text = VB6.Format(Val1, "0.000000")
            Else
                ' For example, 123456 gives "1.234560E+05", 0.000001 gives "1.000000E-06", and 2.5
                ' gives "2.500000".
                If Math.Abs(Val1) >= 100000 Or Math.Abs(Val1) < 0.00001 Then
                    DampScaleBox.Text = VB6.Format(Val1, "0.000000E+00")
                Else
                    DampScaleBox.Text = VB6.Format(Val1, "0.000000")
                End If
            End If
            ' Each @ stands for one character, filled from the right, so the text is padded with
            ' leading spaces to 16 characters. "2.500000" gets eight spaces.
            DampScaleBox.Text = VB6.Format(DampScaleBox.Text, "@@@@@@@@@@@@@@@@")

            KeyAscii = 0
        Else
            InpFloat(DampScaleBox, 16, C, 0)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ' Selecting all the text after each key means the next keystroke is shown against the
            ' whole field.
            DampScaleBox.SelectAll()
        End If
    End Sub

    Private Sub DampScaleBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DampScaleBox.KeyUp
        ' Escape is caught on KeyUp and puts back whatever text the box's Tag holds, dropping any
        ' edit.
        If e.KeyCode = Keys.Escape Then
            DampScaleBox.Text = DampScaleBox.Tag
            DampScaleBox.SelectAll()
        End If
    End Sub

    Private Sub DampScaleBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DampScaleBox.Leave
        ' Leaving the box applies the same layout as Enter, so the text is normalized even when
        ' focus moves away by mouse or Tab.
        TempText = ""
        Dim Val1 As Double
        Val1 = Val(DampScaleBox.Text)
        If Val1 = 0 Then
            DampScaleBox.Text = VB6.Format(Val1, "0.000000")
        Else
            If Math.Abs(Val1) >= 100000 Or Math.Abs(Val1) < 0.00001 Then
                DampScaleBox.Text = VB6.Format(Val1, "0.000000E+00")
            Else
                DampScaleBox.Text = VB6.Format(Val1, "0.000000")
            End If
        End If
        DampScaleBox.Text = VB6.Format(DampScaleBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub EscButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EscButton.Click
        ' This only raises the shared Esc_ON flag. Nothing in this handler stops any work
        ' directly.
        Esc_ON = 1
    End Sub

    ''' <summary>
    ''' Activated runs each time the dialog regains focus, so all boxes are refilled from the stored
    ''' values. Any text not yet stored is overwritten. Shown fills them too, for Mono raises no
    ''' Activated on a window that no window manager activates.
    ''' </summary>
    Private Sub LevenMarqOptim_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated, Me.Shown
        Dim Val1 As Double
        Label_msg.Text = ""
        Label_msg.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        ' Focus goes to the iteration box before the refill, so the dialog always reopens with
        ' that box active.
        DlsIterMax.Focus()

        ' The count is rounded to a whole number and right-aligned in 5 characters, so 50 shows as
        ' "   50".
        DlsIterMax.Text = VB6.Format(VB6.Format(DlsIterMaxV, "0"), "@@@@@")

        Val1 = DampIniV
        If Val1 = 0 Then
            DampIniBox.Text = VB6.Format(Val1, "0.000000")
        Else
            If Math.Abs(Val1) >= 100000 Or Math.Abs(Val1) < 0.00001 Then
                DampIniBox.Text = VB6.Format(Val1, "0.000000E+00")
            Else
                DampIniBox.Text = VB6.Format(Val1, "0.000000")
            End If
        End If
        DampIniBox.Text = VB6.Format(DampIniBox.Text, "@@@@@@@@@@@@@@@@")

        Val1 = DampScaleV
        If Val1 = 0 Then
            DampScaleBox.Text = VB6.Format(Val1, "0.000000")
        Else
            If Math.Abs(Val1) >= 100000 Or Math.Abs(Val1) < 0.00001 Then
                DampScaleBox.Text = VB6.Format(Val1, "0.000000E+00")
            Else
                DampScaleBox.Text = VB6.Format(Val1, "0.000000")
            End If
        End If
        DampScaleBox.Text = VB6.Format(DampScaleBox.Text, "@@@@@@@@@@@@@@@@")

        Val1 = DlsMuval
        If Val1 = 0 Then
            MuValBox.Text = VB6.Format(Val1, "0.000000")
        Else
            If Math.Abs(Val1) >= 100000 Or Math.Abs(Val1) < 0.00001 Then
                MuValBox.Text = VB6.Format(Val1, "0.000000E+00")
            Else
                MuValBox.Text = VB6.Format(Val1, "0.000000")
            End If
        End If
        MuValBox.Text = VB6.Format(MuValBox.Text, "@@@@@@@@@@@@@@@@")

        Val1 = IterImproveV
        If Val1 = 0 Then
            IterImproveBox.Text = VB6.Format(Val1, "0.000000")
        Else
            If Math.Abs(Val1) >= 100000 Or Math.Abs(Val1) < 0.00001 Then
                IterImproveBox.Text = VB6.Format(Val1, "0.000000E+00")
            Else
                IterImproveBox.Text = VB6.Format(Val1, "0.000000")
            End If
        End If
        IterImproveBox.Text = VB6.Format(IterImproveBox.Text, "@@@@@@@@@@@@@@@@")


        ' The escape trial count uses the same integer layout as the DLS iteration count.
        EscIterMaxBox.Text = VB6.Format(VB6.Format(EscIterMaxV, "0"), "@@@@@")


        Val1 = EscapeHsV
        If Val1 = 0 Then
            EscapeHsBox.Text = VB6.Format(Val1, "0.000000")
        Else
            If Math.Abs(Val1) >= 100000 Or Math.Abs(Val1) < 0.00001 Then
                EscapeHsBox.Text = VB6.Format(Val1, "0.000000E+00")
            Else
                EscapeHsBox.Text = VB6.Format(Val1, "0.000000")
            End If
        End If
        EscapeHsBox.Text = VB6.Format(EscapeHsBox.Text, "@@@@@@@@@@@@@@@@")

        Val1 = EscHscaleV
        If Val1 = 0 Then
            EscHscaleBox.Text = VB6.Format(Val1, "0.000000")
        Else
            If Math.Abs(Val1) >= 100000 Or Math.Abs(Val1) < 0.00001 Then
                EscHscaleBox.Text = VB6.Format(Val1, "0.000000E+00")
            Else
                EscHscaleBox.Text = VB6.Format(Val1, "0.000000")
            End If
        End If
        EscHscaleBox.Text = VB6.Format(EscHscaleBox.Text, "@@@@@@@@@@@@@@@@")

        Val1 = EscapeWsV
        If Val1 = 0 Then
            EscapeWsBox.Text = VB6.Format(Val1, "0.000000")
        Else
            If Math.Abs(Val1) >= 100000 Or Math.Abs(Val1) < 0.00001 Then
                EscapeWsBox.Text = VB6.Format(Val1, "0.000000E+00")
            Else
                EscapeWsBox.Text = VB6.Format(Val1, "0.000000")
            End If
        End If
        EscapeWsBox.Text = VB6.Format(EscapeWsBox.Text, "@@@@@@@@@@@@@@@@")

        Val1 = EscWscaleV
        If Val1 = 0 Then
            EscWscaleBox.Text = VB6.Format(Val1, "0.000000")
        Else
            If Math.Abs(Val1) >= 100000 Or Math.Abs(Val1) < 0.00001 Then
                EscWscaleBox.Text = VB6.Format(Val1, "0.000000E+00")
            Else
                EscWscaleBox.Text = VB6.Format(Val1, "0.000000")
            End If
        End If
        EscWscaleBox.Text = VB6.Format(EscWscaleBox.Text, "@@@@@@@@@@@@@@@@")

        Val1 = EscapeDtTV
        If Val1 = 0 Then
            EscapeDtTBox.Text = VB6.Format(Val1, "0.000000")
        Else
            If Math.Abs(Val1) >= 100000 Or Math.Abs(Val1) < 0.00001 Then
                EscapeDtTBox.Text = VB6.Format(Val1, "0.000000E+00")
            Else
                EscapeDtTBox.Text = VB6.Format(Val1, "0.000000")
            End If
        End If
        EscapeDtTBox.Text = VB6.Format(EscapeDtTBox.Text, "@@@@@@@@@@@@@@@@")

        MessageLabel(FinishStatus, FinishMessage)
    End Sub

    Private Sub xxxxxForm_Initialize_Renamed()

    End Sub

    Private Sub LevenMarqOptim_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The help file is looked for in a hlp folder next to the running executable, not in the
        ' working directory.
        Dim ELSfi As New System.IO.FileInfo(Application.ExecutablePath)
        Dim MIVIRO_Path As String
        MIVIRO_Path = ELSfi.Directory.FullName
        HelpProvider1.HelpNamespace = MIVIRO_Path + "\hlp\MIVIRO.chm"

        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TopicId)
        ' The help keyword is a topic id given as a string, used with the TopicId navigator set on
        ' the line before.
        HelpProvider1.SetHelpKeyword(Me, "13101")
        '＊.ELSの状態を、別ファイルにセーブ
        FileOpen(6, "_BeforeOpt.bak", OpenMode.Output)
        ' Out330 runs while file number 6 is open for output. The file is closed straight after so
        ' it is complete before the tables are built. Its relative name puts it in the current
        ' working directory.
        Out330()
        FileClose(6)

        ' Both tables are built before the error check. A nonzero NoptimError returns before
        ' titles, layout, positioning and disabling of the main window, so the dialog then keeps
        ' its designer defaults and the main window stays enabled.
        CreateOptimObjTable()
        CreateOptimChiefTable()

        If NoptimError <> 0 Then
            Exit Sub
        End If


        '制御変数の初期化（0：未処理　1：処理中・・　2：処理完了）
        FinishStatus = -1
        ' FinishStatus is set to -1 and the message cleared on each load, so Activated does not
        ' show a result from an earlier opening.
        FinishMessage = ""

        ' Only GEflag values 0 and 1 change visibility. DLS mode hides every escape control, and
        ' GE mode shows them but does not touch the DF scaling controller box.
        If GEflag = 0 Then
            If Language = "ENG" Then
                Me.Text = "Execute DLS optimization (Leven-Marqurt Algorithm)"
                MnuReSet.ToolTipText = "Reset the parameters for optimization to default values."
            Else
                Me.Text = "DLS自動補正の実行設定"
                MnuReSet.ToolTipText = "最適化の実行パラメータをデフォルト値にリセットします。"
            End If

            MnuClose.Visible = True
            MnuReSet.Visible = True
            Help.Visible = True

            DampIniBox.Visible = True
            DampScaleBox.Visible = True
            MuValBox.Visible = True
            IterImproveBox.Visible = True

            EscIterMaxBox.Visible = False
            EscapeHsBox.Visible = False
            EscapeWsBox.Visible = False
            EscapeDtTBox.Visible = False
            EscHscaleBox.Visible = False
            EscWscaleBox.Visible = False

            DLSlabel.Visible = True
            DampIniLabel.Visible = True
            DampScaleLabel.Visible = True

            MuvalLabel.Visible = True
            IterImproveLabel.Visible = True

            Label2.Visible = False
            EscIterMaxLabel.Visible = False
            EscapeHsLabel.Visible = False
            EscHscaleLabel.Visible = False
            EscapeWsLabel.Visible = False
            EscWscaleLabel.Visible = False
            EscapeDtTLabel.Visible = False
            EscWscaleLabel.Visible = False

            Label1.Visible = False
            Frame1.Visible = False
            _LDrawButton_0.Visible = False
            _LdrawButton_1.Visible = False

        ElseIf GEflag = 1 Then '''' Global Explore による自動調整実行
            If Language = "ENG" Then
                Me.Text = "Execute Global Explorer optimization"
                MnuReSet.ToolTipText = "Reset the parameters for optimization to default values."
            Else
                Me.Text = "Global Explorer自動補正の実行設定"
                MnuReSet.ToolTipText = "最適化の実行パラメータをデフォルト値にリセットします。"
            End If

            MnuClose.Visible = True
            MnuReSet.Visible = True
            Help.Visible = True

            DampIniBox.Visible = True
            DampScaleBox.Visible = True
            IterImproveBox.Visible = True

            EscIterMaxBox.Visible = True
            EscapeHsBox.Visible = True
            EscHscaleBox.Visible = True
            EscapeWsBox.Visible = True
            EscWscaleBox.Visible = True
            EscapeDtTBox.Visible = True

            DLSlabel.Visible = True
            DampIniLabel.Visible = True
            DampScaleLabel.Visible = True
            IterImproveLabel.Visible = True

            Label2.Visible = True
            EscIterMaxLabel.Visible = True
            EscapeHsLabel.Visible = True
            EscapeWsLabel.Visible = True
            EscapeDtTLabel.Visible = True
            EscHscaleLabel.Visible = True
            EscWscaleLabel.Visible = True

            Label1.Visible = True
            Frame1.Visible = True
            _LDrawButton_0.Visible = True
            _LdrawButton_1.Visible = True

        End If

        ' Any Language value other than "ENG" gets the Japanese texts.
        If Language = "ENG" Then
            MnuClose.Text = "Close"
            MnuReSet.Text = "Reset"
            Help.Text = "Help"

            LMexeButton.Text = "Execute"
            EscButton.Text = "Cancel"
            CloseButton.Text = "Close"

            DLSlabel.Text = "[Parameters for DLS (Damped Least-Squares Method)]"
            Label_iter.Text = "Max Number of DLS iterations"
            DampIniLabel.Text = "Initial Value of DF(Damping Factor)"
            DampScaleLabel.Text = "Scaling Multiplier for DF"
            MuvalLabel.Text = "DF scaling controller"
            IterImproveLabel.Text = "Minimum improving rate to continue iteration"

            Label2.Text = "[Parameters for Escape Function of GE (Global Explorer)]"
            EscIterMaxLabel.Text = "Max number of Escape Trials"
            EscapeHsLabel.Text = "Initial value for 'H' of Escape function"
            EscHscaleLabel.Text = "Multiplier for scaling 'H' of Escape function"
            EscapeWsLabel.Text = "Initial value for 'W' of Escape function"
            EscWscaleLabel.Text = "Multiplier for scaling 'W' of Escape function"
            EscapeDtTLabel.Text = "Min Distance from Local Sol to continue Escape Trials"

            Label1.Text = "Lens Drawing in Escape Process"
        Else
            MnuClose.Text = "閉じる"
            MnuReSet.Text = "リセット"
            Help.Text = "ヘルプ"

            LMexeButton.Text = "実行"
            EscButton.Text = "中止"
            CloseButton.Text = "閉じる"

            DLSlabel.Text = "[以下、DLS最適化法の制御パラメータ]"
            Label_iter.Text = "最大探索回数（逐次近似の最大回数）"
            DampIniLabel.Text = "DF(Damping Factor:減衰ファクタ)の初期値"
            DampScaleLabel.Text = "DFのスケーリング乗数"
            MuvalLabel.Text = "DFスケーリングの制御値"
            IterImproveLabel.Text = "逐次近似継続に必要な改善率"

            Label2.Text = "[以下、GE最適化法の制御パラメータ]"
            EscIterMaxLabel.Text = "エスケープ試行の最大回数"
            EscapeHsLabel.Text = "エスケープ関数の高さＨの初期値"
            EscHscaleLabel.Text = "エスケープ関数の高さＨのスケーリング乗数"
            EscapeWsLabel.Text = "エスケープ関数の幅Ｗの初期値"
            EscWscaleLabel.Text = "エスケープ関数の幅Ｗのスケーリング乗数"
            EscapeDtTLabel.Text = "エスケープ成功判定の解距離閾値"
            Label1.Text = "エスケープ過程の光路図表示"
        End If

        _LdrawButton_1.Checked = True
        ' The Cancel button starts hidden and is placed near the Execute button.
        EscButton.Visible = False
        ' The dialog opens at the offset from the main window saved by FormClosed. On the first
        ' opening it uses whatever OutNMY and OutNMX already hold.
        Me.StartPosition = FormStartPosition.Manual
        Me.Top = MIVIRO.Top + OutNMY
        Me.Left = MIVIRO.Left + OutNMX

        AutoSize = False '自動サイズ設定 OFF
        ' GE mode needs a taller form because of the extra escape fields, so the buttons and
        ' message label move from y 200 and 250 down to y 420 and 460.
        If GEflag = 0 Then '''' DLS による自動調整
            MinimumSize = New System.Drawing.Size(440, 320)
            Me.Width = 550
            Me.Height = 320
            LMexeButton.Location = New System.Drawing.Point(50, 200)
            CloseButton.Location = New System.Drawing.Point(200, 200)
            EscButton.Location = New System.Drawing.Point(60, 200)
            Label_msg.Location = New System.Drawing.Point(20, 250)
        ElseIf GEflag = 1 Then '''' Global Explore による自動調整実行
            MinimumSize = New System.Drawing.Size(440, 500)
            Me.Width = 550
            Me.Height = 530
            LMexeButton.Location = New System.Drawing.Point(50, 420)
            CloseButton.Location = New System.Drawing.Point(200, 420)
            EscButton.Location = New System.Drawing.Point(60, 420)
            Label_msg.Location = New System.Drawing.Point(20, 460)
        End If

        ' A position at or above the screen's top or left edge is pulled in to 30 pixels, done
        ' after the size is set.
        If Me.Top <= 0 Then
            Me.Top = 30
        End If
        If Me.Left <= 0 Then
            Me.Left = 30
        End If

        ' The lens drawing window is kept on top but disabled while the dialog is open, so it
        ' stays visible without taking input.
        If LensDrawnFlag = 1 Then
            LensDrawG.TopMost = True
        End If
        ' Disabling the main window makes the dialog act modally. FormClosed and MnuClose_Click
        ' enable it again.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = False
        End If


        ' The lens grid's current cell is set again to the stored column and row, on opening here
        ' and on closing below.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
        Me.TopMost = True


    End Sub

    Private Sub LevenMarqOptim_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.StartPosition = FormStartPosition.Manual
        ' Storing the offset from the main window lets the next Load put the dialog at the same
        ' place relative to it, even if the main window has moved.
        OutNMY = Me.Top - MIVIRO.Top
        OutNMX = Me.Left - MIVIRO.Left
        MIVIRO.Enabled = True
        ' IoptimState is set back to 0 whenever the dialog closes, by either close path.
        IoptimState = 0
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = True
        End If
        '最適化履歴をリセット
        OptimHyouji.Close()

        ' Focus goes back to the lens grid at the stored cell, so editing continues where it was.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
        MIVIRO.Lens.Focus()

    End Sub

    Public Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
        ' Two key events are sent with the same key code, differing only in the third argument.
        Win7IntFace.KeybdEvent(112, 0, 0, 0)
        Win7IntFace.KeybdEvent(112, 0, 2, 0)
    End Sub

    Public Sub MnuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuClose.Click
        ' Closing the form raises FormClosed, which restores the main window and saved position
        ' before the next two lines run.
        Me.Close()
        OptimHyouji.Close()
        MIVIRO.Enabled = True
    End Sub

End Class
