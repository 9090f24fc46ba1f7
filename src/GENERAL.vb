' Dialog that edits the shared evaluation conditions: up to five wavelengths with weights, the ray
' aiming mode, the aplanatic aiming option and the position of the image-side reference sphere.
' General_Load copies the shared globals (Nwave, WaveLen, RayAiming, IRefSphereImgPos and others)
' into the controls, keeps the old wavelength count and values, and disables the main MIVIRO
' window until FormClosed enables it again. The per-box Enter, KeyPress, KeyUp and Leave handlers
' keep each text formatted and save the entry text in Tag so Escape can restore it. They pass
' ordinary keystrokes to InpInt or InpFloat. SetteiButton_Click checks every field against the
' current optimisation setup before writing anything back, then refreshes the per-surface values
' in Rn, calls ReWriteLensSS and ConfirmE, and closes only if ConfirmE reports success.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class General
    Inherits System.Windows.Forms.Form
    '光線の入射条件等設定  04.6.7
    Sub Close_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Close_Renamed.Click
        Me.Close()
    End Sub

    Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
        ' The two calls press and then release virtual key &H70 (F1); the second passes the key-up
        ' flag &H2. HelpProvider1, set up in General_Load, answers F1 by opening topic 12003 of
        ' the help file.
        Call WIN7IntFace.KeybdEvent(&H70S, 0, 0, 0)
        Call WIN7IntFace.KeybdEvent(&H70S, 0, &H2S, 0)
    End Sub

    Private Sub IAplanatic_MouseDown(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)

    End Sub
    Private Sub Option2_Click()

    End Sub
    Private Sub Command2_Click()
        Me.Close()
    End Sub

    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        Me.Close()
    End Sub

    Private Sub CancelButton_Renamed_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CancelButton_Renamed.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' The modifier bits (Shift, Ctrl, Alt) sit in the upper word of KeyData, so integer
        ' division by &H10000 moves them down.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Up returns focus to whichever aplanatic radio button is checked. If neither is checked,
        ' focus stays where it is.
        If KeyCode = System.Windows.Forms.Keys.Up Then
            If AplanaticOption1.Checked = True Then
                AplanaticOption1.Focus()
            ElseIf AplanaticOption2.Checked = True Then
                AplanaticOption2.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            SetteiButton.Focus()
        End If
    End Sub

    Private Sub NwaveBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NwaveBox.Click
        ' Setting SelectionStart and then calling SelectAll leaves the whole count selected, so
        ' the next digit typed replaces it.
        NwaveBox.SelectionStart = Len(NwaveBox.Text)
        NwaveBox.SelectAll()
    End Sub
    '
    Private Sub NwaveBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NwaveBox.Enter
        NwaveBox.SelectionStart = Len(NwaveBox.Text)
        ' Tag keeps the text as it was on entry, so NwaveBox_KeyUp can restore it when Escape is
        ' pressed.
        NwaveBox.Tag = NwaveBox.Text
        NwaveBox.SelectAll()
    End Sub

    Private Sub NwaveBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NwaveBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Down jumps to the first wavelength box. Every other key is marked Handled.
        If KeyCode = System.Windows.Forms.Keys.Down Then
            WaveLenCombo(0).Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub NwaveBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NwaveBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim kaki As String
        kaki = Chr(KeyAscii)
        Dim checkBS As String = Chr(&H8S)
        Dim Enter As String = Chr(&HDS)
        ' Enter normalises the text to a whole number right-aligned in five characters. For
        ' example, "3" becomes "    3", and text that Val cannot read becomes "    0".
        If kaki = Enter Then
            Dim valu As Integer = Val(NwaveBox.Text)
            NwaveBox.Text = RSet(valu.ToString("0"), 5)
            eventArgs.Handled = True
            NwaveBox.SelectAll()
        Else
            ' Ordinary keystrokes go to InpInt with the limit 4. They are then marked Handled so
            ' the TextBox does not insert the character a second time.
            Call InpInt(NwaveBox, 4, kaki)
            eventArgs.Handled = True
            NwaveBox.SelectionStart = Len(NwaveBox.Text)
        End If
    End Sub

    Private Sub NwaveBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NwaveBox.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Escape puts back the text saved in Tag by NwaveBox_Enter.
            NwaveBox.Text = NwaveBox.Tag
            NwaveBox.SelectAll()
        End If
    End Sub

    '
    Private Sub NwaveBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NwaveBox.Leave
        ' TempText is shared with the Leave handlers of the wavelength and weight boxes. Those
        ' handlers reformat only while it is non-empty.
        TempText = ""
        Dim valu As Integer = Val(NwaveBox.Text)
        ' Leaving applies the same five-character integer formatting as Enter, so the value read
        ' by SetteiButton_Click always looks the same.
        NwaveBox.Text = RSet(valu.ToString("0"), 5)
    End Sub
    Private Sub PayOption1_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short)
        If KeyCode = System.Windows.Forms.Keys.Up Then
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            NwaveBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
        End If
    End Sub

    ''' <summary>
    ''' All checks run before any global is changed. Any early Exit Sub therefore leaves Nwave,
    ''' WaveLen, WaveWgt and the other settings exactly as General_Load found them.
    ''' </summary>
    Private Sub SetteiButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SetteiButton.Click
        Dim i, NwaveNew As Short
        Dim wwaru As String
        Dim Wlen As String
        Dim nextW As String
        Dim Wlen1, Wwgt, SumWwgt As Double
        Dim iVarType As Short, j, k As Short, ASnum As Short, A, B, bf As String
        Dim WaveLengthOld, WaveWeightOld As Double, irev As Short
        Dim v, w, wr, hensu As Double
        Dim iope As Short, NiByteck As Char, icheck As Short
        Dim topnum As Short
        Dim iMaterial As Short, Name As String, iCatalog As Short, igo As Short, WaveR, M, indexconfirm As Short
        Dim N, iwave, jsw As Short
        Dim wk() As Double
        'UPGRADE_WARNING: 配列 hd, wd はこのステートメント内に初期化できます。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BD0-BE3D-7087533F8D26"' をクリックしてください。
        Dim hd(5), wd(5) As Double
        wwaru = ""
        NwaveNew = Val(NwaveBox.Text)
        ' The count must be 1 to 5 because the dialog has exactly five wavelength and weight
        ' boxes, and hd and wd have room for indices 1 to 5.
        If NwaveNew < 1 Or NwaveNew > 5 Then
            If Language = "ENG" Then
                MsgBox("Input value is invalid. " & vbCrLf & "Number of Wavelengths should be >=1 and <=5.", MsgBoxStyle.Exclamation, AppName)
            Else
                MsgBox("波長数が適切ではありません" & vbCrLf & " （1 <= N <= 5） が必要です", MsgBoxStyle.Exclamation, AppName)
            End If
            NwaveBox.Focus()
            Exit Sub
        End If
        If Nvariab > 0 Then
            ASnum = 0
            For i = 1 To Nvariab
                ' A single optimisation variable of type "NV" is enough to require at least three
                ' wavelengths.
                If VariabType(i) = "NV" Then
                    ASnum = 3
                    Exit For
                End If
            Next i
            If ASnum = 3 And NwaveNew < 3 Then
                If Language = "ENG" Then
                    A = "Variables(defined in [Optimize][Set Variables]) include 'NV',"
                    A = A & vbCrLf & "then, the number of wavelengths should be >=3."
                Else
                    A = "[自動補正]の変数設定でタイプNV(アッベ数）を変数に指定している面が含まれています。"
                    A = A & vbCrLf & "波長数は 3以上 に限定されます。"
                End If
                MsgBox(A, MsgBoxStyle.Exclamation, AppName)
                NwaveBox.Focus()
                Exit Sub
            End If
        End If
        If Noperand > 0 Then
            For i = 1 To Noperand
                ' OpeType entries are compared with a trailing blank ("SYSAC2 "), so the stored
                ' names are padded to seven characters. The match must keep that padding.
                If (OpeType(i) = "SYSAC2 " Or OpeType(i) = "CH_LC2 ") And NwaveNew < 2 Then
                    If Language = "ENG" Then
                        A = "Merit Function of optimization (defined in [Optimize][Set Merit Function]) include 'SYSAC2' or 'CH_LC2'."
                        A = A & vbCrLf & "then, the number of wavelengths should be >=2."
                    Else
                        A = "[自動補正]の評価関数が SYSAC2 または CH_LC2 を要素に含んでいます。"
                        A = A & vbCrLf & "波長数は 2以上に限定されます。"
                    End If
                    MsgBox(A, MsgBoxStyle.Exclamation, AppName)
                    NwaveBox.Focus()
                    Exit Sub
                End If
                If (OpeType(i) = "SYSAC3 " Or OpeType(i) = "CH_LC3 ") And NwaveNew < 3 Then
                    If Language = "ENG" Then
                        A = "Merit Function(defined in [Optimize][Set Merit Function]) includes 'SYSAC3' or 'CH_LC3'."
                        A = A & vbCrLf & "then, the number of wavelengths should be >=3."
                    Else
                        A = "[自動補正]の評価関数が SYSAC3 または CH_LC3 を要素に含んでいます。"
                        A = A & vbCrLf & "波長数は 3以上 に限定されます。"
                    End If
                    MsgBox(A, MsgBoxStyle.Exclamation, AppName)
                    NwaveBox.Focus()
                    Exit Sub
                End If
                B = Mid(OpeType(i), 1, 3)
                jsw = jsOpe(i)
                ' Only the first three letters are compared, so any YFA, XFA or SPD operand is
                ' caught. It is rejected when its wavelength number jsOpe is above the new count.
                ' For example, jsOpe 4 with a new count of 3 fails.
                If (B = "YFA" Or B = "XFA" Or B = "SPD") And jsw > NwaveNew Then
                    If Language = "ENG" Then
                        A = "Merit Function(defined in [Optimize][Set Merit Function]) includes 'SPDRAD', 'YFAN...' or 'XFAN...' "
                        A = A & vbCrLf & "with wavelength number larger than the indicated Nbr of Wavelengths."
                    Else
                        A = "[自動補正]の評価関数が 波長数より大きい波長番号指定の SPDRAD, YFAN... または XFAN... を要素に含んでいます。"
                    End If
                    MsgBox(A, MsgBoxStyle.Exclamation, AppName)
                    NwaveBox.Focus()
                    Exit Sub
                End If
            Next i
        End If
        SumWwgt = 0
        ' First pass: each active wavelength must be positive and each weight non-negative. Only
        ' the first NwaveNew rows are checked; rows beyond the count are ignored.
        For i = 1 To NwaveNew
            Wlen = WaveLenCombo(i - 1).Text
            k = 0
            Call nextString(Wlen, wwaru)
            Wlen1 = Val(Wlen)
            If Wlen1 <= 0 Then
                If Language = "ENG" Then
                    MsgBox("Wavelength should be >=0.0", MsgBoxStyle.Exclamation, AppName)
                Else
                    MsgBox("波長は正値であることが必要です。", MsgBoxStyle.Exclamation, AppName)
                End If
                WaveLenCombo(i - 1).Focus()
                Exit Sub
            End If
            Wwgt = Val(WaveWgtBox(i - 1).Text)
            If Wwgt < 0 Then
                If Language = "ENG" Then
                    MsgBox("The weight of wavelength should be >=0.0 .", MsgBoxStyle.Exclamation, AppName)
                Else
                    MsgBox("負値の波長荷重があります。", MsgBoxStyle.Exclamation, AppName)
                End If
                WaveWgtBox(i - 1).Focus()
                Exit Sub
            End If
            SumWwgt = SumWwgt + Wwgt
        Next i
        ' Weights may be zero one by one, but not all together. For example, weights 0, 0, 1 pass,
        ' while 0, 0, 0 are rejected and focus goes to the first weight box.
        If SumWwgt <= 0 Then
            If Language = "ENG" Then
                MsgBox("Total weight of wavelengths should be > 0 .", MsgBoxStyle.Exclamation, AppName)
            Else
                MsgBox("波長荷重の合計が正値になりません。", MsgBoxStyle.Exclamation, AppName)
            End If
            WaveWgtBox(0).Focus()
            Exit Sub
        End If
        ' Second pass: the parsed wavelengths go into hd(1..N) and the weights into wd(1..N). Each
        ' new wavelength is compared with all earlier ones.
        For i = 1 To NwaveNew
            Wlen = WaveLenCombo(i - 1).Text
            ' RevPoland.s_pointer is reset before each nextString call.
            RevPoland.s_pointer = 0
            Call nextString(Wlen, wwaru)
            hd(i) = Val(wwaru)
            If i > 1 Then
                For j = 1 To i - 1
                    ' The duplicate test compares the parsed numbers, not the text. Entries such
                    ' as ".5876" and "0.58760" count as the same wavelength.
                    If hd(i) = hd(j) Then
                        If Language = "ENG" Then
                            MsgBox("Duplicate wavelength", MsgBoxStyle.Exclamation, AppName)
                        Else
                            MsgBox("同じ波長が複数使われています", MsgBoxStyle.Exclamation, AppName)
                        End If
                        WaveLenCombo(i - 1).Focus()
                        Exit Sub
                    End If
                Next j
            End If
            wd(i) = Val(WaveWgtBox(i - 1).Text)
        Next i
        ' From here on the shared state is written. Only WaveLen and WaveWgt entries 1 to Nwave
        ' are overwritten; higher entries keep their old values.
        Nwave = NwaveNew
        irev = 0 : For i = 1 To Nwave
            If WaveLen(i) <> hd(i) Then irev = irev + 1
            WaveLen(i) = hd(i)
            WaveWgt(i) = Val(WaveWgtBox(i - 1).Text)
        Next i
        ReDim wk(5)
        v = WavelenOld(1)
        w = WavelenOld(2)
        wr = WavelenOld(3)

        ' Surfaces 0 to Msurf get fresh per-wavelength Rn values, because the wavelength list may
        ' have just changed.
        For N = 0 To Msurf
            ''********************************** Glass Name ************************
            Name = GLname(N)
            '                ***** Glass Type *******
            If Name = "AIR" Then
                For iwave = 1 To Nwave
                    ' AIR gets the value 1 at every wavelength.
                    Rn(N, iwave) = 1
                Next iwave
            ElseIf Name = "REFL" Then
                For iwave = 1 To Nwave
                    ' REFL takes the negated value of the surface before it, wavelength by
                    ' wavelength, so surfaces must be processed in increasing order.
                    Rn(N, iwave) = -(Rn(N - 1, iwave))
                Next iwave
            ElseIf Mid(Name, 1, 6) = "GLASS_" Or Mid(Name, 1, 1) = "_" Then

            Else
                '                        **** Search Catalog ****
                iMaterial = 0
                ' iSearchSurf is set before SearchCtlg is called, so the lookup result is tied to
                ' the current surface.
                iSearchSurf = N
                Call SearchCtlg(GLname(N), iMaterial)
            End If
        Next N

        ' NwaveOld is the count saved in General_Load, so ReWriteLensSS receives the wavelength
        ' count from before this edit.
        Call ReWriteLensSS(NwaveOld)
        If RayAimingButton0.Checked = True Then
            RayAiming = 0
        Else
            RayAiming = 1
        End If
        IncidentTelecen = 0
        iope = 0
        ' If neither aplanatic option is checked, AplanaticAiming keeps its previous value.
        If AplanaticOption1.Checked = True Then
            AplanaticAiming = 0
        ElseIf AplanaticOption2.Checked = True Then
            AplanaticAiming = 1
        End If
        EntPupilScale = 1.0#
        ' The reference sphere position is recovered by matching the displayed text in the current
        ' language. Texts must match the items inserted in General_Load exactly. Unmatched text
        ' leaves IRefSphereImgPos unchanged.
        If Language = "ENG" Then
            If RefSphereImgPosBox.Text = "Exit Pupil" Then
                IRefSphereImgPos = 0
            ElseIf RefSphereImgPosBox.Text = "Last Surface" Then
                IRefSphereImgPos = 1
            ElseIf RefSphereImgPosBox.Text = "Infinite" Then
                IRefSphereImgPos = 2
            End If
        Else
            If RefSphereImgPosBox.Text = "射出瞳位置" Then
                IRefSphereImgPos = 0
            ElseIf RefSphereImgPosBox.Text = "レンズ最終面" Then
                IRefSphereImgPos = 1
            ElseIf RefSphereImgPosBox.Text = "無限遠" Then
                IRefSphereImgPos = 2
            End If
        End If
        igo = 0
        k = 0
        ' ConfirmE reports through igo. A non-zero value keeps the dialog open, although the
        ' settings above have already been stored.
        Call ConfirmE(k, igo)
        If igo <> 0 Then Exit Sub

        Me.Close()
    End Sub
    '
    Private Sub General_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub
    '
    Private Sub General_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The dialog's offset from the main window is saved here so General_Load can reopen it at
        ' the same relative spot. For example, MIVIRO.Top 100 and Me.Top 160 give OutGCY 60.
        ComAnalysis.OutGCY = Me.Top - MIVIRO.Top
        ComAnalysis.OutGCX = Me.Left - MIVIRO.Left
        MIVIRO.Enabled = True
        If ComAnalysis.LensDrawnFlag = 1 Then LensDrawG.Enabled = True
        ' Focus goes back to the cell of the lens grid at ComAnalysis.LDcol and LDrow.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
        MIVIRO.Lens.Focus()
    End Sub

    Private Sub General_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim iwl As Short
        Dim hlppath As New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        ' The help file is looked up in the hlp folder next to the executable. SetHelpKeyword with
        ' the TopicId navigator opens topic 12003 when F1 is pressed.
        HelpProvider1.HelpNamespace = hlppath.Directory.FullName & "\hlp\MIVIRO.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TopicId)
        HelpProvider1.SetHelpKeyword(Me, "12003")
        ' The dialog is placed at the offset from MIVIRO saved by the last FormClosed. TopMost
        ' keeps it above the main window.
        Me.TopMost = True
        Me.Top = MIVIRO.Top + ComAnalysis.OutGCY
        Me.Left = MIVIRO.Left + ComAnalysis.OutGCX
        Me.Width = 650
        Me.Height = 500
        If Language = "ENG" Then
            Me.Text = "General Evaluation Conditions"
            Close_Renamed.Text = "Close"
            Help.Text = "Help"
            comment.Text = "(Note)To make NW(Abbe NUmber) variable in optimization, number of wavelengths " & vbCrLf & "must be >=3 And wavwlength 1,2,3 are ｄ,F,C Or e,F',C' in order."
            Label7.Text = "Nbr of Wavelengths"
            Label2.Text = "No."
            Label4.Text = "Wavelength(m^-6)"
            Label5.Text = "Weight"
            _Label3_0.Text = "1"
            _Label3_1.Text = "2"
            _Label3_2.Text = "3"
            _Label3_3.Text = "4"
            _Label3_4.Text = "5"
            Label1.Text = "Ref Sphere Rad at Image"
            RayAimingModeLabel.Text = "Ray Aiming Mode"
            RayAimingButton1.Text = "Wide Angle"
            RayAimingButton0.Text = "Standard"
            Label13.Text = "Fractional Ray Coordinate for Standard Ray Aiming Mode"
            AplanaticOption1.Text = "Ray Coord on EP"
            AplanaticOption2.Text = "Ray Direction Cosine"
            SetteiButton.Text = "OK(Set)"
            CancelButton_Renamed.Text = "Close(Cancel)"
        Else
            Me.Text = "評価条件の設定"
            Close_Renamed.Text = "閉じる"
            Help.Text = "ヘルプ"
            comment.Text = "(注意)自動補正でアッベ数NVを変数にする場合は、波長数が3以上で、波長1,2,3 は" & vbCrLf & "順にｄ,F,Cまたは e,F',C'が前提です。"

            Label7.Text = "波長数"
            Label2.Text = "波長No."
            Label4.Text = "波長(ﾐｸﾛﾝ単位)"
            Label5.Text = "荷重"
            _Label3_0.Text = "1"
            _Label3_1.Text = "2"
            _Label3_2.Text = "3"
            _Label3_3.Text = "4"
            _Label3_4.Text = "5"
            Label1.Text = "像側参照球面位置の指定"
            RayAimingModeLabel.Text = "入射光線照準モード"
            RayAimingButton1.Text = "広角"
            RayAimingButton0.Text = "標準"
            Label13.Text = "入射光の開口比率座標の定義　(入射光線照準モードの'標準'に適用)"
            AplanaticOption1.Text = "光線の瞳座標比率"
            AplanaticOption2.Text = "光線の方向余弦比率"
            SetteiButton.Text = "設 定"
            CancelButton_Renamed.Text = "閉じる(取消)"
        End If
        TempText = ""
        For iwl = 0 To 4
            WaveLenCombo(iwl).Items.Clear()
            ' All five boxes show their stored wavelength with six decimals, right-aligned in 16
            ' characters, even when Nwave is below five. For example, 0.5875618 shows as "
            ' 0.587562".
            WaveLenCombo(iwl).Text = RSet(WaveLen(iwl + 1).ToString("0.000000"), 16)
            WaveLenCombo(iwl).SelectionStart = WaveLenCombo(iwl).SelectionLength
        Next iwl
        For iwl = 0 To 4
            ' Each box gets the same 17 preset entries. Each entry is a wavelength in micrometres
            ' followed by a short label for the spectral line.
            WaveLenCombo(iwl).Items.Insert(0, "1.1523    (HeNe)")
            WaveLenCombo(iwl).Items.Insert(1, "1.082989    (He)")
            WaveLenCombo(iwl).Items.Insert(2, "1.0640     (YAG)")
            WaveLenCombo(iwl).Items.Insert(3, "1.01398    t(Hg)")
            WaveLenCombo(iwl).Items.Insert(4, ".85211     s(Cs)")
            WaveLenCombo(iwl).Items.Insert(5, ".9400    GaAsLED")
            WaveLenCombo(iwl).Items.Insert(6, ".656273     C(H)")
            WaveLenCombo(iwl).Items.Insert(7, ".64385    C'(Cd)")
            WaveLenCombo(iwl).Items.Insert(8, ".632800     HeNe")
            WaveLenCombo(iwl).Items.Insert(9, ".5892938   D(Na)")
            WaveLenCombo(iwl).Items.Insert(10, ".5875618   d(He)")
            WaveLenCombo(iwl).Items.Insert(11, ".546074    e(Hg)")
            WaveLenCombo(iwl).Items.Insert(12, ".4861327    F(H)")
            WaveLenCombo(iwl).Items.Insert(13, ".4799914  F'(Cd)")
            WaveLenCombo(iwl).Items.Insert(14, ".435834    g(Hg)")
            WaveLenCombo(iwl).Items.Insert(15, ".40466     h(Hg)")
            WaveLenCombo(iwl).Items.Insert(16, ".36501     i(Hg)")
        Next iwl
        '
        If Language = "ENG" Then
            RayAimingButton0.Text = "Standard"    '入射光線照準モード：標準
            RayAimingButton1.Text = "Wide Angle"
        Else
            RayAimingButton0.Text = "標準"    '入射光線照準モード：標準
            RayAimingButton1.Text = "広角"
        End If
        ' RayAiming 0 selects Standard; any other value selects Wide Angle.
        If RayAiming = 0 Then
            RayAimingButton0.Checked = True
        Else
            RayAimingButton1.Checked = True
        End If
        For iwl = 0 To 2
            RefSphereImgPosBox.Items.Clear()
        Next iwl
        If Language = "ENG" Then
            RefSphereImgPosBox.Items.Insert(0, "Exit Pupil")
            RefSphereImgPosBox.Items.Insert(1, "Last Surface")
            RefSphereImgPosBox.Items.Insert(2, "Infinite")
        Else
            RefSphereImgPosBox.Items.Insert(0, "射出瞳位置")
            RefSphereImgPosBox.Items.Insert(1, "レンズ最終面")
            RefSphereImgPosBox.Items.Insert(2, "無限遠")
        End If

        ' An IRefSphereImgPos outside 0 to 2 leaves the box text empty. SetteiButton_Click then
        ' matches nothing and keeps the old value.
        If IRefSphereImgPos = 0 Then
            If Language = "ENG" Then
                RefSphereImgPosBox.Text = "Exit Pupil"
            Else
                RefSphereImgPosBox.Text = "射出瞳位置"
            End If
        ElseIf IRefSphereImgPos = 1 Then
            If Language = "ENG" Then
                RefSphereImgPosBox.Text = "Last Surface"
            Else
                RefSphereImgPosBox.Text = "レンズ最終面"
            End If
        ElseIf IRefSphereImgPos = 2 Then
            If Language = "ENG" Then
                RefSphereImgPosBox.Text = "Infinite"
            Else
                RefSphereImgPosBox.Text = "無限遠"
            End If
        End If
        ' The current wavelength count and all five wavelengths are kept as they stood on opening,
        ' for SetteiButton_Click to use later.
        NwaveOld = Nwave
        For iwl = 1 To 5
            WavelenOld(iwl) = WaveLen(iwl)
        Next iwl
        ' The main window and the lens drawing stay disabled while this dialog is open. FormClosed
        ' enables them again.
        MIVIRO.Enabled = False
        If ComAnalysis.LensDrawnFlag = 1 Then LensDrawG.Enabled = False
    End Sub
    'UPGRADE_WARNING: イベント SetteiButton.KeyDown は、メニュー ショートカットとともに発生します。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="37DA2739-37B5-433C-8717-6B70D848B6BC"' をクリックしてください。
    Private Sub SetteiButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SetteiButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Same arrow-key navigation as the Close(Cancel) button, except that Right moves to it.
        If KeyCode = System.Windows.Forms.Keys.Up Then
            If AplanaticOption1.Checked = True Then
                AplanaticOption1.Focus()
            ElseIf AplanaticOption2.Checked = True Then
                AplanaticOption2.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            CancelButton_Renamed.Focus()
        End If
    End Sub

    Private Sub WaveLenCombo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WaveLenCombo.Click
        ' WaveLenCombo is a control array, so GetIndex turns the sender back into a slot number
        ' from 0 to 4.
        Dim index As Short = WaveLenCombo.GetIndex(sender)
        WaveLenCombo(index).SelectionStart = WaveLenCombo(index).SelectionLength
        WaveLenCombo(index).SelectAll()
    End Sub

    Private Sub WaveLenCombo_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WaveLenCombo.Enter
        Dim index As Short = WaveLenCombo.GetIndex(sender)
        WaveLenCombo(index).SelectionStart = WaveLenCombo(index).SelectionLength
        ' The text on entry is saved in Tag for the Escape handling in WaveLenCombo_KeyUp.
        WaveLenCombo(index).Tag = WaveLenCombo(index).Text
        WaveLenCombo(index).SelectAll()
    End Sub

    Private Sub WaveLenCombo_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles WaveLenCombo.KeyDown

    End Sub

    Private Sub WaveLenCombo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles WaveLenCombo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim index As Short = WaveLenCombo.GetIndex(eventSender)
        Dim value As Double
        Dim kaki, Enter As String, checkBS As String
        kaki = Chr(KeyAscii)
        Enter = Chr(&HDS)
        ' Enter reformats the value. Zero gives "0.000000". A magnitude of 100000 or more, or
        ' below 0.00001, uses exponent form, so 0.000001 becomes "1.000000E-06". Anything else
        ' uses six fixed decimals, so 0.656273 stays "0.656273".
        If kaki = Enter Then
            TempText = ""
            value = Val(WaveLenCombo(index).Text)
            If value = 0 Then
                WaveLenCombo(index).Text = VB6.Format(value, "#####0.000000")
            ElseIf Math.Abs(value) >= 100000.0# Or Math.Abs(value) < 0.00001 Then
                WaveLenCombo(index).Text = VB6.Format(value, "0.000000E+00")
            Else
                WaveLenCombo(index).Text = VB6.Format(value, "#####0.000000")
            End If
            ' The sixteen "@" placeholders right-align the formatted text in a 16-character field,
            ' the same width General_Load uses.
            WaveLenCombo(index).Text = VB6.Format(WaveLenCombo(index).Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            ' Other keystrokes go to InpFloat with the length 12.
            Call InpFloat(WaveLenCombo(index), 12, kaki, 0)
            KeyAscii = 0
        End If
        ' Both branches set KeyAscii to 0, so every key press ends with KeyChar set to Chr(0) and
        ' Handled set to True. The text changes only through the code above.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            WaveLenCombo(index).SelectAll()
            WaveLenCombo(index).SelectionStart = WaveLenCombo(index).SelectionLength
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub WaveLenCombo_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WaveLenCombo.KeyUp
        Dim index As Short = WaveLenCombo.GetIndex(sender)
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Escape restores the text saved in Tag by WaveLenCombo_Enter and places the caret
            ' after it.
            WaveLenCombo(index).Text = WaveLenCombo(index).Tag
            WaveLenCombo(index).SelectAll()
            WaveLenCombo(index).SelectionStart = WaveLenCombo(index).SelectionLength
        End If
    End Sub

    Private Sub WaveLenCombo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WaveLenCombo.Leave
        Dim index As Short = WaveLenCombo.GetIndex(eventSender)
        Dim Wlen2 As Double
        Dim Wlen1, nextW As String
        Wlen1 = WaveLenCombo(index).Text
        RevPoland.s_pointer = 0
        ' The text is run through nextString first, and the number is read from its second
        ' argument nextW rather than from the raw text.
        Call nextString(Wlen1, nextW)
        ' Reformatting happens only while TempText is non-empty. After Enter has already formatted
        ' the box and cleared TempText, leaving does not format it again.
        If TempText <> "" Then
            TempText = ""
            Wlen2 = Val(nextW)
            ' Same three cases as on Enter, except that the fixed format is written "0.000000".
            ' This gives the same digits for these values.
            If Wlen2 = 0 Then
                WaveLenCombo(index).Text = VB6.Format(Wlen2, "0.000000")
            ElseIf Math.Abs(Wlen2) >= 100000.0# Or Math.Abs(Wlen2) < 0.00001 Then
                WaveLenCombo(index).Text = VB6.Format(Wlen2, "0.000000E+00")
            Else
                WaveLenCombo(index).Text = VB6.Format(Wlen2, "0.000000")
            End If
            WaveLenCombo(index).Text = VB6.Format(WaveLenCombo(index).Text, "@@@@@@@@@@@@@@@@")
        Else
        End If
    End Sub

    Private Sub WaveWgtBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WaveWgtBox.Click
        Dim Index As Short = WaveWgtBox.GetIndex(sender)
        WaveWgtBox(Index).SelectionStart = Len(WaveWgtBox(Index).Text)
        WaveWgtBox(Index).SelectAll()
    End Sub

    Private Sub WaveWgtBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WaveWgtBox.Enter
        Dim Index As Short = WaveWgtBox.GetIndex(sender)
        ' The weight box works like the wavelength box: whole text selected on entry, and the
        ' original text kept in Tag for Escape.
        WaveWgtBox(Index).SelectionStart = Len(WaveWgtBox(Index).Text)
        WaveWgtBox(Index).Tag = WaveWgtBox(Index).Text
        WaveWgtBox(Index).SelectAll()
    End Sub

    Private Sub WaveWgtBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles WaveWgtBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = WaveWgtBox.GetIndex(eventSender)
        ' Arrow keys move through the weights as a column. Down from the fifth box goes to the
        ' reference sphere selector, Up from the first goes to the wavelength count, and Left
        ' moves to the wavelength box on the same row.
        If KeyCode = System.Windows.Forms.Keys.Down And Index < 4 Then
            WaveWgtBox(Index + 1).Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down And Index = 4 Then
            RefSphereImgPosBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index >= 1 Then
            WaveWgtBox(Index - 1).Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index = 0 Then
            NwaveBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            WaveLenCombo(Index).Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub WaveWgtBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles WaveWgtBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = WaveWgtBox.GetIndex(eventSender)
        Dim value As Double
        Dim kaki, Enter As String, checkBS As String
        kaki = Chr(KeyAscii)
        Enter = Chr(&HDS)
        If kaki = Enter Then
            TempText = ""
            ' Enter reformats the weight with the same rules as a wavelength. For example, 1
            ' becomes "1.000000", right-aligned in 16 characters.
            value = Val(WaveWgtBox(Index).Text)
            If value = 0 Then
                WaveWgtBox(Index).Text = VB6.Format(value, "#####0.000000")
            ElseIf Math.Abs(value) >= 100000.0# Or Math.Abs(value) < 0.00001 Then
                WaveWgtBox(Index).Text = VB6.Format(value, "0.000000E+00")
            Else
                WaveWgtBox(Index).Text = VB6.Format(value, "#####0.000000")
            End If
            WaveWgtBox(Index).Text = VB6.Format(WaveWgtBox(Index).Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            ' Weights pass the length 16 to InpFloat, where wavelengths pass 12.
            Call InpFloat(WaveWgtBox(Index), 16, kaki, 0)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            WaveWgtBox(Index).SelectAll()
            WaveWgtBox(Index).SelectionStart = Len(WaveWgtBox(Index).Text)
        End If
    End Sub

    Private Sub WaveWgtBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WaveWgtBox.KeyUp
        Dim index As Short = WaveWgtBox.GetIndex(sender)
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Escape restores the weight text saved in Tag by WaveWgtBox_Enter.
            WaveWgtBox(index).Text = WaveWgtBox(index).Tag
            WaveWgtBox(index).SelectAll()
        End If
    End Sub

    Private Sub WaveWgtBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WaveWgtBox.Leave
        Dim value As Double
        Dim index As Short = WaveWgtBox.GetIndex(eventSender)
        ' The weight is reformatted only while TempText is non-empty, so a value already formatted
        ' by Enter is left as it is.
        If TempText <> "" Then
            TempText = ""
            value = Val(WaveWgtBox(index).Text)
            If value = 0 Then
                WaveWgtBox(index).Text = VB6.Format(value, "0.000000")
            ElseIf Math.Abs(value) >= 100000.0# Or Math.Abs(value) < 0.00001 Then
                WaveWgtBox(index).Text = VB6.Format(value, "0.000000E+00")
            Else
                WaveWgtBox(index).Text = VB6.Format(value, "0.000000")
            End If
            WaveWgtBox(index).Text = VB6.Format(WaveWgtBox(index).Text, "@@@@@@@@@@@@@@@@")
        Else
        End If
    End Sub

End Class
