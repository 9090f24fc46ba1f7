' Single-number entry dialog with four modes, chosen by ComAnalysis.iEntryDialog before it opens:
' 0 sets the system magnification, 1 sets the central obstruction radius of surface
' ComAnalysis.iEntrySurf, and 2 and 21 set ComAnalysis.SpdPlotScale. Activated loads the current
' value into DEFINI.EntryNBrV and shows it in EntryNbr. Keystrokes are filtered through InpFloat,
' and Enter or leaving the box parses the text back into EntryNBrV. SetButton checks EntryNBrV
' against the rule for the mode and writes it to the shared DEFINI or ComAnalysis state.
' FormClosed re-enables the window for that mode: MIVIRO, RoutG or AbeDrawG1.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class EntryDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SetMag sets J nonzero when the requested magnification cannot be reached. On that path the
    ''' dialog stays open and MIVIRO stays disabled until FormClosed enables it.
    ''' </summary>
    Private Sub TmagSetting()
        ' Disabling comes first, so the main window cannot be used while SetMag runs or while the
        ' error box is open.
        MIVIRO.Enabled = False

        Dim Thm As Double
        Dim ThP As Double
        Dim J As Short
        ' SetMag is given magnification EntryNBrV for surfaces 1 to Msurf-1; Thm and ThP are read
        ' afterwards as the object and back distances, and a nonzero J means failure.
        DEFINI.SetMag(DEFINI.EntryNBrV, 1, CShort(DEFINI.Msurf - 1), Thm, ThP, J)
        If J <> 0 Then
            If Language = "ENG" Then
                MsgBox("Invalid request. Power of lens is zero.", , DEFINI.AppName)
            Else
                MsgBox("指定の横倍率を達成できません（レンズのパワーが ゼロ）", , DEFINI.AppName)
            End If
            Exit Sub
        End If
        ' On success the object distance goes to SysObj and Th(0), and the back distance goes to
        ' SysBack and Th(Msurf-1), so the shared values and the grid agree.
        ComAnalysis.SysObj = Thm
        ComAnalysis.SysBack = ThP
        DEFINI.Th(0) = Thm
        ' The grid row is the surface index. Row 0 shows Th(0) and row Msurf-1 shows
        ' Th(Msurf-1).
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(2, 0)
        Dim WrkN As Double
        Dim Nprv As Object

        ' 設定用散文数値を Nprv にセットしてください．
        WrkN = Thm
        ' A magnitude of 9999999.99999 or more, or a nonzero magnitude below 0.00001, switches to
        ' scientific form with five decimals; e.g. 0.000002 becomes 2.00000E-06, while 12.5 stays
        ' 12.500000.
        Nprv = VB6.Format(WrkN, "0.000000")

        If WrkN = 0 Then
            ' 整数なので，Nprv は，すでに 0.000000 になっている．
        Else
            If Math.Abs(WrkN) >= 9999999.99999# Or Math.Abs(WrkN) < 0.00001 Then
                Nprv = VB6.Format(WrkN, "0.00000E+00")
            Else
            End If
        End If

        ' The sixteen @ placeholders right-align the text in 16 characters, so 12.500000 (9
        ' characters) gets 7 leading spaces.
        Nprv = VB6.Format(Nprv, "@@@@@@@@@@@@@@@@")
        MIVIRO.Lens.CurrentCell.Value = Nprv
        DEFINI.Th(DEFINI.Msurf - 1) = ThP
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(2, DEFINI.Msurf - 1)

        ' 設定用散文数値を Nprv にセットしてください．
        WrkN = ThP
        ' The back distance is formatted by the same rule and written into column 2 of the last
        ' surface row.
        Nprv = VB6.Format(WrkN, "0.000000")

        If WrkN = 0 Then
            ' 整数なので，Nprv は，すでに 0.000000 になっている．
        Else
            If Math.Abs(WrkN) >= 9999999.99999# Or Math.Abs(WrkN) < 0.00001 Then
                Nprv = VB6.Format(WrkN, "0.00000E+00")
            Else
            End If
        End If

        Nprv = VB6.Format(Nprv, "@@@@@@@@@@@@@@@@")
        MIVIRO.Lens.CurrentCell.Value = Nprv
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores a validated obstruction radius: IobsV flags surface isurf as obstructed and COBS
    ''' holds the radius. SetSPcom is called after both are set, so it works from the new values.
    ''' Unlike DeleteButton, this does not write SPCom into the grid.
    ''' </summary>
    Private Sub COBSsetting(ByRef isurf As Object)
        DEFINI.IobsV(isurf) = 1
        DEFINI.COBS(isurf) = DEFINI.EntryNBrV
        DEFINI.SetSPcom(isurf)
        MIVIRO.Enabled = True
        Me.Close()
    End Sub

    Private Sub DeleteButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DeleteButton.Click
        Dim i As Short

        ' Delete acts only in mode 1; modes 0, 2 and 21 change nothing.
        If (ComAnalysis.iEntryDialog = 0) Then
            '' 横倍率設定なのでなにもしない．
        ElseIf (ComAnalysis.iEntryDialog = 1) Then
            ''遮蔽設定です
            i = ComAnalysis.iEntrySurf
            ' Clears the flag and the radius, the reverse of COBSsetting.
            DEFINI.IobsV(i) = 0
            DEFINI.COBS(i) = 0
            DEFINI.SetSPcom(i)
            ' Close fires FormClosed, which already enables MIVIRO for this mode.
            Me.Close()
            MIVIRO.Enabled = True
            ' Writes into whichever Lens cell is current, so the cell for surface i must already
            ' be selected when the dialog opens.
            MIVIRO.Lens.CurrentCell.Value = DEFINI.SPCom(i)
        ElseIf (ComAnalysis.iEntryDialog = 2) Then
            Exit Sub

        ElseIf (ComAnalysis.iEntryDialog = 21) Then
        End If
    End Sub

    ''' <summary>
    ''' Moving the caret and then selecting all makes a click replace the whole number instead of
    ''' inserting into it.
    ''' </summary>
    Private Sub EntryNbr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntryNbr.Click
        ' カーソルを末尾へ移動
        Me.EntryNbr.SelectionStart = Me.EntryNbr.TextLength

        ' 全選択
        Me.EntryNbr.SelectAll()
    End Sub

    Private Sub EntryNbr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntryNbr.Enter
        ' Tag keeps the text as it was on entry, and KeyUp restores it on Escape.
        Me.EntryNbr.Tag = Me.EntryNbr.Text
        ' カーソルを末尾へ移動
        Me.EntryNbr.SelectionStart = Me.EntryNbr.TextLength

        ' 全選択
        Me.EntryNbr.SelectAll()
    End Sub

    Private Sub EntryNBr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EntryNbr.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Down arrow (40) moves focus to SetButton; every other key is marked handled here, and
        ' character input is processed in KeyPress.
        If KeyCode = 40 Then
            SetButton.Focus()
        Else
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub EntryNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EntryNbr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim InputChr As String = Chr(KeyAscii)
        Dim BS As String = Chr(8)	' バックスペース
        Dim CR As String = Chr(13)	' CR
        Select Case InputChr
            ' Enter commits the text. Val reads the leading number (text with no number gives 0),
            ' stores it in EntryNBrV and reformats it. The scientific cutoff here is 100000, so
            ' 123456 shows as 1.234560E+05 after Enter but as 123456.000000 after Leave or
            ' Activated.
            Case CR
                TempText = ""
                DEFINI.EntryNBrV = Val(EntryNbr.Text)
                If DEFINI.EntryNBrV = 0 Then
                    EntryNbr.Text = VB6.Format(DEFINI.EntryNBrV, "0.000000")
                Else
                    If Math.Abs(DEFINI.EntryNBrV) >= 100000.0# Or Math.Abs(DEFINI.EntryNBrV) < 0.00001 Then
                        EntryNbr.Text = VB6.Format(DEFINI.EntryNBrV, "0.000000E+00")
                    Else
                        EntryNbr.Text = VB6.Format(DEFINI.EntryNBrV, "0.000000")
                    End If
                End If
                EntryNbr.Text = VB6.Format(EntryNbr.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                ' Every other character goes to InpFloat, which edits EntryNbr itself; KeyAscii is
                ' then zeroed, so the TextBox never inserts the key on its own.
                InpFloat(EntryNbr, 16, InputChr, 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)

        ' Both branches zero KeyAscii, so this always runs and the whole text is reselected after
        ' each keystroke.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ' カーソルを末尾へ移動
            Me.EntryNbr.SelectionStart = Me.EntryNbr.TextLength

            ' 全選択
            Me.EntryNbr.SelectAll()
        End If

    End Sub

    Private Sub EntryNbr_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EntryNbr.KeyUp
        If e.KeyCode = Keys.Escape Then

            Me.EntryNbr.Text = Me.EntryNbr.Tag


            ' カーソルを末尾へ移動
            Me.EntryNbr.SelectionStart = Me.EntryNbr.TextLength

            ' 全選択
            Me.EntryNbr.SelectAll()

        End If
    End Sub

    Private Sub EntryNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EntryNbr.Leave
        ' Reparses only while DEFINI.TempText is non-empty, and clears it so a later Leave does
        ' not parse the same text again.
        If DEFINI.TempText <> "" Then
            DEFINI.TempText = ""
            DEFINI.EntryNBrV = Val(EntryNbr.Text)
            If DEFINI.EntryNBrV = 0 Then
                EntryNbr.Text = VB6.Format(DEFINI.EntryNBrV, "0.000000")
            Else
                If Math.Abs(DEFINI.EntryNBrV) >= 9999999.99999# Or Math.Abs(DEFINI.EntryNBrV) < 0.00001 Then
                    EntryNbr.Text = VB6.Format(DEFINI.EntryNBrV, "0.000000E+00")
                Else
                    EntryNbr.Text = VB6.Format(DEFINI.EntryNBrV, "0.000000")
                End If
            End If
            EntryNbr.Text = VB6.Format(EntryNbr.Text, "@@@@@@@@@@@@@@@@")
        Else
        End If
    End Sub

    Private Sub SetButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SetButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Right arrow skips DeleteButton when it is not visible and goes to TojiruButton; Up arrow
        ' returns to the entry box.
        If KeyCode = 39 Then
            If DeleteButton.Visible Then DeleteButton.Focus() Else TojiruButton.Focus()
        ElseIf KeyCode = 38 Then
            EntryNbr.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Activated runs each time the dialog regains focus, for example after one of its message
    ''' boxes closes, so the captions, EntryNBrV and the text are reloaded from the stored values
    ''' each time.
    ''' </summary>
    Private Sub EntryDialog_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        If (ComAnalysis.iEntryDialog = 0) Then
            If Language = "ENG" Then
                Me.Text = "Setup Magnification"
                Label1.Text = "Enter the System Magnification."
            Else
                Me.Text = "横倍率"
                Label1.Text = "横倍率を指定してください"
            End If
            ' Only modes 0 and 1 disable MIVIRO. In modes 2 and 21 the calling window is the one
            ' FormClosed enables again.
            MIVIRO.Enabled = False
            DEFINI.EntryNBrV = ComAnalysis.SysMag
        ElseIf (ComAnalysis.iEntryDialog = 1) Then
            ''遮蔽設定です
            If Language = "ENG" Then
                Me.Text = "Setup obstruction data"
                Label1.Text = "Enter the radius of central obstruction."
            Else
                Me.Text = "遮蔽データの設定"
                Label1.Text = "遮蔽半径を入力してください"
            End If
            MIVIRO.Enabled = False
            Dim i As Short
            i = ComAnalysis.iEntrySurf
            ' Starts from 0 and uses the stored COBS radius only when IobsV marks the surface; any
            ' nonzero IobsV counts as true.
            DEFINI.EntryNBrV = 0.0#
            '' もう長さデータがあればそれをいれる
            If DEFINI.IobsV(i) Then DEFINI.EntryNBrV = DEFINI.COBS(i)
        ElseIf (ComAnalysis.iEntryDialog = 2) Then
            If Language = "ENG" Then
                Me.Text = "Plot Scale for Spot Diagram"
                Label1.Text = "Enter the plot scale for Spot Diagram."
            Else
                Me.Text = "スポットダイアグラムのプロットスケール"
                Label1.Text = "スポットダイアグラムのプロットスケールを指定してください"
            End If
            DEFINI.EntryNBrV = ComAnalysis.SpdPlotScale
        ElseIf (ComAnalysis.iEntryDialog = 21) Then
            If Language = "ENG" Then
                Me.Text = "Plot Scale for Spot Diagram"
                Label1.Text = "Enter the plot scale for Spot Diagram."
            Else
                Me.Text = "スポットダイアグラムのプロットスケール"
                Label1.Text = "スポットダイアグラムのプロットスケールを指定してください"
            End If
            DEFINI.EntryNBrV = ComAnalysis.SpdPlotScale
        End If

        If DEFINI.EntryNBrV = 0 Then
            EntryNbr.Text = VB6.Format(DEFINI.EntryNBrV, "0.000000")
        Else
            ' Same display rule as TmagSetting, but with six decimals in scientific form; e.g.
            ' 0.000001 shows as 1.000000E-06.
            If Math.Abs(DEFINI.EntryNBrV) >= 9999999.99999# Or Math.Abs(DEFINI.EntryNBrV) < 0.00001 Then
                EntryNbr.Text = VB6.Format(DEFINI.EntryNBrV, "0.000000E+00")
            Else
                EntryNbr.Text = VB6.Format(DEFINI.EntryNBrV, "0.000000")
            End If
        End If
        EntryNbr.Text = VB6.Format(EntryNbr.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub EntryDialog_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Re-enables the window that matches the mode; modes 0 and 1, and any other value, go to
        ' MIVIRO.
        If (ComAnalysis.iEntryDialog = 2) Then
            RoutG.Enabled = True
        ElseIf (ComAnalysis.iEntryDialog = 21) Then
            AbeDrawG1.Enabled = True
        Else
            MIVIRO.Enabled = True
        End If
    End Sub

    Private Sub SetButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SetButton.Click
        Dim i As Short

        ' Each branch checks DEFINI.EntryNBrV as last set by Enter, Leave or Activated, not the
        ' raw text in the box.
        If (ComAnalysis.iEntryDialog = 0) Then
            TmagSetting()
        ElseIf (ComAnalysis.iEntryDialog = 1) Then
            ''遮蔽設定です
            If (DEFINI.EntryNBrV <= 0) Then
                If Language = "ENG" Then
                    MsgBox("Obstruction radius should be > 0.", , DEFINI.AppName)
                Else
                    MsgBox("遮蔽半径は正値でなければならない。", , DEFINI.AppName)
                End If
                EntryNbr.Focus()
            Else
                ' The radius must satisfy 0 < r < Clap(i): with Clap(i) = 10, 9.5 is stored, while
                ' 10 or 0 is rejected, focus returns to the entry box and the dialog stays open.
                i = ComAnalysis.iEntrySurf
                ' 2005.2.8
                If (DEFINI.EntryNBrV >= DEFINI.Clap(i)) Then
                    If Language = "ENG" Then
                        MsgBox("Obstruction radius should be <= Aperture radius.", , DEFINI.AppName)
                    Else
                        MsgBox("遮蔽半径は有効半径より小さくなければならない。", , DEFINI.AppName)
                    End If
                    EntryNbr.Focus()
                Else
                    COBSsetting(i)
                End If
                ' ここまで
            End If
        ElseIf (ComAnalysis.iEntryDialog = 2) Then
            ''スポットダイアグラム　プロットスケール値の設定

            If (DEFINI.EntryNBrV < 0.0#) Then
                If Language = "ENG" Then
                    MsgBox("Plot scale should be >= 0.", , DEFINI.AppName)
                Else
                    MsgBox("プロットスケール値は、0または正値でなければならない。", , DEFINI.AppName)
                End If
                EntryNbr.Focus()
            Else
                ' Zero is accepted as a plot scale; only negative values are rejected.
                ComAnalysis.SpdPlotScale = DEFINI.EntryNBrV
                Me.Close()
                RoutG.Enabled = True
            End If

        ElseIf (ComAnalysis.iEntryDialog = 21) Then
            '' 角度表示のプロットスケール値
            If (DEFINI.EntryNBrV < 0.0#) Then
                If Language = "ENG" Then
                    MsgBox("Plot scale should be >= 0", , DEFINI.AppName)
                Else
                    MsgBox("プロットスケール値は、0または正値でなければならない", , DEFINI.AppName)
                End If
                EntryNbr.Focus()
            Else
                ' Mode 21 writes the same SpdPlotScale field as mode 2; the two differ only in the
                ' window they re-enable.
                ComAnalysis.SpdPlotScale = DEFINI.EntryNBrV
                Me.Close()
                AbeDrawG1.Enabled = True
            End If
        End If
    End Sub

    Private Sub TojiruButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TojiruButton.Click
        Me.Close()
    End Sub

    Private Sub EntryDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' TopMost keeps the dialog above the other windows of the application while it is open.
        Me.TopMost = True

        If Language = "ENG" Then
            SetButton.Text = "Setup"
            DeleteButton.Text = "Delete"
            TojiruButton.Text = "Close"
            HelpButton.Text = "Help[F1]"
        Else
            SetButton.Text = "設定"
            DeleteButton.Text = "削除"
            TojiruButton.Text = "閉じる"
            HelpButton.Text = "ヘルプ[F1]"
        End If


        ' Help is only offered in modes 0 and 1. The help file must be at hlp\MIVIRO.chm next to the
        ' executable, and it opens at topic ID "2".
        If (ComAnalysis.iEntryDialog = 0 Or _
            ComAnalysis.iEntryDialog = 1) Then

            Dim Finfo1 As New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
            '' 共用フォルダでないと困る
            HelpProvider1.HelpNamespace = Finfo1.Directory.FullName() & "\hlp\MIVIRO.chm"


            ''ヘルプファイルを使います
            HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
            HelpProvider1.SetHelpKeyword(Me, "2")

            HelpButton.Visible = True
            HelpButton.Enabled = True
        Else
            HelpButton.Visible = False
            HelpButton.Enabled = False
        End If


    End Sub

    Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpButton.Click
        If (ComAnalysis.iEntryDialog = 0 Or _
            ComAnalysis.iEntryDialog = 1) Then
            ' Passes &H70, the Windows virtual-key code for F1, first with flag 0 and then with
            ' &H2 (key up), so the F1 help set up in Load opens.
            KeybdEvent(&H70S, 0S, 0S, 0S)
            KeybdEvent(&H70S, 0S, &H2S, 0S)

        Else

        End If
    End Sub

    Private Sub TojiruButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TojiruButton.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        ' Arrow keys walk the button row Set, Delete, Tojiru, Help, and Up always returns to
        ' EntryNbr.
        If KeyCode = 39 Then
            HelpButton.Focus()
        ElseIf KeyCode = 37 Then
            DeleteButton.Focus()
        ElseIf KeyCode = 38 Then
            EntryNbr.Focus()
        End If
    End Sub

    Private Sub DeleteButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DeleteButton.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If KeyCode = 39 Then
            TojiruButton.Focus()
        ElseIf KeyCode = 37 Then
            SetButton.Focus()
        ElseIf KeyCode = 38 Then
            EntryNbr.Focus()
        End If
    End Sub

    Private Sub HelpButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles HelpButton.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        ' Right arrow on HelpButton does nothing, since it is the last button in the row.
        If KeyCode = 39 Then
        ElseIf KeyCode = 37 Then
            TojiruButton.Focus()
        ElseIf KeyCode = 38 Then
            EntryNbr.Focus()
        End If
    End Sub
End Class
