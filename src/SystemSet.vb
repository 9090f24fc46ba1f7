' Lets the user view and change display flags, the MTF switchover OPD and two optimization
' iteration limits, all held in program-wide variables. Load copies the 0/1 flags into checkboxes
' and the numbers into three right-aligned text boxes. Each text box uses one pattern: Enter
' stores the text in Tag so Escape can restore it, KeyPress passes each character to a shared
' input routine and suppresses the default keystroke, and Enter or Leave reformats the text.
' KeyDown handlers build a hand-made arrow-key focus chain. Settei_Click validates, writes back,
' calls IniSave and closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' Settings dialog. While it is open the main window MIVIRO (and LensDrawG when a lens has been drawn)
''' is disabled, and FormClosed enables them again. Checkbox flags and numeric defaults are read
''' from globals in Load and written back only by Settei_Click.
''' </summary>
Friend Class SystemSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closing here discards edits, because only Settei_Click copies control values back into the
    ''' globals; FormClosed still runs and re-enables the disabled windows.
    ''' </summary>
    Private Sub Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub SystemSet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        '  Reset ToAppropriate Value
        Me.TopMost = True
        ' The FileInfo of the running executable is used only to find its folder, so the help file
        ' must sit in an hlp subfolder beside the executable.
        Dim AppVersion As New System.IO.FileInfo(Application.ExecutablePath)
        Me.HelpProvider1.HelpNamespace = AppVersion.Directory.FullName & "\hlp\MIVIRO.chm"
        ' TopicId navigation makes F1 on this form open the topic whose id is the keyword string
        ' set on the next line.
        Me.HelpProvider1.SetHelpNavigator(Me, Windows.Forms.HelpNavigator.TopicId)
        Me.HelpProvider1.SetHelpKeyword(Me, "13009")    ' Input Params

        '  Text Set DEPENDING ON LANGUAGE OF "MIVIRO"
        If language = "ENG" Then
            ' Any language value other than ENG takes the Else branch with Japanese captions;
            ' MenuClose and MenuHelp captions are set only in this branch, so otherwise they keep
            ' their designer text.
            Me.Text = "System Parameters"
            MenuClose.Text = "Close"
            MenuHelp.Text = "Help[F1]"
            DiffNoteCheck.Text = "Add Display of FFT/Direct calc condition in PSF or MTF output."
            DispBfPosCheck.Text = "Add display of 'Image Position' for output of Ray Fan, Spot Diagram, MTF, etc."
            DispRefSPHcheck.Text = "Add display of Ref Sphere Rad for Wavefront Map or PSF."
            DispChiefOpdCheck.Text = "Add display of OPD and EP Shift for ChiefRay Trace Output."
            LDhilightCheck.Text = "Highlight Selected Surface."
            CheckChiefRayPlot.Text = "Add display of chiefray trace on 'Lens Drawing' window."
            CheckGRMMTF.Text = "Select Direct Integral for PSF and  MTF Calculation. (FFT for default)"
            Label2.Text = "Default P-V OPD to switchover Diff / Geo MTF (Wave Unit)."
            Label1.Text = "Default Max Nbr of iterations for DLS Optimization."
            Label4.Text = "Default Max Nbr of iterations for Simplex Optimization."
            Settei.Text = "OK(Save)"
            Cancel.Text = "Close(Cancel)"
            HelpButton.Text = "Help"
        Else
            Me.Text = "システム設定"
            DiffNoteCheck.Text = "MTF,点像分布の出力に計算指定条件の追加表示"
            DispBfPosCheck.Text = "光線収差など出力表示におけるデフォーカスの基準像面位置の追加表示"
            DispRefSPHcheck.Text = "波面収差マップ、点像強度分布の出力表示における像側参照球面半径の表示"
            DispChiefOpdCheck.Text = "主光線特性の出力表示における像側参照球面R、入射瞳Yシフト量の追加表示" & vbCrLf & _
                                     "および単一光線追跡の出力表示におけるOPD（波面収差）値の追加表示"

            LDhilightCheck.Text = "光路図表示におけるセル選択面の強調表示の暗黙設定" & vbCrLf
            CheckChiefRayPlot.Text = "光路図表示における主光線追跡の表示"
            CheckGRMMTF.Text = "PSF、MTF計算における直接積分の選択（デフォルトはFFT）"
            Label2.Text = "MTF計算でD-MTF/G-MTFの切替P-V OPDの暗黙設定値(波長単位）"
            Label1.Text = "DLS自動補正の実行設定での逐次近似最大回数の暗黙設定値"
            Label4.Text = "Simplex自動補正の実行設定での逐次近似最大回数の暗黙設定値"
            Settei.Text = "設定保存"
            Cancel.Text = "閉じる"
            HelpButton.Text = "ヘルプ"

        End If

        ' Each flag maps to one checkbox: zero means unchecked and any nonzero value checked, so a
        ' stored 2 shows as checked and is saved back as 1 by Settei_Click.
        If DispChiefOpd = 0 Then : DispChiefOpdCheck.Checked = False : Else : DispChiefOpdCheck.Checked = True : End If
        If DiffNote = 0 Then : DiffNoteCheck.Checked = False : Else : DiffNoteCheck.Checked = True : End If
        If DispBfPos = 0 Then : DispBfPosCheck.Checked = False : Else : DispBfPosCheck.Checked = True : End If
        If DispRefSPH = 0 Then : DispRefSPHcheck.Checked = False : Else : DispRefSPHcheck.Checked = True : End If
        If LDhilight = 0 Then : LDhilightCheck.Checked = False : Else : LDhilightCheck.Checked = True : End If
        If ChiefRayPlotFlag = 0 Then : CheckChiefRayPlot.Checked = False : Else : CheckChiefRayPlot.Checked = True : End If
        ' Nothing in this class hides CheckGRMMTF afterwards, so the Visible test in
        ' MTFswitchBox_KeyDown takes its CheckGRMMTF branch while this dialog is open.
        CheckGRMMTF.Visible = True
        If GRMMTF = 0 Then : CheckGRMMTF.Checked = False : Else : CheckGRMMTF.Checked = True : End If
        ' default PVOPD


        MTFswitchBox.Text = RSet(PVopdLimDefault.ToString("G"), 13)
        ' The limit is first formatted as a whole number with #0, then the @ placeholders
        ' right-align it in a six-character field, e.g. 50 becomes four spaces followed by 50; Val
        ' later ignores the leading spaces.
        NMItersDefaultBox.Text = VB6.Format(VB6.Format(NM_ItMaxDefault, "#0"), "@@@@@@")
        LMItersDefaultBox.Text = VB6.Format(VB6.Format(LM_ItMaxDefault, "#0"), "@@@@@@")

        '  Disable Main Windows
        HelpButton.Focus()
        ' SendKeys only queues the keystrokes, so they are processed after Load returns: Tab moves
        ' focus one control forward from HelpButton and Shift+Tab moves it back.
        System.Windows.Forms.SendKeys.Send("{TAB}")
        System.Windows.Forms.SendKeys.Send("+{TAB}")

        MIVIRO.Enabled = False
        ' FormClosed tests the same LensDrawnFlag to re-enable LensDrawG, so the two handlers stay
        ' paired only while the flag keeps its value.
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = False
        End If

        ' Both are top-level forms, so Top and Left are screen coordinates: the dialog opens 50
        ' pixels below and 30 right of the main window's corner.
        Me.Top = MIVIRO.Top + 50
        Me.Left = MIVIRO.Left + 30

    End Sub

    ''' <summary>
    ''' Runs on every close path: Cancel, MenuClose, the title-bar button and the Close at the end
    ''' of a successful Settei_Click.
    ''' </summary>
    Private Sub SystemSet_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '  Enable Main Windows
        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Every click reselects the whole text, matching the selection left by Enter, KeyPress and the
    ''' Escape handler.
    ''' </summary>
    Private Sub NMItersDefaultBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NMItersDefaultBox.Click
        '  Start Pos & Select All
        NMItersDefaultBox.SelectionStart = NMItersDefaultBox.TextLength
        NMItersDefaultBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Tag keeps the text as it was when focus arrived, so Escape in KeyUp undoes everything typed
    ''' since then, not only the last key.
    ''' </summary>
    Private Sub NMItersDefaultBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NMItersDefaultBox.Enter
        '  Save Previous Input
        NMItersDefaultBox.Tag = NMItersDefaultBox.Text
        '  Start Pos & Select All
        NMItersDefaultBox.SelectionStart = NMItersDefaultBox.TextLength
        NMItersDefaultBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up goes to LMItersDefaultBox and Down to Settei, making this the last text box in the
    ''' vertical chain MTFswitchBox, LMItersDefaultBox, this box, then the OK button.
    ''' </summary>
    Private Sub NMItersDefaultBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NMItersDefaultBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = 38 Then
            LMItersDefaultBox.Focus()  ' Key UP
        ElseIf KeyCode = 40 Then
            Settei.Focus()  ' Key Down
        End If
    End Sub

    ''' <summary>
    ''' Every character is consumed: Enter and Tab reformat the text, and any other character,
    ''' Backspace included, goes to InpInt with 4 as its second argument and is then suppressed, so
    ''' the TextBox never inserts it itself.
    ''' </summary>
    Private Sub NMItersDefaultBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NMItersDefaultBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        Select Case Chr(KeyAscii)

            Case vbCr, vbTab 'CR,TAB
                TempText = ""
                ' Five @ placeholders right-align the text in a five-character field, e.g. 12
                ' becomes three spaces then 12; Load pads to six, so a freshly loaded value is one
                ' space wider than an edited one.
                NMItersDefaultBox.Text = VB6.Format(NMItersDefaultBox.Text, "@@@@@")
                KeyAscii = 0

            Case Else
                Call InpInt(NMItersDefaultBox, 4, Chr(KeyAscii))
                KeyAscii = 0

        End Select

        eventArgs.KeyChar = Chr(KeyAscii)
        ' Both Select cases set KeyAscii to 0, so this branch runs for every key: the event is
        ' marked handled and the whole text is selected again.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            '  Start Pos & Select All
            NMItersDefaultBox.SelectionStart = NMItersDefaultBox.TextLength
            NMItersDefaultBox.SelectAll()
        End If

    End Sub

    Private Sub NMItersDefaultBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NMItersDefaultBox.KeyUp

        '  When Input Caceled
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            ' Restores the text saved in Tag by the Enter handler, then selects it all as after
            ' any other edit.
            NMItersDefaultBox.Text = NMItersDefaultBox.Tag
            '  Start Pos & Select All
            NMItersDefaultBox.SelectionStart = NMItersDefaultBox.TextLength
            NMItersDefaultBox.SelectAll()
        End If

    End Sub

    Private Sub NMItersDefaultBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NMItersDefaultBox.Leave
        TempText = ""
        ' Same five-character padding as Enter and Tab in KeyPress, so the text is normalised
        ' however focus leaves the box.
        NMItersDefaultBox.Text = VB6.Format(NMItersDefaultBox.Text, "@@@@@")
    End Sub

    ''' <summary>
    ''' Trial mode stops here before any global changes. Checkbox flags are written first, so if a
    ''' numeric field then fails validation the new flags stay in memory while IniSave is not called
    ''' and the dialog stays open.
    ''' </summary>
    Private Sub Settei_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Settei.Click

        If language = "ENG" Then
            If TrialFlag = 1 Then
                MsgBox("Not available for unregistered user.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If TrialFlag = 1 Then
                MsgBox("未登録版では設定変更はできません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If
        ' From here a run-time error continues with the next statement. For example, if Val
        ' returns a number too large for Integer, the assignment to Ij fails and Ij keeps its
        ' previous value.
        On Error Resume Next

        If DispChiefOpdCheck.Checked = False Then : DispChiefOpd = 0 : Else : DispChiefOpd = 1 : End If
        If DispBfPosCheck.Checked = False Then : DispBfPos = 0 : Else : DispBfPos = 1 : End If
        If DiffNoteCheck.Checked = False Then : DiffNote = 0 : Else : DiffNote = 1 : End If
        If DispRefSPHcheck.Checked = False Then : DispRefSPH = 0 : Else : DispRefSPH = 1 : End If
        If LDhilightCheck.Checked = False Then : LDhilight = 0 : Else : LDhilight = 1 : End If
        If CheckChiefRayPlot.Checked = False Then : ChiefRayPlotFlag = 0 : Else : ChiefRayPlotFlag = 1 : End If
        ' One checkbox drives two globals: GRMMTF and FftDirectFlag are both 1 when checked and
        ' both 0 otherwise.
        If CheckGRMMTF.Checked = False Then : GRMMTF = 0 : FftDirectFlag = 0 : Else : GRMMTF = 1 : FftDirectFlag = 1 : End If

        Dim mtf As Double, Ij As Integer

        '  PVOPD Limit default default
        mtf = Val(MTFswitchBox.Text)
        ' Val reads the leading number and skips the padding spaces; a box reading 0.000, or text
        ' with no leading number, yields 0 and is rejected.
        If mtf <= 0.0# Then
            If language = "ENG" Then
                MsgBox("P-V OPD must be > 0.0")
            Else
                MsgBox("D-MTF/G-MTF切替P-V OPDに負値が指定されました")
            End If
            MTFswitchBox.Focus()
            Exit Sub
        End If
        ' Reached only for a positive value; a rejected value leaves the earlier default in place
        ' and returns focus to the box.
        PVopdLimDefault = mtf

        ' LM Simplex Iterations default
        Ij = Val(NMItersDefaultBox.Text)
        ' Zero and negative counts are rejected; PVopdLimDefault has already been updated at this
        ' point.
        If Ij <= 0 Then
            If language = "ENG" Then
                MsgBox("Number Of Iterations must be > 0.")
            Else
                MsgBox("自動補正の逐次近似回数に0または負値が指定されました")
            End If
            NMItersDefaultBox.Focus()
            Exit Sub
        End If
        NM_ItMaxDefault = Ij
        ' NM_ItMaxSave receives the same value, so both copies match after a save.
        NM_ItMaxSave = NM_ItMaxDefault

        ' 2Mar07
        ' DLS Iterations default
        Ij = Val(LMItersDefaultBox.Text)
        If Ij <= 0 Then
            If language = "ENG" Then
                MsgBox("Number Of Iterations must be > 0.")
            Else
                MsgBox("自動補正の逐次近似回数に0または負値が指定されました")
            End If
            LMItersDefaultBox.Focus()
            Exit Sub
        End If
        LM_ItMaxDefault = Ij
        ' dlsIterMaxV is overwritten with the new DLS limit as well, not only the stored default.
        dlsIterMaxV = LM_ItMaxDefault

        ' IniSave is reached only after all three numeric fields pass validation.
        Call IniSave()

        ' Close raises FormClosed, which re-enables the main window before Activate brings it to
        ' the front.
        Me.Close()
        MIVIRO.Activate()

    End Sub

    ''' <summary>
    ''' Up returns to NMItersDefaultBox and Right moves to Cancel; every other key, Down and Left
    ''' included, is marked handled here.
    ''' </summary>
    Private Sub Settei_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Settei.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000


        If KeyCode = 38 Then
            NMItersDefaultBox.Focus()  ' Key UP
        ElseIf KeyCode = 39 Then
            Cancel.Focus()  ' Key Right
        Else
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Up also targets NMItersDefaultBox, so both lower buttons lead to the same text box; Left and
    ''' Right step along the row Settei, Cancel, HelpButton.
    ''' </summary>
    Private Sub Cancel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Cancel.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000
        If KeyCode = 38 Then
            NMItersDefaultBox.Focus()  ' Key Up
        ElseIf KeyCode = 37 Then
            Settei.Focus()  ' Key Left
        ElseIf KeyCode = 39 Then
            HelpButton.Focus()  ' Key Right
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Help is reached by generating an F1 press followed by a key-up for the same key, so it takes
    ''' the same path as a real F1, which the HelpProvider settings from Load answer.
    ''' </summary>
    Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpButton.Click
        Call KeybdEvent(VK_F1, 0, 0, 0)
        Call KeybdEvent(VK_F1, 0, KEYEVENTF_KEYUP, 0)

    End Sub

    ''' <summary>
    ''' Only Left is handled, making HelpButton the right end of the button row; other arrows keep
    ''' their default behaviour.
    ''' </summary>
    Private Sub HelpButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles HelpButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        If KeyCode = 37 Then
            Cancel.Focus()   ' Key Left
        End If
    End Sub

    ''' <summary>
    ''' DiffNoteCheck sits between DispBfPosCheck and DispRefSPHcheck.
    ''' </summary>
    Private Sub DiffNoteCheck_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DiffNoteCheck.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        If KeyCode = 38 Then
            DispBfPosCheck.Focus()   ' Key UP
        ElseIf KeyCode = 40 Then
            DispRefSPHcheck.Focus()   ' Key Down
        End If
    End Sub


    ''' <summary>
    ''' Up reaches DispChiefOpdCheck, the top checkbox, and Down continues to DiffNoteCheck.
    ''' </summary>
    Private Sub DispBfPosCheck_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DispBfPosCheck.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        If KeyCode = 38 Then
            DispChiefOpdCheck.Focus()   ' Key UP
        ElseIf KeyCode = 40 Then
            DiffNoteCheck.Focus()   ' Key Down
        End If
    End Sub

    ''' <summary>
    ''' Top of the vertical chain: only Down is handled, so Up keeps its default behaviour.
    ''' </summary>
    Private Sub DispChiefOpdCheck_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DispChiefOpdCheck.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        If KeyCode = 40 Then
            DispBfPosCheck.Focus()  ' Key Down
        End If
    End Sub

    ''' <summary>
    ''' Continues the checkbox chain downward from DiffNoteCheck to LDhilightCheck.
    ''' </summary>
    Private Sub DispRefSPHcheck_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DispRefSPHcheck.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        If KeyCode = 38 Then
            DiffNoteCheck.Focus()  ' Key UP
        ElseIf KeyCode = 40 Then
            LDhilightCheck.Focus()  ' Key Down
        End If
    End Sub

    ''' <summary>
    ''' Like Cancel, closes without writing any values back.
    ''' </summary>
    Private Sub MenuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuClose.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Same F1 press-and-release as HelpButton_Click.
    ''' </summary>
    Private Sub MenuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelp.Click
        Call KeybdEvent(VK_F1, 0, 0, 0)
        Call KeybdEvent(VK_F1, 0, KEYEVENTF_KEYUP, 0)
    End Sub

    ''' <summary>
    ''' Links DispRefSPHcheck above to CheckChiefRayPlot below.
    ''' </summary>
    Private Sub LDhilightCheck_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles LDhilightCheck.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = 38 Then
            DispRefSPHcheck.Focus()  ' Key UP
        ElseIf KeyCode = 40 Then
            CheckChiefRayPlot.Focus()  ' Key Down
        End If
    End Sub


    ''' <summary>
    ''' Mirrors NMItersDefaultBox_Click for the DLS iteration box.
    ''' </summary>
    Private Sub LMItersDefaultBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LMItersDefaultBox.Click
        '  Start Pos & Select All
        LMItersDefaultBox.SelectionStart = LMItersDefaultBox.TextLength
        LMItersDefaultBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Tag snapshot for the Escape undo, as in the other iteration box.
    ''' </summary>
    Private Sub LMItersDefaultBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LMItersDefaultBox.Enter
        '  Save Previous Input
        LMItersDefaultBox.Tag = LMItersDefaultBox.Text
        '  Start Pos & Select All
        LMItersDefaultBox.SelectionStart = LMItersDefaultBox.TextLength
        LMItersDefaultBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Up goes to MTFswitchBox and Down to NMItersDefaultBox, placing this box between them in the
    ''' chain.
    ''' </summary>
    Private Sub LMItersDefaultBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LMItersDefaultBox.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If KeyCode = 38 Then
            MTFswitchBox.Focus()  ' Key UP
        ElseIf KeyCode = 40 Then
            NMItersDefaultBox.Focus()  ' Key Down
        End If
    End Sub

    ''' <summary>
    ''' Same flow as NMItersDefaultBox_KeyPress: Enter and Tab pad the text, everything else goes to
    ''' InpInt with 4 as its second argument and is suppressed.
    ''' </summary>
    Private Sub LMItersDefaultBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LMItersDefaultBox.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Select Case Chr(KeyAscii)
            Case vbCr, vbTab 'CR,TAB
                TempText = ""
                LMItersDefaultBox.Text = VB6.Format(LMItersDefaultBox.Text, "@@@@@")
                KeyAscii = 0

            Case Else
                Call InpInt(LMItersDefaultBox, 4, Chr(KeyAscii))
                KeyAscii = 0

        End Select
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
            '  Start Pos & Select All
            LMItersDefaultBox.SelectionStart = LMItersDefaultBox.TextLength
            LMItersDefaultBox.SelectAll()
        End If
    End Sub

    Private Sub LMItersDefaultBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LMItersDefaultBox.KeyUp
        '  When Input Caceled
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            ' Restores the value saved on Enter and reselects it.
            LMItersDefaultBox.Text = LMItersDefaultBox.Tag
            '  Start Pos & Select All
            LMItersDefaultBox.SelectionStart = LMItersDefaultBox.TextLength
            LMItersDefaultBox.SelectAll()
        End If
    End Sub

    Private Sub LMItersDefaultBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LMItersDefaultBox.Leave
        TempText = ""
        ' Five-character padding, one narrower than the six used by Load.
        LMItersDefaultBox.Text = VB6.Format(LMItersDefaultBox.Text, "@@@@@")
    End Sub

    Private Sub CheckLdrawOpt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If KeyCode = 38 Then
            CheckChiefRayPlot.Focus()  ' Key UP
        ElseIf KeyCode = 40 Then
            CheckGRMMTF.Focus()  ' Key Down
        End If
    End Sub

    ''' <summary>
    ''' When ProgType starts with E, Down goes to CheckGRMMTF; for any other value Down skips it and
    ''' goes straight to MTFswitchBox. Up goes to LDhilightCheck either way.
    ''' </summary>
    Private Sub CheckChiefRayPlot_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CheckChiefRayPlot.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If VB.Left(ProgType, 1) = "E" Then
            If KeyCode = 38 Then
                LDhilightCheck.Focus()  ' Key UP
            ElseIf KeyCode = 40 Then
                CheckGRMMTF.Focus()  ' Key Down
            End If
        Else
            If KeyCode = 38 Then
                LDhilightCheck.Focus()  ' Key UP
            ElseIf KeyCode = 40 Then
                MTFswitchBox.Focus()  ' Key Down
            End If
        End If
    End Sub

    Private Sub MTFswitchBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MTFswitchBox.Click
        ' Only SelectAll is used here, unlike the iteration boxes, which also set SelectionStart
        ' first.
        MTFswitchBox.SelectAll()
    End Sub

    Private Sub MTFswitchBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MTFswitchBox.Enter
        ' Tag holds the text on entry so Escape in KeyUp can restore it.
        MTFswitchBox.Tag = MTFswitchBox.Text
        MTFswitchBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Down goes to LMItersDefaultBox; Up goes to CheckGRMMTF while it is visible, else to
    ''' CheckChiefRayPlot; every other key is marked handled.
    ''' </summary>
    Private Sub MTFswitchBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MTFswitchBox.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If KeyCode = 40 Then   ' Key Down
            LMItersDefaultBox.Focus()
        ElseIf KeyCode = 38 Then
            If CheckGRMMTF.Visible = True Then
                CheckGRMMTF.Focus()  ' Key Up
            Else
                CheckChiefRayPlot.Focus()  ' Key Up
            End If
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only Enter reformats here; Tab has no case of its own, so it reaches InpFloat like any other
    ''' character, with 13 and 0 as the extra arguments.
    ''' </summary>
    Private Sub MTFswitchBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MTFswitchBox.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Select Case Chr(KeyAscii)

            Case vbCr 'CR
                TempText = ""
                Dim DoubleDummy As Double
                DoubleDummy = Val(MTFswitchBox.Text)
                ' The format depends on magnitude: 0 gives 0.000, 0.25 gives 0.250 through
                ' #####0.000, while 1500 gives 1.500E+03 and 0.0005 gives 5.000E-04 in scientific
                ' form.
                If DoubleDummy = 0 Then
                    MTFswitchBox.Text = VB6.Format(DoubleDummy, "0.000")
                ElseIf Math.Abs(DoubleDummy) >= 1000 Or Math.Abs(DoubleDummy) < 0.001 Then
                    MTFswitchBox.Text = VB6.Format(DoubleDummy, "0.000E+00")
                Else
                    MTFswitchBox.Text = VB6.Format(DoubleDummy, "#####0.000")
                End If
                ' Right-aligns the result in 13 characters, the same width RSet uses in Load.
                MTFswitchBox.Text = VB6.Format(MTFswitchBox.Text, "@@@@@@@@@@@@@")
                KeyAscii = 0

            Case Else
                Call InpFloat(MTFswitchBox, 13, Chr(KeyAscii), 0)
                KeyAscii = 0

        End Select
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
            '  Select All
            MTFswitchBox.SelectAll()
        End If
    End Sub

    Private Sub MTFswitchBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MTFswitchBox.KeyUp
        '  When Input Caceled
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            ' Restores the text saved on Enter and reselects it.
            MTFswitchBox.Text = MTFswitchBox.Tag
            '  Select All
            MTFswitchBox.SelectAll()
        End If
    End Sub

    Private Sub MTFswitchBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MTFswitchBox.Leave
        TempText = ""
        Dim DoubleDummy As Double
        ' Same magnitude-based formatting and 13-character padding as the Enter key in KeyPress,
        ' so the text is normalised however focus leaves.
        DoubleDummy = Val(MTFswitchBox.Text)
        If DoubleDummy = 0 Then
            MTFswitchBox.Text = VB6.Format(DoubleDummy, "0.000")
        ElseIf Math.Abs(DoubleDummy) >= 1000 Or Math.Abs(DoubleDummy) < 0.001 Then
            MTFswitchBox.Text = VB6.Format(DoubleDummy, "0.000E+00")
        Else
            MTFswitchBox.Text = VB6.Format(DoubleDummy, "#####0.000")
        End If
        MTFswitchBox.Text = VB6.Format(MTFswitchBox.Text, "@@@@@@@@@@@@@")
    End Sub
    ''' <summary>
    ''' The Handles clause ties this handler to CheckGRMMTF; it links CheckChiefRayPlot above with
    ''' MTFswitchBox below.
    ''' </summary>
    Private Sub GRMMTF_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CheckGRMMTF.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If KeyCode = 38 Then
            CheckChiefRayPlot.Focus()  ' Key UP
        ElseIf KeyCode = 40 Then
            MTFswitchBox.Focus()  ' Key Down
        End If
    End Sub
End Class
