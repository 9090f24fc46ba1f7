' Runs the main MIVIRO form's lifecycle and a few of its menu actions. On load it sets up help,
' reads settings and glass catalogs, opens the spreadsheet and builds the recent-files list.
' Activated refreshes the title and a tooltip. Closing offers to save open lens data, and
' FormClosed then writes settings and an exit file and ends the program. G2MugenTansaku_Click runs
' a chain of checks on the open lens before setting up the shared Tansaku form for a two-group
' zoom position search, with module state such as EditOpen, Language and TrialFlag steering each
' handler.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.ComponentModel

Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    Private Sub MIVIRO_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        Text = CopyRight

        If LensDataFile <> "" Then
            Text = AppName + " " + ProgType + " [" + LensDataFile + "]"
        End If
        ' Any Language value other than "ENG" gets the Japanese tooltip text.
        If Language = "ENG" Then
            '---- 2006.8.17 追加
            MyCtlgSave.ToolTipText = "Add 'User Glass' in Lens Editor to 'MyCatalog'." + vbCrLf + _
            "If a 'User Glass' having the same name had been already included in 'My Catalog', " + vbCrLf + _
            "it is updated for the case the number of wavelengths is larger than the existing glass." + vbCrLf
        Else
            MyCtlgSave.ToolTipText = "現在エディタにある硝材がＭｙカタログに含まれていなければ、追加します。" + vbCrLf + _
            "同名ガラスが既にあれば、既登録データより波長数が多い場合だけ更新します。" + vbCrLf
        End If

    End Sub

    Private Sub MIVIRO_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress


    End Sub
    Private Sub MIVIRO_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Dinfo As New System.IO.FileInfo(Application.ExecutablePath)
        Dim Nm As String

        ' The help file is looked up in an hlp folder beside the executable, so F1 on this form
        ' opens the topic keyed "10000" in that file.
        HelpProvider1.HelpNamespace = Dinfo.Directory.FullName + "\hlp\MIVIRO.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TopicId)
        HelpProvider1.SetHelpKeyword(Me, "10000")

        ' EditOpen = 0 means no lens data is open yet; the closing and search handlers test this
        ' flag before they act.
        EditOpen = 0
        ' Settings are read first, then AbbeCoef runs, then five catalogs are read by name and the
        ' user catalog after them, all before the spreadsheet is opened.
        IniSet()
        AbbeCoef()
        Nm = "_SCHOTTforMIVIRO"
        ReadMfgCatalog(Nm)
        Nm = "_HOYAforMIVIRO"
        ReadMfgCatalog(Nm)
        Nm = "_OHARAforMIVIRO"
        ReadMfgCatalog(Nm)
        Nm = "_HIKARIforMIVIRO"
        ReadMfgCatalog(Nm)
        Nm = "_SUMITAforMIVIRO"
        ReadMfgCatalog(Nm)
        ReadMyGlassCtlg()
        ' Only this exact value of RelStageFlag hides UserInfo; any other value leaves it as
        ' designed.
        If RelStageFlag = 777888 Then UserInfo.Visible = False
        Call SSopen()
        Call Form_Initialize()

        MRUListNbr = 10

        ' The recent-files list is attached to the File menu item and holds up to MRUListNbr
        ' entries, here 10.
        m_MruList = New MruList("MIVIRO", _Menu_File_0, MRUListNbr)

    End Sub


    Private Sub MIVIRO_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' In trial mode the close goes ahead with no offer to save.
        If TrialFlag = 1 Then Exit Sub
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim CloseReason As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        Cancel = 0
        Dim ABB As Object
        If EditOpen = 1 Then

            ' TopMost is cleared so the drawing window does not stay above the save question.
            LensDrawG.TopMost = False

            If Language = "ENG" Then
                ABB = MessageBox.Show(Me, "Save the current lens to the file?", AppName, MessageBoxButtons.YesNo)
            Else
                ABB = MessageBox.Show(Me, "開かれているレンズデータを保存しますか", AppName, MessageBoxButtons.YesNo)
            End If

            ' Yes cancels this close and opens the save dialog, so the form stays open and the
            ' user must close it again. No lets the close continue unchanged.
            If ABB = MsgBoxResult.Yes Then
                eventArgs.Cancel = True
                SaveLensFileDialog()
            Else
            End If
        Else
        End If
    End Sub

    Private Sub MIVIRO_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        ' The grid is pinned 145 pixels below the client top and fills the rest. For example, a
        ' client area 600 pixels high gives a grid 455 pixels high.
        Lens.Location = New System.Drawing.Point(0, 145)
        Lens.Height = Me.ClientRectangle.Height - 145
        Lens.Width = Me.ClientRectangle.Width
    End Sub

    Private Sub MIVIRO_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' A minimized window is set back to Normal before the settings are saved.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        End If
        FileClose(80)
        IniSave()
        ' Trial mode skips writing _MiviroExit.bak. Both paths reach End, which stops the whole
        ' program, not just this form.
        If TrialFlag = 1 Then GoTo EventExitSub
        ' Out330 writes through file number 6, so the file must be open before the call and closed
        ' after it. The relative name puts the file in the current directory.
        FileOpen(6, "_MiviroExit.bak", OpenMode.Output)
        Out330()
        FileClose(6)
EventExitSub:
        End
    End Sub

    Private Sub GamenKanri_Click(ByRef Index As Short)
        Dim NewShell As Object
        ' Opens Control.exe as a separate process with normal focus, then returns at once.
        NewShell = Shell("Control.exe", AppWinStyle.NormalFocus)
EventExitSub:
        Exit Sub
    End Sub

    Private Sub GyouSakujo_Click(ByRef Index As Short)

        ' DataInsDel reads DataInsDelFlag to tell a delete (-1 here) from an insert (1 in
        ' GyouSounyu_Click).
        DataInsDelFlag = -1
        DataInsDel.Show()
    End Sub

    Private Sub GyouSounyu_Click(ByRef Index As Short)

        DataInsDelFlag = 1
        DataInsDel.Show()
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order, and the first one that fails shows a message and ends the
    ''' handler. They cover open data, a pending cell edit, trial mode, reflective surfaces, solves
    ''' and pick-ups, the ConfirmE check, finite object distance and image-space medium.
    ''' </summary>
    Public Sub G2MugenTansaku_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles G2MugenTansaku.Click
        Dim N, w, Buntai As Short
        Dim K1, K2 As Short
        Dim BufS, MSG As String

        If Language = "ENG" Then

            If EditOpen = 0 Then
                MsgBox("Lens data Is Not opened.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If

            ' A non-empty TempText means a spreadsheet cell is still being edited, so its value is
            ' not yet in the lens arrays.
            If EditOpen = 1 And TempText <> "" Then

                BufS = "Before leaving spreadsheet cell, "
                BufS = BufS + vbCrLf + "press Enter-key to validate the input, Or press Esc-key to cancel the input."
                MsgBox(BufS, MsgBoxStyle.Critical, AppName)

                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If

            If EditOpen = 1 And TempText <> "" Then

                BufS = "データセルに入力中です。"
                BufS = BufS + vbCrLf + "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(BufS, MsgBoxStyle.Critical, AppName)

                Exit Sub
            End If
        End If
        If Language = "ENG" Then
            If TrialFlag = 1 Then
                MsgBox("Not available for unregistered user.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If TrialFlag = 1 Then
                MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If
        ' Surfaces 1 to Msurf - 1 are checked; a nonzero result means at least one is reflective.
        If CheckReflect(1, Msurf - 1) <> 0 Then
            If Language = "ENG" Then
                MsgBox("Not available for the lens including the reflective surface.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("反射面を含む系には適用できません", MsgBoxStyle.Critical, AppName)
            End If
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If
        ' Buntai becomes 1 if any surface has a curvature or thickness solve or a nonzero pick-up
        ' coefficient.
        Buntai = 0
        For N = 1 To Msurf - 1
            If iSolvCv(N) <> 0 Or iSolvTh(N) <> 0 Then
                Buntai = 1
                Exit For
            End If
            ' Both coefficients are compared with zero alike. The loop stops at the first surface
            ' that has a solve or pick-up.
            If PickCoef(N, 1) <> 0# Or PickCoef(N, 2) <> 0# Then
                Buntai = 1
                Exit For
            End If
        Next N
        If Language = "ENG" Then
            If Buntai <> 0 Then
                BufS = "Not available for the lens including Solve Or PickUp surface. "
                BufS = BufS + vbCrLf + "Remove those specification."
                MsgBox(BufS, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If Buntai <> 0 Then
                BufS = "曲率半径や面間隔のソルブまたはピックアップ指定面を含む系"
                BufS = BufS + vbCrLf + "には適用できません。これらの指定は解除してください。"
                MsgBox(BufS, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If

        ' ConfirmE fills K1, and a nonzero K1 ends the handler. The wait cursor covers only this
        ' call and is reset before the test.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        K1 = 0
        K2 = 0
        ConfirmE(K2, K1)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If K1 <> 0 Then Exit Sub


        ' YugenFlag = 1 marks a finite object distance, and this search only accepts an object at
        ' infinity.
        If YugenFlag = 1 Then
            If Language = "ENG" Then
                MSG = "Not available for the lens with finite distance."
                MsgBox(MSG, MsgBoxStyle.Critical, "Zoom position for 2-group zoom lens")
            Else
                MSG = "このメニューは無限遠物点距離のレンズデータに対してだけ有効です。"
                MsgBox(MSG, MsgBoxStyle.Critical, "２群ズームのポジション探索")
            End If
            Exit Sub
        End If


        ' The image-space index must be exactly 1 in magnitude, so 1.0 and -1.0 pass but 1.0001
        ' fails. On failure the grid cursor moves to row RowCount - 2, column 4, the cell to
        ' correct.
        If Math.Abs(Rn(Msurf - 1, 1)) <> 1.0# Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, AppName)
            End If
            Lens.CurrentCell = Lens.Item(LDcol, LDrow)
            Exit Sub
        End If


        ' Mokuteki and Gunsu are set before Tansaku opens, so the search form sees a two-group
        ' target mode.
        Mokuteki = 1
        Gunsu = 2
        ' Closing the default Tansaku instance disposes it, so the next reference creates a fresh
        ' form before it is relabelled and shown.
        Tansaku.Close()
        If Language = "ENG" Then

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
        Tansaku.HelpButton.Visible = False
        Tansaku.Show()

        If Language = "ENG" Then
            Tansaku.Text = "Position search for 2-group zoom lens"
        Else
            Tansaku.Text = "2群ズームのポジション探索"
        End If
        Tansaku.HelpProvider1.SetHelpNavigator(Tansaku, HelpNavigator.TopicId)
        Tansaku.HelpProvider1.SetHelpKeyword(Tansaku, "10000")

        ' Controls are looked up by name and set late-bound through CObj, which Option Strict Off
        ' allows.
        CObj(Tansaku.Controls("Head")).Visible = True
        If Language = "ENG" Then
            Tansaku.Head.Text = "This function calculates the space between the 1st group conponent(G1) And  the 2nd group component(G2) to yield the indicated E.F.L. of the infinite conjugate mechanical zoom lens."
        Else
            Tansaku.Head.Text = "機械補正型2群ズームレンズに対して、指定の焦点距離をもたらす群間距離と像点距離を算出します。物体距離は無限遠の結像系を対象とします。"
        End If


        ' The focus, compensator, object and defocus inputs are hidden. Their values FcsNbrV,
        ' CompeNbrV, ObjGivenV and BfGivenV are reset to zero so nothing from an earlier use of
        ' the form carries into this search.
        CObj(Tansaku.Controls("FocusLabel")).Visible = False
        CObj(Tansaku.Controls("FcsNbr")).Visible = False
        CObj(Tansaku.Controls("FcsNbr")).Enabled = False
        FcsNbrV = 0

        ' BariNbr is the only number input left visible and enabled, and it takes the last surface
        ' number of G1.
        CObj(Tansaku.Controls("BariLabel")).Visible = True
        If Language = "ENG" Then
            Tansaku.BariLabel.Text = "Last Surface Number of G1"
        Else
            CObj(Tansaku.Controls("BariLabel")).Text = "前群の最終面番号"
        End If
        CObj(Tansaku.Controls("BariNbr")).Visible = True
        CObj(Tansaku.Controls("BariNbr")).Enabled = True
        CObj(Tansaku.Controls("CompeLabel")).Visible = False
        CObj(Tansaku.Controls("CompeNbr")).Visible = False
        CObj(Tansaku.Controls("CompeNbr")).Enabled = False

        CompeNbrV = 0

        CObj(Tansaku.Controls("ObjLabel")).Visible = False
        CObj(Tansaku.Controls("ObjGiven")).Visible = False
        CObj(Tansaku.Controls("ObjGiven")).Enabled = False

        ObjGivenV = 0#

        CObj(Tansaku.Controls("ObjComment")).Visible = False
        CObj(Tansaku.Controls("DefocusLabel")).Visible = False
        CObj(Tansaku.Controls("BfGiven")).Visible = False
        CObj(Tansaku.Controls("BfGiven")).Enabled = False
        CObj(Tansaku.Controls("DefocusComment")).Visible = False

        BfGivenV = 0#
        If Language = "ENG" Then
            Tansaku.ZtargetLabel.Visible = True
            Tansaku.ZtargetLabel.Text = "Target value"
        Else
            Tansaku.ZtargetLabel.Visible = True
            Tansaku.ZtargetLabel.Text = "目標値"
        End If
        ' The target value is the effective focal length; this label text is the same in both
        ' languages.
        Tansaku.MokuhyoComment.Text = "(E.F.L.)"
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

End Class
