' Handles the main form's menu and button clicks for lens-data work: showing results, the licence
' text, the aberration window, a text editor, exit, creating a new lens and opening lens or other
' data files. Most handlers first refuse to act while a spreadsheet cell is being edited (EditOpen
' = 1 with non-empty TempText), choosing the message language from Language. Evaluation handlers
' also require the last medium to be air, then set the shared RayInterFace/EvalInterFace codes
' before showing a secondary form. The new and open handlers ask whether to save an open lens. Yes
' hands off to a save dialog and stops, so the user must pick the menu again; No clears the editor
' state.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Unlike the other handlers, this one checks only that lens data is open and has no
    ''' pending-cell-edit guard of its own.
    ''' </summary>
    Private Sub LensListButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LensListButton.Click
        Dim C As String
        '３次収差係数の表示 (デフォルトの収差表示法) 

        If EditOpen = 0 Then
            If Language = "ENG" Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.OkOnly, AppName)
            End If
            Exit Sub
        End If

        If (EditOpen = 1 And TempText <> "") Then
        End If

        ' Both interface codes get the same value before Rout is shown, following the pattern of
        ' LongiAbe_Click, which sets both to 12 before showing its own window.
        RayInterFace = -3
        EvalInterFace = -3
        ' Rout is shown with its graph menu hidden and its Copy item visible.
        Rout.MnuGraph.Visible = False
        Rout.Copy.Visible = True

        Rout.Show()
        ' Math.Abs compares only the magnitude, so an entry of -1 passes as air just as 1 does;
        ' the entry checked is row Msurf - 1, column 1 of Rn.
        If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Exclamation, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Exclamation, AppName)
            End If
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Builds the licence text in both languages, stores the one matching Language in FileText,
    ''' then reopens ELSMSG next to the main form.
    ''' </summary>
    Public Sub LicenseInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LicenseInfo.Click
        Dim Index As Short = LicenseInfo.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
        Dim J1, J2, J3 As String

        ' Same pending-edit guard as the other handlers: a cell with uncommitted text must be
        ' confirmed with Enter or cancelled with Esc first.
        If Language = "ENG" Then
            If EditOpen = 1 And TempText <> "" Then
                J3 = "Before leaving spreadsheet cell, "
                J3 = J3 & Chr(13) & Chr(10) & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(J3, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If (EditOpen = 1 And TempText <> "") Then
                J3 = "データセルに入力中です。"
                J3 = J3 & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(J3, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If
        ' Sets the main form's font size to 10 points before the licence window is prepared.
        Me.Font = VB6.FontChangeSize(Me.Font, 10)
        ' Each line break is a CR LF pair from Chr(13) and Chr(10); J1 is the Japanese text and J2
        ' the English one, and only one of them is used below.
        J1 = "     　　    MIVIRO 光学レンズ設計･評価ソフトウェア 使用ライセンス" + Chr(13) + Chr(10)
        J1 = J1 + Chr(13) + Chr(10) + "                                     　　         　　　ELSラボ" + Chr(13) + Chr(10) + Chr(13) + Chr(10)
        J1 = J1 + Chr(13) + Chr(10) + "本ソフトウェア（以下、本ソフトウェアの関連資料も含む）のユーザは、"
        J1 = J1 + Chr(13) + Chr(10) + "日本国内において各一台のコンピュータ上で非独占的に本ソフトウェアを"
        J1 = J1 + Chr(13) + Chr(10) + "使用することができます。本ソフトウェアのコピーは、バックアップ目的"
        J1 = J1 + Chr(13) + Chr(10) + "に対してのみ許されます。本ソフトウェアを解析、改変もしくは逆アセン"
        J1 = J1 + Chr(13) + Chr(10) + "ブルすることはできません。本ソフトウェアの著作権、所有権など知的財"
        J1 = J1 + Chr(13) + Chr(10) + "産権はユーザに移転しません。また、本ソフトウェの使用ライセンスを、"
        J1 = J1 + Chr(13) + Chr(10) + "第三者に譲渡､貸与することはできません｡"
        J1 = J1 + Chr(13) + Chr(10) + "本ソフトウェアの使用または使用不能から生ずるユーザの個人的利益や"
        J1 = J1 + Chr(13) + Chr(10) + "事業利益の損失、業務や事業の中断、情報の損失を含む直接あるいは間接"
        J1 = J1 + Chr(13) + Chr(10) + "のいかなる損害に対しても、ELSラボは、責任を負わないものとし、いか"
        J1 = J1 + Chr(13) + Chr(10) + "なる補償もしません。たとえELSラボが、かかる損害の可能性について知ら"
        J1 = J1 + Chr(13) + Chr(10) + "されていたり、知っていた場合でも同様です。" + Chr(13) + Chr(10)

        J2 = "     　　    MIVIRO End-User License" + Chr(13) + Chr(10)
        J2 = J2 + Chr(13) + Chr(10) + "                                                         MIVIRO Lab" + Chr(13) + Chr(10) + Chr(13) + Chr(10)
        J2 = J2 + Chr(13) + Chr(10) + "MIVIRO software, including all subsequent updates and related programs "
        J2 = J2 + Chr(13) + Chr(10) + "provided by MIVIRO Lab for use with MIVIRO software, may be used by only"
        J2 = J2 + Chr(13) + Chr(10) + "one user at a time on one computer at a time." + Chr(13) + Chr(10)
        J2 = J2 + Chr(13) + Chr(10) + "Copies of the MIVIRO software may be made only for backup purposes. "
        J2 = J2 + Chr(13) + Chr(10) + "MIVIRO software may not be translated, modified, reverese-engineered, "
        J2 = J2 + Chr(13) + Chr(10) + "de-compiled, or disassembled." + Chr(13) + Chr(10)
        J2 = J2 + Chr(13) + Chr(10) + "Any intellectual property rights including ownership of the MIVIRO "
        J2 = J2 + Chr(13) + Chr(10) + "software or copyright is not transferred to the user. " + Chr(13) + Chr(10)
        J2 = J2 + Chr(13) + Chr(10) + "MIVIRO software may not be sublicensed, leased, or transferred to "
        J2 = J2 + Chr(13) + Chr(10) + "third parties without the express consent in writing of MIVIRO Lab. "
        J2 = J2 + Chr(13) + Chr(10)
        J2 = J2 + Chr(13) + Chr(10) + "MIVIRO Lab will not be liable for any damages, whether direct or"
        J2 = J2 + Chr(13) + Chr(10) + "consequential, including damages for loss of business profits,"
        J2 = J2 + Chr(13) + Chr(10) + "business interruption, loss of information, or other loss, "
        J2 = J2 + Chr(13) + Chr(10) + "arising out of the use of or inability to use MIVIRO software, "
        J2 = J2 + Chr(13) + Chr(10) + "even if MIVIRO Lab has been advised of, or is otherwise aware of "
        J2 = J2 + Chr(13) + Chr(10) + "the possibility of such damages."
        ' FileText is assigned before ELSMSG is shown, so the window is built after the text is in
        ' place.
        If Language = "ENG" Then
            FileText = J2
        Else
            FileText = J1
        End If
        ' Closing first means the settings below apply to a freshly shown window, not to one left
        ' open by an earlier click.
        ELSMSG.Close()
        ' Manual start position is needed for the Top/Left offsets (30 down, 50 right of the main
        ' form) to take effect instead of default placement.
        ELSMSG.StartPosition = FormStartPosition.Manual
        ELSMSG.Top = Me.Top + 30
        ELSMSG.Left = Me.Left + 50
        ELSMSG.Width = 650
        ELSMSG.Height = 400
        If Language = "ENG" Then
            ELSMSG.Text = "MIVIRO End-User License"
        Else
            ELSMSG.Text = "ELSユーザライセンス"
        End If
        ELSMSG.Show()
    End Sub
    ''' <summary>
    ''' Opens the RayEval3 aberration window once lens data is open, no cell edit is pending, the
    ''' image space is air and Confirm reports no problem.
    ''' </summary>
    Public Sub LongiAbe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LongiAbe.Click
        Dim D4, D5 As Short
        Dim J3 As String

        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And TempText <> "" Then
                J3 = "Before leaving spreadsheet cell, "
                J3 = J3 & Chr(13) & Chr(10) & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(J3, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If (EditOpen = 1 And TempText <> "") Then
                J3 = "データセルに入力中です。"
                J3 = J3 & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(J3, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If


        ' On failure the grid's current cell moves to column 4 of row RowCount - 2, so the user
        ' lands on the entry to correct; with 10 rows that is cell (4, 8).
        If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, AppName)
            End If
            Lens.CurrentCell = Lens.Item(LDcol, LDrow)
            Exit Sub
        Else
            ' D4 is set to 0 before the call, and any nonzero value left in it afterwards stops
            ' the handler before the window opens.
            D4 = 0 : D5 = 0
            Confirm(D5, D4)
            If D4 <> 0 Then Exit Sub
        End If

        ' Mode 12 is set for both interface codes; the single-ray plot flag is cleared and defocus
        ' reset, so the window always starts undefocused.
        RayInterFace = 12
        EvalInterFace = 12
        PlotSingleRayFlag = 0
        DefocusZ = 0

        ' Placed 30 pixels right of and below the main form, with a fixed height of 570.
        RayEval3.StartPosition = FormStartPosition.Manual
        RayEval3.Top = Me.Top + 30
        RayEval3.Left = Me.Left + 30
        RayEval3.Height = 570
        RayEval3.Show()
    End Sub
    ''' <summary>
    ''' After the same pending-edit guard, launches the system text editor as a separate process
    ''' with normal focus.
    ''' </summary>
    Public Sub Memocho_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Memocho.Click
        Dim Index As Short = Memocho.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
        Dim XX As Object
        Dim J3 As String
        If Language = "ENG" Then
            If EditOpen = 1 And TempText <> "" Then
                J3 = "Before leaving spreadsheet cell, "
                J3 = J3 & Chr(13) & Chr(10) & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(J3, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If (EditOpen = 1 And TempText <> "") Then
                J3 = "データセルに入力中です。"
                J3 = J3 & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(J3, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If
        'Ｗindows NOTEPAD.EXEの呼び出し
        XX = Shell("Notepad.exe", AppWinStyle.NormalFocus)
    End Sub
    ''' <summary>
    ''' Closing the main form ends this handler's work; no save prompt is made here.
    ''' </summary>
    Public Sub Menu_End_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Menu_End.Click
        Dim X8, Dmsg As Object
        Me.Close()
    End Sub
    ''' <summary>
    ''' Resets the whole lens state to defaults and opens NewLensData so the user can define a new
    ''' lens from blank fields.
    ''' </summary>
    Public Sub Menu_New_Lens_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Menu_New_Lens.Click
        Dim Index As Short = Menu_New_Lens.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
        Dim XX As Object
        Dim D9 As String
        Dim D4, D2, D1 As Short
        Dim DD3 As String

        If Language = "ENG" Then
            If EditOpen = 1 And TempText <> "" Then
                DD3 = "Before leaving spreadsheet cell, "
                DD3 = DD3 & Chr(13) & Chr(10) & "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(DD3, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 1 And TempText <> "" Then
                DD3 = "編集セルに入力中です。"
                DD3 = DD3 & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(DD3, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If

        ' With a lens open, the user chooses between saving it (handler stops) and discarding it
        ' (editor is cleared and creation continues).
        If EditOpen = 1 Then
            If Language = "ENG" Then
                DD3 = "Lens Data Is Open." & Chr(13) & Chr(10) & "Do you save it?" & Chr(13) & Chr(10) & "If [No] Is selected, [Create New Lens] window Is opened." & Chr(13) & Chr(10) & "If [Yes] Is selected, [Save Lens As ...] window Is opened."
            Else
                DD3 = "開かれているレンズデータがあります。" & Chr(13) & Chr(10) & "保存しますか。" & Chr(13) & Chr(10) & "(いいえ) を選ぶと『新規レンズデータの生成』ウィンドウが開かれます" & Chr(13) & Chr(10) & "(はい) を選ぶと『名前を付けてレンズデータを保存』ウィンドウが開かれます" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "(はい) の場合、『新規レンズデータの生成』を開くためには、" & Chr(13) & Chr(10) & "再度 [新規レンズデータ]メニューを選ぶ必要があります。" & Chr(13) & Chr(10)
            End If
            ' MessageBox.Show returns a DialogResult, and the comparison with MsgBoxResult.Yes
            ' works because both enums give Yes the value 6.
            XX = MessageBox.Show(Me, DD3, AppName, MessageBoxButtons.YesNo)
            If XX = MsgBoxResult.Yes Then
                SaveLensFileDialog()
                Exit Sub
            Else
                ' Discard path: closes the drawing window, clears the open/new flags and hides
                ' every editor control, several of them looked up by name through Me.Controls,
                ' then restores the plain title.
                LensDrawG.Close()
                LensDrawnFlag = 0
                EditOpen = 0
                NewDataFlag = 0
                Kakunin.Visible = False
                Me.Controls("LensListButton").Visible = False
                Me.Controls("EditorComment").Visible = False
                LensDrawButton.Visible = False
                TraButton.Visible = False
                Me.Controls("EditLabel").Visible = False
                EditCloseLabel.Visible = False
                EditClose.Visible = False
                EditIns.Visible = False
                EditDel.Visible = False
                EditCopy.Visible = False
                EditCut.Visible = False
                EditPaste.Visible = False
                AspDataLabel.Visible = False
                AspDataName.Visible = False
                Lens.Visible = False
                Me.Text = CopyRight
                Me.Controls("EFLlabel").Visible = False
                Me.Controls("APERTlabel").Visible = False
                Me.Controls("FIELDlabel").Visible = False
                Me.Controls("EflBox").Visible = False
                Me.Controls("ApertBox").Visible = False
                Me.Controls("FieldBox").Visible = False
                ParaxLabel.Visible = False
                Me.Controls("MagLabel").Visible = False
                Me.Controls("MagBox").Visible = False
                PrimeWavLenLabel.Visible = False
                PrimeWavLenBox.Visible = False
            End If
        End If
        ' Values assigned after IniSet, AbbeCoef and SSopen take precedence over anything those
        ' calls set for the same variables.
        NEditLines = 0

        IniSet()
        AbbeCoef()
        SSopen()
        D9 = ""
        CurDataFile = ""
        ' LensOrAsp = 1 marks lens data, and the wavelength count starts at 1.
        LensOrAsp = 1
        Nwave = 1
        'レンズのエディタ初期設定
        IRefSphereImgPos = 0
        ' Pickup tables are cleared for surfaces 0 to Msurf in all three columns; with Msurf = 5
        ' that is 6 × 3 entries in each array.
        For D1 = 0 To Msurf
            For D2 = 1 To 3
                PickRefSurf(D1, D2) = 0
                PickCoef(D1, D2) = 0
            Next
        Next
        '自動面の消去
        For D1 = 1 To Msurf
            ' Solve settings are cleared only for surfaces 1 to Msurf; surface 0 has no solve
            ' entries reset here.
            iSolvCv(D1) = 0
            iSolvTh(D1) = 0
            CvSolV(D1) = 0
            ThSolV(D1) = 0
        Next
        ' Clears the three GThNbr entries, turns incident telecentricity off, and sets aplanatic
        ' aiming and the entrance-pupil scale back to 1.
        GThNbr(1) = 0
        GThNbr(2) = 0
        GThNbr(3) = 0
        IncidentTelecen = 0
        D4 = 0
        AplanaticAiming = 1
        EntPupilScale = 1
        WaveLen(1) = 0.58756 : WaveLen(2) = 0.48613 : WaveLen(3) = 0.65627
        WaveLen(4) = 0.546074 : WaveLen(5) = 0.4358343
        WaveWgt(1) = 1 : WaveWgt(2) = 1 : WaveWgt(3) = 1 : WaveWgt(4) = 1 : WaveWgt(5) = 1
        ' Iteration limits for both optimisers are restored to their default constants.
        NM_ItMaxSave = NM_ItMaxDefault
        DlsIterMaxV = LM_ItMaxDefault
        ' The three input fields are emptied before NewLensData is shown, so no values carry over
        ' from an earlier lens.
        NewLensData.Controls.Item("DataName").Text = ""
        NewLensData.Controls.Item("NbrData").Text = ""
        NewLensData.Controls.Item("NbrWave").Text = ""
        NewLensData.Show()
    End Sub
    ''' <summary>
    ''' Not wired to a menu event; it is called with an index passed ByRef, and it opens RegFile for
    ''' data other than lens files.
    ''' </summary>
    Private Sub Menu_Open_Data_Click(ByRef Index As Short)
        Dim Dmsg As Object
        Dim DM9 As String
        ' Yes saves through HozonWithNamaeU and stops; No only resets the title, leaving the
        ' editor controls as they are.
        If EditOpen = 1 Then
            Dim DD3 As String
            If Language = "ENG" Then
                DD3 = "Save the current lens to file?"
                Dmsg = MessageBox.Show(Me, DD3, AppName, MessageBoxButtons.YesNo)
            Else
                DD3 = "開かれているデータエディタがあります。" & Chr(13) & Chr(10) & "保存しますか"
                Dmsg = MessageBox.Show(Me, DD3, AppName, MessageBoxButtons.YesNo)
            End If

            If Dmsg = MsgBoxResult.Yes Then
                HozonWithNamaeU()
                Exit Sub
            Else
                Me.Text = CopyRight
            End If
        End If

        ' LensOrAsp is fixed to 2 here, so the ElseIf branch is the one taken.
        LensOrAsp = 2 'レンズデータはNOでASPはYESの場合


        If LensOrAsp = 1 Then 'レンズデータの読み込みルーチン
            FileIO = 1
            LoadFile.Show()
            LoadFile.TopMost = True

        ElseIf LensOrAsp = 2 Then
            ' Clears the pending cell text and current file name, then sets AspFileFlag to 5
            ' before RegFile is shown on top of other windows.
            TempText = ""
            CurDataFile = ""
            DM9 = ""
            AspFileFlag = 5
            RegFile.Show()
            RegFile.TopMost = True

        End If

    End Sub
    ''' <summary>
    ''' Opens an existing lens file, first offering to save any lens already open in the editor.
    ''' </summary>
    Public Sub Menu_Open_Lens_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Menu_Open_Lens.Click
        Dim Index As Short = Menu_Open_Lens.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
        Dim XX As Object
        Dim D9, J3 As String
        If Language = "ENG" Then
            If EditOpen = 1 And TempText <> "" Then
                J3 = "Before leaving spreadsheet cell, "
                J3 = J3 & Chr(13) & Chr(10) & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(J3, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If (EditOpen = 1 And TempText <> "") Then
                J3 = "データセルに入力中です。"
                J3 = J3 & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(J3, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If
        ' Same save-or-discard choice as for a new lens; choosing Yes means the user must pick
        ' this menu again afterwards.
        If EditOpen = 1 Then
            If Language = "ENG" Then
                J3 = "save the current lens to file?"
            Else
                J3 = "開かれているレンズデータがあります。" & Chr(13) & Chr(10) & "保存しますか。" & Chr(13) & Chr(10) & "(いいえ) を選ぶと『レンズデータファイルを開く』ウィンドウが開かれます" & Chr(13) & Chr(10) & "(はい) を選ぶと『名前を付けてレンズデータを保存』ウィンドウが開かれます" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "(はい) の場合、レンズデータファイルを開くためには、" & Chr(13) & Chr(10) & "再度 [レンズファイルを開く]　メニューを選ぶ必要があります。" & Chr(13) & Chr(10)
            End If
            XX = MessageBox.Show(Me, J3, AppName, MessageBoxButtons.YesNo)
            If XX = MsgBoxResult.Yes Then
                SaveLensFileDialog()
                Exit Sub
            Else
                ' Discard path hides the editor controls by direct reference; the drawing window
                ' is not closed here but further down, where LensDrawnFlag is checked.
                EditOpen = 0
                NewDataFlag = 0
                Kakunin.Visible = False
                LensListButton.Visible = False
                EditorComment.Visible = False
                EditLabel.Visible = False
                EditCloseLabel.Visible = False
                EditClose.Visible = False
                EditIns.Visible = False
                EditDel.Visible = False
                EditCopy.Visible = False
                EditCut.Visible = False
                EditPaste.Visible = False
                LensDrawButton.Visible = False
                TraButton.Visible = False
                EFLlabel.Visible = False
                EflBox.Visible = False
                APERTlabel.Visible = False
                ApertBox.Visible = False
                FIELDlabel.Visible = False
                FieldBox.Visible = False
                ParaxLabel.Visible = False
                MagLabel.Visible = False
                MagBox.Visible = False
                PrimeWavLenLabel.Visible = False
                PrimeWavLenBox.Visible = False
                AspDataLabel.Visible = False
                AspDataName.Visible = False
                Lens.Visible = False
                Me.Text = CopyRight
                If DemoFlag <> 0 Then
                    Me.Text = AppName & " Lite " & VerNbr
                End If
                ' The edit line count is reset so the next file starts from an empty editor.
                NEditLines = 0
            End If
        End If
        ' LensOrAsp = 1 selects the lens branch, which closes LensDrawG only if a drawing was
        ' made, clears the drawn flag and pending cell text, then shows the open-file dialog.
        LensOrAsp = 1
        If LensOrAsp = 1 Then
            If LensDrawnFlag <> 0 Then LensDrawG.Close()
            LensDrawnFlag = 0
            TempText = ""
            OpenLensFileDialog()
        ElseIf LensOrAsp = 2 Then
            TempText = ""
            CurDataFile = ""
            D9 = ""
            AspFileFlag = 5
            RegFile.Show()
            RegFile.TopMost = True
        End If
    End Sub
End Class
