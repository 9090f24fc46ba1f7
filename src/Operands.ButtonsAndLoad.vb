' Handles the merit-function editor's button row, its arrow-key moves, and its opening and
' closing, plus the start/end surface boxes (jsOpeBox, jeOpeBox). Load fills the element-type and
' target-mode lists in the chosen language and sets default field text. It places the form at an
' offset from MIVIRO that FormClosed saved, and disables MIVIRO (and LensDrawG when LensDrawnFlag
' is 1) until the editor closes. DelButton removes one element from the parallel Ope* arrays and
' redraws the list with OperandOut. The j boxes keep their text from entry in Tag so Escape can
' restore it, and they right-align the text on commit.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class Operands
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナ で生成されたコード "
    ''' <summary>
    ''' Arrow keys move focus inside the editor: Up goes to the weight box, Down to the type list,
    ''' and Left/Right step along the button row Add, Delete, Change, Close.
    ''' </summary>
    Private Sub ChangeButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ChangeButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData divided by &H10000 leaves the modifier bits, so Shift gives 1, Ctrl gives 2 and
        ' Alt gives 4 (Ctrl+Shift gives 3).
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            OpeWeightBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            OpeTypComboBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            CloseButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            DelButton.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Closes the editor and OptimHyouji, and re-enables the windows that Load disabled: MIVIRO
    ''' always, LensDrawG only when a lens drawing is open.
    ''' </summary>
    Public Sub MenuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuClose.Click
        Me.Close()
        OptimHyouji.Close()
        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
    End Sub
    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        Me.Close()
        OptimHyouji.Close()
        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
    End Sub
    ''' <summary>
    ''' Close is the last button in the row, so Right is marked handled instead of moving focus on.
    ''' </summary>
    Private Sub CloseButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CloseButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            OpeWeightBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            OpeTypComboBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            eventArgs.Handled = True
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            ChangeButton.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Deletes the element whose 1-based number is in OpeNbrBox from every parallel Ope* array,
    ''' which hold elements at indices 1..Noperand.
    ''' </summary>
    Private Sub DelButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DelButton.Click
        Dim Which, i As Short
        ' An empty list is rejected with a message in the current language, and focus moves to the
        ' type list so the user can add an element.
        If Noperand <= 0 Then
            Dim Message As String
            If Language = "ENG" Then
                Message = "No element."
            Else
                Message = "構成要素が有りません"

            End If
            MsgBox(Message, MsgBoxStyle.OkOnly, AppName)
            OpeTypComboBox.Focus()
            Exit Sub
        End If
        ' Val gives 0 when the text has no leading number, so a blank or non-numeric box fails the
        ' range check below.
        Which = Val(OpeNbrBox.Text)
        If (Which < 1) Or (Noperand < Which) Then
            If Language = "ENG" Then
                MsgBox("Invalid element number.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("範囲外の要素番号が指定されました", MsgBoxStyle.OkOnly, AppName)
            End If
            OpeNbrBox.Focus()
            Exit Sub
        End If

        ' The match includes the trailing space, so only a stored type of exactly "ROBUST " clears
        ' IRobust.
        If OpeType(Which) = "ROBUST " Then IRobust = 0

        ' The count is lowered before shifting, so the loop's upper bound is already the new
        ' count. Example: deleting 2 of 5 makes Noperand 4, and i = 2..4 copies entries 3..5 down
        ' into 2..4.
        Noperand = Noperand - 1
        ' With one element left, Which can only be 1. Nothing needs shifting, and the arrays
        ' shrink to upper bound 0, keeping only the unused index-0 slot.
        If (Noperand <= 0) Then
            OpeTypComboBox.Focus()
            ReDim Preserve OpeType(Noperand), _
            jsOpe(Noperand), jeOpe(Noperand), jOpe(Noperand), OpeTgtMode(Noperand), OpeTarget(Noperand), OpeWeight(Noperand), OpeObj(Noperand), _
            OpeRefY(Noperand), OpeRefX(Noperand), OpeElmt(Noperand), OpeValue(Noperand), OpeWeightedValue(Noperand)
            OperandOut()
            Exit Sub
        End If

        For i = Which To Noperand
            OpeType(i) = OpeType(i + 1)
            OpeObj(i) = OpeObj(i + 1)
            OpeRefY(i) = OpeRefY(i + 1)
            OpeRefX(i) = OpeRefX(i + 1)
            jsOpe(i) = jsOpe(i + 1)
            jeOpe(i) = jeOpe(i + 1)
            jOpe(i) = jOpe(i + 1)
            OpeTarget(i) = OpeTarget(i + 1)
            OpeTgtMode(i) = OpeTgtMode(i + 1)
            OpeWeight(i) = OpeWeight(i + 1)
            OpeElmt(i) = OpeElmt(i + 1)
            OpeValue(i) = OpeValue(i + 1)
        Next i

        ' After the shift, the last slot holds a copy of its neighbour, and ReDim Preserve cuts it
        ' off so every array's bound matches Noperand again.
        ReDim Preserve OpeType(Noperand), _
          jsOpe(Noperand), jeOpe(Noperand), jOpe(Noperand), OpeTgtMode(Noperand), OpeTarget(Noperand), OpeWeight(Noperand), OpeObj(Noperand), _
          OpeRefY(Noperand), OpeRefX(Noperand), OpeElmt(Noperand), OpeValue(Noperand), OpeWeightedValue(Noperand)

        OptimHyouji.Hide()
        OperandOut()
        OptimHyouji.Show()

    End Sub
    ''' <summary>
    ''' From Delete, Left goes to Add and Right goes to Change.
    ''' </summary>
    Private Sub DelButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DelButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            OpeWeightBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            OpeTypComboBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            ChangeButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            AddButton.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Sets up the editor each time it opens. The text and lists set here are what Add/Change read
    ''' when the user has typed nothing.
    ''' </summary>
    Private Sub Operands_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim X As Double
        Dim fi As New IO.FileInfo(Application.ExecutablePath)

        ' The help file is found in the hlp folder beside the executable. Pressing F1 on this form
        ' opens topic ID 13101.
        HelpProvider1.HelpNamespace = fi.Directory.FullName & "\hlp\MIVIRO.chm"
        HelpProvider1.SetHelpNavigator(Me, Windows.Forms.HelpNavigator.TopicId)
        HelpProvider1.SetHelpKeyword(Me, "13101")

        OperandMessage.Visible = False : OperandMessage.Text = ""
        OpeNbrBox.Text = "     "
        ' The "@" format right-aligns text in a field of one character per "@", so five spaces
        ' become six.
        OpeNbrBox.Text = VB6.Format(OpeNbrBox.Text, "@@@@@@")

        If Language = "ENG" Then
            Me.Text = "Merit Function Editor"
            MenuClose.Text = "Close"
            MnuTemplate.Text = "Template"
            MnuClear.Text = "Clear"
            Help.Text = "Help"
            AddButton.Text = "Add"
            DelButton.Text = "Delete"
            ChangeButton.Text = "Change"
            CloseButton.Text = "Close"
            ' Labels use the field-angle and stop-coordinate wording only when RayAiming is 1 and
            ' the magnitude of Th(0) is at least 100000000; otherwise they use the object-height
            ' and pupil wording. The Japanese branch keeps the designer's labels.
            If RayAiming = 1 And Math.Abs(Th(0)) >= 100000000.0 Then
                ObjLabel.Text = "Frac Field Angle(Fraction of 'Semi Field Angle')"
                RefLabel.Text = "Fractional Stop Coordinate"
            Else
                ObjLabel.Text = "Frac Obj Height(Fraction of 'Object Height')"
                RefLabel.Text = "Fractional Ent Pupil Coord"
            End If
            Label13.Text = "Element Nbr"
            Label14.Text = "Used only for [Delete] or [Change]."
            Label15.Text = "The following items are used for [Add] or [Change]"
            TypeLabel.Text = "Element Type"
            TargetLabel.Text = "Target"
            Label1.Text = "Mode"
            WeightLabel.Text = "Weight"

            ' Both language branches insert the same 34 codes (indices 0–33) in the same order, so
            ' a list index names the same element type in either language.
            OpeTypComboBox.Items.Insert(0, "SYSEFL :Effective focal length")
            OpeTypComboBox.Items.Insert(1, "SYSPOW :Power")
            OpeTypComboBox.Items.Insert(2, "SYSMAG :Lateral magnigication")
            OpeTypComboBox.Items.Insert(3, "SYSNAI :NA at Image")
            OpeTypComboBox.Items.Insert(4, "SYSLEN :Distance from srf_i to srf_j along Axis")
            OpeTypComboBox.Items.Insert(5, "SYSAC2 :Axial color for wave 2")
            OpeTypComboBox.Items.Insert(6, "SYSAC3 :Axial color for wave 3")
            OpeTypComboBox.Items.Insert(7, "SYSPAY :Height of paraxial marginal ray at srf_i")
            OpeTypComboBox.Items.Insert(8, "SYSPCY :Height of paraxial chief ray at Srf_i")
            OpeTypComboBox.Items.Insert(9, "SYSPAU :Ray slope of of paraxial marginal ray at srf_i")
            OpeTypComboBox.Items.Insert(10, "SYSPCU :Ray slope of paraxial chief ray at srf_i")
            OpeTypComboBox.Items.Insert(11, "CH_DIS% :% Distortion of chief ray")
            OpeTypComboBox.Items.Insert(12, "CH_LC2 :Lateral color of chioef ray for wave 2")
            OpeTypComboBox.Items.Insert(13, "CH_LC3 :Lateral color of chioef ray for wave 3")
            OpeTypComboBox.Items.Insert(14, "SPDRAD :Radius of spot diagram")
            OpeTypComboBox.Items.Insert(15, "RAYLEN :Distance along raytrace from i to i+1 srf")
            OpeTypComboBox.Items.Insert(16, "RAYCOY :Y coordinate of raytrace at srf i")
            OpeTypComboBox.Items.Insert(17, "RAYCOX :X coordinate of raytrace at srf i")
            OpeTypComboBox.Items.Insert(18, "RAYTANY :Y slope(Tan) of raytrace after refract at srf_i")
            OpeTypComboBox.Items.Insert(19, "RAYTANX :X slope(Tan) of raytrace after refract at srf_i")
            OpeTypComboBox.Items.Insert(20, "CH_ASM :Meridionai field sag fo chief ray")
            OpeTypComboBox.Items.Insert(21, "CH_ASS :Sagittal field sag fo chief ray")
            OpeTypComboBox.Items.Insert(22, "CH_ASZ :CH_ASM + CH_ASS)/2.0")
            OpeTypComboBox.Items.Insert(23, "CH_ASD :(CH_ASM - CH_ASS）")
            OpeTypComboBox.Items.Insert(24, "RAYIANG :Angle of incidenc at srf_i(deg)")
            OpeTypComboBox.Items.Insert(25, "RAYRANG :Angle of refraction at srf_i(deg)")
            OpeTypComboBox.Items.Insert(26, "RAY_DY :Y displacement with respect to chief ray")
            OpeTypComboBox.Items.Insert(27, "RAY_DX :X displacement with respect to chief ray")
            OpeTypComboBox.Items.Insert(28, "RAY_DR :Sqrt(RAY_DY^2 + RAY_DX^2)")

            OpeTypComboBox.Items.Insert(29, "RAYCODY :Y displacement with respect to chief ray at srf_i")
            OpeTypComboBox.Items.Insert(30, "YFANDY : RMS DY for YFAN j rays")
            OpeTypComboBox.Items.Insert(31, "XFANDX :RMS DX for XFAN j rays")
            OpeTypComboBox.Items.Insert(32, "YFANMAX :Maximum of Abs(DY) for YFAN j rays")
            OpeTypComboBox.Items.Insert(33, "XFANMAX :Maximum of Abs(DX) for XFAN j rays")
        Else
            OpeTypComboBox.Items.Insert(0, "SYSEFL 焦点距離")
            OpeTypComboBox.Items.Insert(1, "SYSPOW パワー")
            OpeTypComboBox.Items.Insert(2, "SYSMAG 倍率")
            OpeTypComboBox.Items.Insert(3, "SYSNAI 像側NA")
            OpeTypComboBox.Items.Insert(4, "SYSLEN i面からj面までの光軸上距離")
            OpeTypComboBox.Items.Insert(5, "SYSAC2 第2波長の軸上色収差")
            OpeTypComboBox.Items.Insert(6, "SYSAC3 第3波長の軸上色収差")
            OpeTypComboBox.Items.Insert(7, "SYSPAY i面での近軸軸上光線の高さ")
            OpeTypComboBox.Items.Insert(8, "SYSPCY i面での近軸主光線の高さ")
            OpeTypComboBox.Items.Insert(9, "SYSPAU i面での近軸軸上光線の射出傾角")
            OpeTypComboBox.Items.Insert(10, "SYSPCU i面での近軸主光線の射出傾角")
            OpeTypComboBox.Items.Insert(11, "CH_DIS% 主光線の%歪曲収差")
            OpeTypComboBox.Items.Insert(12, "CH_LC2 主光線第2波長の倍率色収差")
            OpeTypComboBox.Items.Insert(13, "CH_LC3 主光線第3波長の倍率色収差")
            OpeTypComboBox.Items.Insert(14, "SPDRAD スポットダイアグラム半径")
            OpeTypComboBox.Items.Insert(15, "RAYLEN i面～次面の光路に沿う距離")
            OpeTypComboBox.Items.Insert(16, "RAYCOY 実光線のi面への入射Y座標")
            OpeTypComboBox.Items.Insert(17, "RAYCOX 実光線のi面への入射X座標")
            OpeTypComboBox.Items.Insert(18, "RAYTANY 実光線のi面での射出Y傾角(Tan値)")
            OpeTypComboBox.Items.Insert(19, "RAYTANX 実光線のi面での射出X傾角(Tan値)")
            OpeTypComboBox.Items.Insert(20, "CH_ASM 主光線の子午方向像面湾曲")
            OpeTypComboBox.Items.Insert(21, "CH_ASS 主光線の球欠方向像面湾曲")
            OpeTypComboBox.Items.Insert(22, "CH_ASZ 主光線の平均像面湾曲（CH_ASM + CH_ASS)/2.0")
            OpeTypComboBox.Items.Insert(23, "CH_ASD 主光線の非点隔差（CH_ASM - CH_ASS）")
            OpeTypComboBox.Items.Insert(24, "RAYIANG 実光線のi面への入射角(deg)")
            OpeTypComboBox.Items.Insert(25, "RAYRANG 実光線のi面での屈折角(deg)")
            OpeTypComboBox.Items.Insert(26, "RAY_DY 実光線の横収差DY")
            OpeTypComboBox.Items.Insert(27, "RAY_DX 実光線の横収差DX")
            OpeTypComboBox.Items.Insert(28, "RAY_DR 実光線の横収差DR")

            OpeTypComboBox.Items.Insert(29, "RAYCODY 実光線のi面への入射Y座標-主光線Y座標")
            OpeTypComboBox.Items.Insert(30, "YFANDY j本の等間隔子午光線の横収差DYのRMS値")
            OpeTypComboBox.Items.Insert(31, "XFANDX j本の等間隔球欠光線の横収差DXのRMS値")
            OpeTypComboBox.Items.Insert(32, "YFANMAX j本の等間隔子午光線の横収差DYの最大絶対値")
            OpeTypComboBox.Items.Insert(33, "XFANMAX j本の等間隔球欠光線の横収差DXの最大絶対値")
        End If

        X = 0.0#

        ' The inner format gives six decimals ("0.000000"), and the outer one right-aligns that in
        ' 16 characters.
        OpeObjBox.Text = VB6.Format(VB6.Format(X, "0.000000"), "@@@@@@@@@@@@@@@@")
        OpeRefYBox.Text = VB6.Format(VB6.Format(X, "0.000000"), "@@@@@@@@@@@@@@@@")
        OpeRefXBox.Text = VB6.Format(VB6.Format(X, "0.000000"), "@@@@@@@@@@@@@@@@")

        jsOpeBox.Text = "     "
        jsOpeBox.Text = VB6.Format(jsOpeBox.Text, "@@@@@@")
        jeOpeBox.Text = "     "
        jeOpeBox.Text = VB6.Format(jeOpeBox.Text, "@@@@@@")

        X = 0.0#

        OpeTargetBox.Text = VB6.Format(VB6.Format(X, "0.000000"), "@@@@@@@@@@@@@@@@")
        If Language = "ENG" Then
            ' Target modes sit at indices 0–3 in the same order in both languages: target, upper
            ' bound, lower bound, display only.
            OpeTgtModeComboBox.Items.Insert(0, "TGT: Target")
            OpeTgtModeComboBox.Items.Insert(1, "HIB: Heighest Boundary")
            OpeTgtModeComboBox.Items.Insert(2, "LOB: Lowest Boundary")
            OpeTgtModeComboBox.Items.Insert(3, "DSP: Display Only")
        Else
            OpeTgtModeComboBox.Items.Insert(0, "TGT 目標値指定")
            OpeTgtModeComboBox.Items.Insert(1, "HIB 上限値指定")
            OpeTgtModeComboBox.Items.Insert(2, "LOB 下限値指定")
            OpeTgtModeComboBox.Items.Insert(3, "DSP 表示指定")
        End If

        ' A new element's weight defaults to 1.000000, while object, pupil and target values
        ' default to 0.
        X = 1.0#

        OpeWeightBox.Text = VB6.Format(VB6.Format(X, "0.000000"), "@@@@@@@@@@@@@@@@")

        ' IoptimState stays 2 while the editor is open, and FormClosed sets it back to 0.
        IoptimState = 2

        Me.StartPosition = Windows.Forms.FormStartPosition.Manual

        ' Reopens at the offset from MIVIRO saved by FormClosed, so the dialog keeps its place
        ' relative to the main window.
        Me.Top = MIVIRO.Top + ComAnalysis.OutELY
        Me.Left = MIVIRO.Left + ComAnalysis.OutELX
        ' A saved offset that puts the form at or past the screen's top or left edge is reset to
        ' 30. Example: MIVIRO.Top 10 with OutELY -50 gives -40, which becomes 30.
        If Me.Top <= 0 Then Me.Top = 30
        If Me.Left <= 0 Then Me.Left = 30

        ' The lens grid's current cell is set back to LDcol, LDrow.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow)

        ' Disabling the main window (and the lens drawing if shown) keeps the user in this editor
        ' until one of the close paths re-enables them.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False

    End Sub
    ''' <summary>
    ''' Every way of closing the form ends here. It saves the position for the next Load and undoes
    ''' the disabling and IoptimState change made by Load.
    ''' </summary>
    Private Sub Operands_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.StartPosition = Windows.Forms.FormStartPosition.Manual
        ' Stores the position relative to MIVIRO, not the absolute position, so Load can restore it
        ' after the main window moves.
        ComAnalysis.OutELY = Me.Top - MIVIRO.Top
        ComAnalysis.OutELX = Me.Left - MIVIRO.Left

        MIVIRO.Enabled = True
        IoptimState = 0

        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True

        OptimHyouji.Close()

        ' Focus goes back to the same lens-grid cell that Load selected, so the user returns to
        ' where they were.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow)
        MIVIRO.Lens.Focus()

    End Sub
    ''' <summary>
    ''' Sends a synthetic F1 press and release, so the HelpProvider set up in Load opens topic 13101
    ''' as if F1 had been pressed.
    ''' </summary>
    Public Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
        Call KeybdEvent(KeyCode.F1, 0, 0, 0)
        Call KeybdEvent(KeyCode.F1, 0, KEYEVENTF.KEYUP, 0)

    End Sub
    ''' <summary>
    ''' Selecting all on click lets the next typed digits replace the old value.
    ''' </summary>
    Private Sub jeOpeBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles jeOpeBox.Click
        jeOpeBox.SelectAll()
    End Sub
    ''' <summary>
    ''' The text on entry is kept in Tag so Escape in KeyUp can put it back.
    ''' </summary>
    Private Sub jeOpeBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles jeOpeBox.Enter
        jeOpeBox.Tag = jeOpeBox.Text
        jeOpeBox.SelectAll()
    End Sub
    ''' <summary>
    ''' Up and Down move to the start box and the target box. Every other key is marked handled
    ''' here, and characters are dealt with in KeyPress.
    ''' </summary>
    Private Sub jeOpeBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles jeOpeBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            jsOpeBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            OpeTargetBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab commits by right-aligning the text in five characters. Any other character goes
    ''' to InpInt with 4 and this box. Both paths set KeyAscii to 0, so the typed character never
    ''' reaches the box directly, and the text is selected again.
    ''' </summary>
    Private Sub jeOpeBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles jeOpeBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim KeyAsciiS As String
        KeyAsciiS = Chr(KeyAscii)

        Dim TAB = vbTab
        Dim Bs = Chr(8) 'back space
        Dim MDY As String = vbCr

        If KeyAsciiS = MDY Or KeyAsciiS = TAB Then
            ' The shared TempText is cleared on commit, as it is in Leave.
            TempText = ""
            jeOpeBox.Text = VB6.Format(jeOpeBox.Text, "@@@@@")
            KeyAscii = 0
        Else
            Call InpInt(Me.jeOpeBox, 4, KeyAsciiS)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            jeOpeBox.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Escape restores the text saved in Tag on entry, undoing edits made since focus arrived.
    ''' </summary>
    Private Sub jeOpeBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles jeOpeBox.KeyUp
        If e.KeyCode = Keys.Escape Then
            jeOpeBox.Text = jeOpeBox.Tag
            jeOpeBox.SelectAll()
        End If

    End Sub
    ''' <summary>
    ''' Leaving by mouse or code applies the same clearing and five-character alignment as Enter or
    ''' Tab.
    ''' </summary>
    Private Sub jeOpeBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles jeOpeBox.Leave

        TempText = ""
        jeOpeBox.Text = VB6.Format(jeOpeBox.Text, "@@@@@")

    End Sub
    ''' <summary>
    ''' The start box follows the same pattern as jeOpeBox: a click selects all, and entering saves
    ''' the text in Tag for Escape.
    ''' </summary>
    Private Sub jsOpeBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles jsOpeBox.Click
        jsOpeBox.SelectAll()
    End Sub
    Private Sub jsOpeBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles jsOpeBox.Enter
        jsOpeBox.Tag = jsOpeBox.Text
        jsOpeBox.SelectAll()
    End Sub
#End Region
End Class
