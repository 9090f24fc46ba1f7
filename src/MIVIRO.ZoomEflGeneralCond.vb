' Three menu handlers on the main form, each checking the lens data's state before it acts. Each
' first refuses when no lens data is open or a spreadsheet cell still holds typed text, then calls
' DEFINI.ConfirmE and returns if its second argument comes back nonzero. G4TansakuF_Click also
' rejects reflective surfaces, solves, pickups, a finite object and a non-air image space, then
' sets shared DEFINI values and labels the Tansaku form for a four-group zoom search by focal
' length. GeneralCond_Click copies wavelengths, weights, reference-sphere and aiming settings into
' the General form and warns about user or variable glass. GMTF_Click resets ray and evaluation
' state in ComAnalysis before calling RayEval1Open.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.io
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    '*******************************************************************
    Public Sub G4TansakuF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles G4TansakuF.Click
        '****   四群ズーム用ポジション探索

        Dim i2 As Short, HenkeiFlag As Short
        ' MsgString is reused for every multi-line message built below.
        Dim MsgString As String

        '***** 編集中のセルをチェック
        If ComAnalysis.Language = "ENG" Then         ' 99.3.18
            ' In a single-line If, the statements after the colon belong to the If, so Exit Sub
            ' runs only when the condition holds; EditOpen 0 means no lens data is loaded.
            If DEFINI.EditOpen = 0 Then MsgBox("Lens data is mot opened.", MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            ' And is not short-circuiting, so both operands are evaluated; a non-empty TempText
            ' means a cell edit has not yet been confirmed or cancelled.
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                MsgString = "Before leaving spreadsheet cell, "
                MsgString = MsgString & vbCrLf & "press Enter-key to validate the input, Or press Esc-key to cancel the input."

                MsgBox(MsgString, MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                MsgString = "データセルに入力中です。"
                MsgString = MsgString & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "

                MsgBox(MsgString, MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            End If
        End If

        If ComAnalysis.Language = "ENG" Then         ' 99.3.18
            ' TrialFlag 1 blocks this search entirely, in either language.
            If DEFINI.TrialFlag = 1 Then MsgBox("Not available for unregistered user.", MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
        Else
            If DEFINI.TrialFlag = 1 Then MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
        End If


        ' CheckReflect scans surfaces 1 to Msurf-1; a nonzero result stops the search before any
        ' cursor change or data confirmation.
        If ComAnalysis.CheckReflect(1, DEFINI.Msurf - 1) <> 0 Then
            If ComAnalysis.Language = "ENG" Then         ' 99.3.18
                MsgBox("Not available for the lens including the reflective surface.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("反射面を含む系には適用できません", MsgBoxStyle.Critical, DEFINI.AppName)
            End If

            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        ' Surfaces 1 to Msurf-1 are scanned; the first curvature or thickness solve, or a nonzero
        ' pickup coefficient in slot 1 or 2, sets the flag and ends the loop early.
        HenkeiFlag = 0 'レンズにズームや PickUp の指定が無ければ=0
        For i2 = 1 To DEFINI.Msurf - 1
            If ComAnalysis.iSolvCv(i2) <> 0 Or ComAnalysis.iSolvTh(i2) <> 0 Then
                HenkeiFlag = 1 : Exit For
            End If
            If (ComAnalysis.PickCoef(i2, 1) <> 0 Or ComAnalysis.PickCoef(i2, 2) <> 0) Then
                HenkeiFlag = 1 : Exit For
            End If
        Next

        If ComAnalysis.Language = "ENG" Then         ' 99.3.18
            If HenkeiFlag <> 0 Then

                MsgString = "Not available for the lens including Solve Or PickUp surface. "
                MsgString = MsgString & vbCrLf & "Remove those specification."

                MsgBox(MsgString, MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            End If
        Else
            If HenkeiFlag <> 0 Then

                MsgString = "曲率半径や面間隔のソルブまたはピックアップ指定面を含む系"
                MsgString = MsgString & vbCrLf & "には適用できません。これらの指定は解除してください。"

                MsgBox(MsgString, MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            End If
        End If


        ' The wait cursor covers only ConfirmE and is reset before EditErrFlag is tested, so an
        ' early exit leaves the default cursor.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim EditErrFlag As Short, Unfix As Short
        EditErrFlag = 0 : Unfix = 0
        ' Unfix is passed as the first argument but is not read afterwards here; only EditErrFlag
        ' decides whether to go on.
        Call DEFINI.ConfirmE(Unfix, EditErrFlag)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        If EditErrFlag <> 0 Then
            Exit Sub
        End If
        ' YugenFlag 1 marks a finite object distance, which this search does not accept; it shows
        ' a message and does nothing else.
        If DEFINI.YugenFlag = 1 Then
            If ComAnalysis.Language = "ENG" Then         ' 99.3.18
                MsgString = "Not abailable for the lens with finite object distance."

                MsgBox(MsgString, MsgBoxStyle.Critical, "Zoom position for 4-group zoom lens")
            Else
                MsgString = "このメニューは無限遠物点距離のレンズデータに対してだけ有効です。"
                MsgBox(MsgString, MsgBoxStyle.Critical, "４群ズームのポジション探索")
            End If
        Else
            ' The index stored for the last space must have absolute value exactly 1, so 1 or -1
            ' passes while 1.5 fails; on failure the grid cursor moves to column 4 of row
            ' RowCount-2 to point at the offending entry.
            If System.Math.Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
                ComAnalysis.LDrow = Lens.RowCount - 2
                ComAnalysis.LDcol = 4
                If ComAnalysis.Language = "ENG" Then         ' 99.3.18
                    MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
                Else
                    MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
                End If
                Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
                Exit Sub
            End If

            ' These shared DEFINI values are set before the Tansaku form is reopened, so the
            ' search runs with the four-group, infinite-object settings.
            DEFINI.Mokuteki = 1
            DEFINI.Gunsu = 4
            DEFINI.GunsuB = 41
            DEFINI.Finite = 0
            ' Any open Tansaku instance is closed first, and the form is then relabeled and shown
            ' again with this menu's layout.
            Tansaku.Close()
            If ComAnalysis.Language = "ENG" Then
                Tansaku.ExeCute.Text = "Execute"
                Tansaku.TansakuCancell.Text = "Cancel"
                Tansaku.HelpButton.Text = "Help[F1]"
                Tansaku.MemoShokika.Text = "Clear Memory"
                Tansaku.MemoryHozon.Text = "Save to Memory"
                Tansaku.MemoryHyouji.Text = "Display Memory"
            Else
                Tansaku.ExeCute.Text = "実行"
                Tansaku.TansakuCancell.Text = "閉じる"
                Tansaku.HelpButton.Text = "ヘルプ[F1]"
                Tansaku.MemoShokika.Text = "メモリー初期化"
                Tansaku.MemoryHozon.Text = "メモリーへ保存"
                Tansaku.MemoryHyouji.Text = "メモリー表示"
            End If
            ' The Help button is hidden; F1 help comes from HelpProvider1, which is given a topic
            ' id of "10000" below.
            Tansaku.HelpButton.Visible = False
            Tansaku.Show()
            If ComAnalysis.Language = "ENG" Then
                Tansaku.Text = "Zoom position for 4-group zoom lens (Indicate E.F.L)"
            Else
                Tansaku.Text = "4群ズームのポジション探索（焦点距離指定）"
            End If
            Tansaku.HelpProvider1.SetHelpNavigator(Tansaku, System.Windows.Forms.HelpNavigator.TopicId)
            Tansaku.HelpProvider1.SetHelpKeyword(Tansaku, "10000")
            ' Controls are looked up by name, so a renamed control would return Nothing and the
            ' property access would throw.
            Tansaku.Controls("Head").Visible = True
            If ComAnalysis.Language = "ENG" Then
                Tansaku.Head.Text = "This function calculates the position of the 2nd group componnent(G2) And the position of the 3rd group component(G3) to yield the indicated EFLwith the fixed position of the the 1st group component(G1) And the 4th group component(G4) for the infinite conjugate mechanical zoom lens.The image distance of original lens are nominal position for the focus shift of the image. "
            Else
                Tansaku.Head.Text = "機械補正型4群ズームレンズ（第1群と第4群の位置固定)に対して、指定の焦点距離をもたらす群間距離を探索します。物体距離は無限遠の結像系を対象とし、像点距離は原データの近軸像点を基準とします。"
            End If
            Tansaku.Controls("FocusLabel").Visible = True
            If ComAnalysis.Language = "ENG" Then
                Tansaku.Controls("FocusLabel").Text = "Last surf number of G1"
            Else
                Tansaku.Controls("FocusLabel").Text = "第1群の最終面番号"
            End If
            Tansaku.Controls("FcsNbr").Visible = True
            Tansaku.Controls("FcsNbr").Enabled = True
            Tansaku.Controls("BariLabel").Visible = True
            If ComAnalysis.Language = "ENG" Then
                Tansaku.Controls("BariLabel").Text = "Last surf number of G2"
            Else
                Tansaku.Controls("BariLabel").Text = "第2群の最終面番号"
            End If
            Tansaku.Controls("BariNbr").Visible = True
            Tansaku.Controls("BariNbr").Enabled = True
            Tansaku.Controls("CompeLabel").Visible = True
            If ComAnalysis.Language = "ENG" Then
                Tansaku.Controls("CompeLabel").Text = "Last surf number of G3"
            Else
                Tansaku.Controls("CompeLabel").Text = "第3群の最終面番号"
            End If
            Tansaku.Controls("CompeNbr").Visible = True
            Tansaku.Controls("CompeNbr").Enabled = True
            ' The object-distance input is hidden and disabled and ObjGivenV is zeroed, because
            ' only an infinite object is allowed on this path.
            Tansaku.Controls("ObjLabel").Visible = False
            Tansaku.Controls("ObjGiven").Visible = False
            Tansaku.Controls("ObjGiven").Enabled = False
            DEFINI.ObjGivenV = 0
            Tansaku.Controls("ObjComment").Visible = False
            Tansaku.Controls("DefocusLabel").Visible = True
            If ComAnalysis.Language = "ENG" Then
                Tansaku.Controls("DefocusLabel").Text = "Focus shift:"
            Else
                Tansaku.Controls("DefocusLabel").Text = "ﾌｫｰｶｽｼﾌﾄ量: "
            End If
            ' The focus-shift box is enabled and BfGivenV starts at 0; the DefocusComment text is
            ' set for both languages but stays hidden.
            Tansaku.Controls("BfGiven").Visible = True
            Tansaku.Controls("BfGiven").Enabled = True
            DEFINI.BfGivenV = 0
            Tansaku.Controls("DefocusComment").Visible = False
            If ComAnalysis.Language = "ENG" Then
                Tansaku.Controls("DefocusComment").Text = "0 means nominal image distance"
            Else
                Tansaku.Controls("DefocusComment").Text = "0の時､近軸BFを採用"
            End If
            Tansaku.Controls("ZtargetLabel").Visible = True
            If ComAnalysis.Language = "ENG" Then
                Tansaku.ZtargetLabel.Text = "Target value"
            Else
                Tansaku.ZtargetLabel.Text = "目標値"
            End If
            ' The target entered on the form is labeled as the effective focal length.
            Tansaku.MokuhyoComment.Text = "(E.F.L.)"
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    '********************************************************
    Public Sub GeneralCond_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GeneralCond.Click
        ' Nf holds each wavelength or weight in turn while it is formatted; EnddWaveLen holds the
        ' reference-sphere position code.
        Dim Nf As Double, EnddWaveLen As Short
        Dim MsgString As String
        Dim Telecen As Short
        Dim Wave As Short

        Dim GLcheck3 As Short  ' 1.0.5
        Dim MsgText As String

        If ComAnalysis.Language = "ENG" Then   ' 99.3.18
            If DEFINI.EditOpen = 0 Then MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                MsgText = "Before leaving spreadsheet cell, "
                MsgText = MsgText & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."

                MsgBox(MsgText, MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                MsgText = "データセルに入力中です。"
                MsgText = MsgText & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(MsgText, MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            End If
        End If

        ' ConfirmFlag2 goes in the first argument and ConfirmFlag1 in the second; only the second
        ' is tested.
        Dim ConfirmFlag2 As Short
        Dim ConfirmFlag1 As Short
        ConfirmFlag2 = 0 : ConfirmFlag1 = 0
        Call DEFINI.ConfirmE(ConfirmFlag2, ConfirmFlag1)
        If ConfirmFlag1 <> 0 Then
            Exit Sub
        End If

        '------------------------------------------------------
        ' 一般条件サブウィンドウ表示
        '------------------------------------------------------
        Nf = 0 : MsgString = VB6.Format(DEFINI.Nwave, "####0")
        ' Nwave is formatted as an integer and then right-aligned in five characters by the "@"
        ' placeholders, so 3 becomes "    3".
        General.Controls("NwaveBox").Text = VB6.Format(MsgString, "@@@@@")
        ' All five wavelength slots are filled whatever Nwave is. Zero prints as 0.000000; a
        ' magnitude of 100000 or more, or below 0.00001, uses exponent form (0.000001 gives
        ' 1.000000E-06); anything else gets six decimals (0.5875618 gives 0.587562); each result
        ' is then right-aligned to 16 characters.
        For Wave = 1 To 5
            Nf = ComAnalysis.WaveLen(Wave)
            If Nf = 0 Then
                MsgString = VB6.Format(Nf, "0.000000")
            ElseIf System.Math.Abs(Nf) >= 100000 Or System.Math.Abs(Nf) < 0.00001 Then
                MsgString = VB6.Format(Nf, "0.000000E+00")
            Else
                MsgString = VB6.Format(Nf, "#####0.000000")
            End If
            General.WaveLenCombo.Item(Wave - 1).Text = VB6.Format(MsgString, "@@@@@@@@@@@@@@@@")
        Next
        ' Weights are formatted with exactly the same three-way rule as the wavelengths.
        For Wave = 1 To 5
            Nf = ComAnalysis.WaveWgt(Wave)
            If Nf = 0 Then
                MsgString = VB6.Format(Nf, "0.000000")
            ElseIf System.Math.Abs(Nf) >= 100000 Or System.Math.Abs(Nf) < 0.00001 Then
                MsgString = VB6.Format(Nf, "0.000000E+00")
            Else
                MsgString = VB6.Format(Nf, "#####0.000000")
            End If
            General.WaveWgtBox.Item(Wave - 1).Text = VB6.Format(MsgString, "@@@@@@@@@@@@@@@@")
        Next

        If ComAnalysis.IncidentTelecen = 1 Then Telecen = 1 Else Telecen = 0

        ' Codes 0, 1 and 2 map to exit pupil, last surface and infinity; any other value leaves
        ' the box text unchanged.
        EnddWaveLen = ComAnalysis.IRefSphereImgPos
        If ComAnalysis.Language = "ENG" Then    ' 99.3.18
            If EnddWaveLen = 0 Then
                General.RefSphereImgPosBox.Text = "Exit Pupil"
            ElseIf EnddWaveLen = 1 Then
                General.RefSphereImgPosBox.Text = "Last surface"
            ElseIf EnddWaveLen = 2 Then
                General.RefSphereImgPosBox.Text = "INF"
            End If
        Else
            If EnddWaveLen = 0 Then
                General.RefSphereImgPosBox.Text = "射出瞳位置"
            ElseIf EnddWaveLen = 1 Then
                General.RefSphereImgPosBox.Text = "レンズ最終面"
            ElseIf EnddWaveLen = 2 Then
                General.RefSphereImgPosBox.Text = "無限遠"
            End If
        End If

        ' AplanaticAiming 1 checks the second option; every other value checks the first.
        If ComAnalysis.AplanaticAiming = 1 Then
            General.AplanaticOption2.Checked = True
        Else
            General.AplanaticOption1.Checked = True
        End If

        General.Show()
        Cursor.Current = System.Windows.Forms.Cursors.Default
        ' UgVgFlag is reset and then counts surfaces 0 to Msurf-1 whose glass name starts with
        ' "GLASS_" or "_"; for the names "_A", "GLASS_1" and "BK7" it ends at 2.
        ComAnalysis.UgVgFlag = 0  ' 1.0.5

        Dim GLcheck1 As String

        For GLcheck3 = 0 To DEFINI.Msurf - 1
            GLcheck1 = DEFINI.GLname(GLcheck3)
            ' Mid on a name shorter than six characters returns the shorter string, so short names
            ' simply fail the "GLASS_" test without raising an error.
            If Mid(GLcheck1, 1, 6) = "GLASS_" Or Mid(GLcheck1, 1, 1) = "_" Then
                ComAnalysis.UgVgFlag = ComAnalysis.UgVgFlag + 1
            End If
        Next

        ' The warning comes only after General is shown, and focus then moves to its SetteiButton.
        If ComAnalysis.UgVgFlag <> 0 Then
            If ComAnalysis.Language = "ENG" Then
                MsgText = "'User Glass' or 'Variable Glass' is being used, then "
                MsgText = MsgText & vbCrLf & "Refractive Index data are not updated."
                MsgText = MsgText & vbCrLf & "For changing Refractive Index data, re-enter on spreadsheet."
                MsgText = MsgText & vbCrLf & "('User Glass' has the name beginning with underscore'_'. "
                MsgText = MsgText & vbCrLf & "'Variable Glass' has the name beginning with string'GLASS')"
            Else
                MsgText = "ユーザガラスあるいは変数ガラスが使われている場合は、"
                MsgText = MsgText & vbCrLf & "波長数や波長データを変更しても屈折率は変更されません。"
                MsgText = MsgText & vbCrLf & "屈折率の変更にはレンズエディタでの再入力が必要です。ご注意。"
                MsgText = MsgText & vbCrLf & "('ユーザガラス'はアンダースコア'_'で始まる硝材名、"
                MsgText = MsgText & vbCrLf & "'変数ガラス'は'GLASS'で始まる硝材名で定義されています。）"
            End If
            MsgBox(MsgText, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, DEFINI.AppName)
            General.SetteiButton.Focus()         ' 98.11.27
        End If
    End Sub


    '****************************************************************
    Public Sub GMTF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMTF.Click
        '  MTF 作成サブルーチン
        '------------------------------------------------------
        Dim MsgText As String

        If ComAnalysis.Language = "ENG" Then         ' 99.3.18
            If DEFINI.EditOpen = 0 Then MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                MsgText = "Before leaving spreadsheet cell, "
                MsgText = MsgText & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(MsgText, MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                MsgText = "データセルに入力中です。"
                MsgText = MsgText & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(MsgText, MsgBoxStyle.Critical, DEFINI.AppName) : Exit Sub
            End If
        End If

        ' As in the other handlers, a nonzero second argument from ConfirmE cancels the MTF
        ' request.
        Dim ConfirmFlag As Short, UnFix As Short
        ConfirmFlag = 0 : UnFix = 0
        Call DEFINI.ConfirmE(UnFix, ConfirmFlag)
        If ConfirmFlag <> 0 Then Exit Sub

        ' Ray and evaluation state is written before RayEval1Open is called: single-ray plotting
        ' is switched off, both interface selectors are set to 4, and DefocusZ starts at zero.
        ComAnalysis.PlotSingleRayFlag = 0   ' 1.0.3
        ComAnalysis.RayInterFace = 4
        ComAnalysis.EvalInterFace = 4
        ComAnalysis.DefocusZ = 0

        RayEval1Open()
    End Sub
End Class
