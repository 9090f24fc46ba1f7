' Validates the loaded lens data when one of the G4MoveA buttons is clicked, then sets up and
' shows the Tansaku dialog for a four-group zoom move table along the G1-G2 space. Control runs
' through a chain of guards: open data, pending cell edit, trial flag, reflective surfaces, solves
' and pickups, the ConfirmE result, finite object distance, and image-space medium. Each guard
' shows its message in English or Japanese according to Language and then exits. Only when all of
' them pass does it set the shared state (Mokuteki, Gunsu, GunsuB, Finite, TotalMoveStepNbr,
' ObjGivenV, BfGivenV) and relabel, show or hide the dialog's controls. No optical calculation is
' done in this handler.
Option Strict Off
Option Explicit On
Imports System.Math
Imports VB = Microsoft.VisualBasic
Partial Friend Class MIVIRO
	Inherits System.Windows.Forms.Form

    Sub G4MoveA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles G4MoveA.Click
        Dim Index As Short = G4MoveA.GetIndex(eventSender)
        Dim m As Short
        Dim TnDif As Short
        Dim Yane As String

        If Language = "ENG" Then
            ' EditOpen 0 stops at once; EditOpen 1 with non-empty TempText means a grid cell still
            ' holds uncommitted input, so the handler refuses to work on values the user has not
            ' confirmed.
            If EditOpen = 0 Then
                MsgBox("Lens data Is Not open.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                Yane = "Before leaving spreadsheet cell, "
                Yane = Yane & vbCrLf & "press Enter-key to validate the input, Or press Esc-key to cancel the input."
                MsgBox(Yane, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                Yane = "データセルに入力中です。"
                Yane = Yane & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Yane, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        End If


        If Language = "ENG" Then
            ' A TrialFlag of 1 blocks the whole feature before any lens checks run.
            If TrialFlag = 1 Then
                MsgBox("Not available for unregistered user.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If TrialFlag = 1 Then
                MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        End If

        '反射面チェック
        If CheckReflect(1, Msurf - 1) <> 0 Then
            If Language = "ENG" Then
                MsgBox("Not available for the lens including the reflective surface.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("反射面を含む系には適用できません", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            ' The cursor is reset here because this exit path can be reached after a wait cursor
            ' was set elsewhere, and leaving it busy would mislead the user.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        Else
            'ソルブ、ピックアップデータのチェック
            TnDif = 0
            ' Scans surfaces 1 to Msurf-1 and stops at the first one with a curvature or thickness
            ' solve or a non-zero pickup coefficient; if Msurf-1 is below 1 the loop body never
            ' runs and TnDif stays 0.
            For m = 1 To Msurf - 1
                If iSolvCv(m) <> 0 Or iSolvTh(m) <> 0 Then
                    TnDif = 1
                    Exit For
                ElseIf PickCoef(m, 1) <> 0 Or PickCoef(m, 2) <> 0 Then
                    TnDif = 1
                    Exit For
                End If
            Next m

            If Language = "ENG" Then
                If TnDif <> 0 Then
                    Yane = "Not available for the lens including Solve Or PickUp surface. "
                    Yane = Yane & vbCrLf & "Remove those specifications."
                    MsgBox(Yane, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                    Exit Sub
                End If
            Else
                If TnDif <> 0 Then
                    Yane = "曲率半径や面間隔のソルブまたはピックアップ指定面を含む系"
                    Yane = Yane & vbCrLf & "には適用できません。これらの指定は解除してください。"
                    MsgBox(Yane, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                    Exit Sub
                End If
            End If

            ' The wait cursor covers only the ConfirmE call and is put back straight after, so the
            ' early exit on fggg does not leave a busy cursor.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Dim fggg As Short = 0
            Dim errcd As Short = 0
            ' errcd and fggg both start at 0; a non-zero fggg after the call means the lens data
            ' failed confirmation and the handler quits without touching the dialog.
            ConfirmE(errcd, fggg)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If fggg <> 0 Then
                Exit Sub
            End If
            '有限では、降下ステップ数が合わないため、無限遠に限定
            If YugenFlag = 1 Then
                If Language = "ENG" Then
                    Yane = "Not available for the lens with finite object distance."
                    ' The finite-distance message uses its own title instead of AppName, naming
                    ' the zoom position task.
                    MsgBox(Yane, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Zoom position for 4-group zoom lens")
                    Exit Sub
                Else
                    Yane = "このメニューは無限遠物点距離のレンズデータに対してだけ有効です。"
                    MsgBox(Yane, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "４群ズームのポジション探索")
                    Exit Sub
                End If
            End If

            ' Rn(Msurf-1,1) is compared by absolute value, so both +1 and -1 count as air; any
            ' other index is rejected.
            If Abs(Rn(Msurf - 1, 1)) <> 1 Then
                ' Before exiting, the grid selection is moved to column 4 of the row two above the
                ' last, for example row 10 in a 12-row grid, so the user lands on the image-space
                ' medium entry.
                LDrow = Lens.RowCount - 2
                LDcol = 4
                If Language = "ENG" Then
                    MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                End If
                Lens.CurrentCell = Lens.Item(LDcol, LDrow)
                Exit Sub
            End If

            ' These shared values are assigned only after every guard has passed, so an aborted
            ' click leaves their previous contents unchanged.
            Mokuteki = 11  'フローの作成を指示する箇所の番号で示す(4D:Ⅰ.11=>1-2:1/2)
            Gunsu = 4
            GunsuB = 43
            Finite = 0

            '全群共通
            '入力インターフェースの設定
            Tansaku.Close()
            ' The dialog is closed just above and shown again once its captions are set, so each
            ' click starts from a freshly configured dialog with the step total cleared.
            TotalMoveStepNbr = 0

            Dim GoNo As Object = 0


            'ダイアログ初期化
            'コマンドボタンキャプション。プロットフラグ表示も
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

            '共通
            Tansaku.HelpButton.Visible = False
            ' Show is non-modal, so the handler keeps running and the label and visibility changes
            ' below are applied to the dialog while it is on screen.
            Tansaku.Show()

            If Language = "ENG" Then
                Tansaku.Text = "4-Group zoom lens: moving table generation along G1-G2 space"
            Else
                Tansaku.Text = "4群ズームのポジション変化（第1-2群間隔指定変化表）"
            End If
            '-------------------------------------------------------------
            'ヘルプ　トピックID
            Tansaku.HelpProvider1.SetHelpNavigator(Tansaku, System.Windows.Forms.HelpNavigator.TopicId)
            ' The help button itself is hidden, but F1 on the dialog still reaches topic 10000
            ' through HelpProvider1.
            Tansaku.HelpProvider1.SetHelpKeyword(Tansaku, "10000")
            'Head
            Tansaku.Controls("Head").Visible = True
            If Language = "ENG" Then
                Tansaku.Head.Text = "This function generates the position table of the 2nd Group Component(G2) and the 3rd group componnent(G3) for the indicated successive spaces between the 1st group component(G1) And the 2nd group component(G2) fixing G1 And G4 position ofthe infinite conjugate mechanical zoom lens. The image distance of original lens are nominal position for the focal shift of the image. "
            Else
                Tansaku.Head.Text = "機械補正型4群ズームレンズ（第1群と第4群の位置固定)に対して、_" & vbCrLf & "              第1-2群間隔が現在値から指定の値まで一定間隔で変化した場合の第2,3群の移動表を作ります。物体距離は無限遠の結像系を対象とし、像点距離は原データの近軸像点を基準とします。"
            End If
            '第1群の最終面番号   キャプション
            Tansaku.Controls("FocusLabel").Visible = True
            If Language = "ENG" Then
                ' Controls are looked up by name string here; because the collection's string
                ' indexer returns Nothing for an unknown name, renaming a control on Tansaku would
                ' make these lines fail at run time.
                Tansaku.Controls("FocusLabel").Text = "Last surf number of G1"
            Else
                Tansaku.Controls("FocusLabel").Text = "第1群の最終面番号"
            End If
            '第1群の最終面番号   入力欄
            Tansaku.Controls("FcsNbr").Visible = True
            ' The three surface-number fields (FcsNbr, BariNbr, CompeNbr) take the last surface of
            ' G1, G2 and G3, which splits the surfaces into four groups.
            Tansaku.Controls("FcsNbr").Enabled = True
            '第2群の最終面番号   キャプション
            Tansaku.Controls("BariLabel").Visible = True
            If Language = "ENG" Then
                Tansaku.Controls("BariLabel").Text = "Last surf number of G2"
            Else
                Tansaku.Controls("BariLabel").Text = "第2群の最終面番号"
            End If
            '第2群の最終面番号   入力欄
            Tansaku.Controls("BariNbr").Visible = True
            Tansaku.Controls("BariNbr").Enabled = True
            '第3群の最終面番号   キャプション
            Tansaku.Controls("CompeLabel").Visible = True
            If Language = "ENG" Then
                Tansaku.Controls("CompeLabel").Text = "Last surf number of G3"
            Else
                Tansaku.Controls("CompeLabel").Text = "第3群の最終面番号"
            End If
            '第3群の最終面番号   入力欄
            Tansaku.Controls("CompeNbr").Visible = True
            Tansaku.Controls("CompeNbr").Enabled = True
            '第1-2群間隔     キャプション
            Tansaku.Controls("ObjLabel").Visible = True
            If Language = "ENG" Then
                Tansaku.Controls("ObjLabel").Text = "G1-G2 space           -"
            Else
                Tansaku.Controls("ObjLabel").Text = "第1-2群間現在値      ～"
            End If
            '第1-2群間隔   入力欄
            Tansaku.Controls("ObjGiven").Visible = True
            Tansaku.Controls("ObjGiven").Enabled = True
            ' ObjGivenV is cleared so an end value left over from an earlier run is not reused;
            ' the caption states that the space is stepped in equal intervals from its current
            ' value up to this entry.
            ObjGivenV = 0
            '指定可能値
            Tansaku.Controls("ObjComment").Visible = False
            If Language = "ENG" Then
                Tansaku.Controls("ObjComment").Text = "calculates in equal interval"
            Else
                Tansaku.Controls("ObjComment").Text = "レンズデータの現在値からここまで計算します"
            End If

            'フォーカスシフト   キャプション
            Tansaku.Controls("DefocusLabel").Visible = True
            If Language = "ENG" Then
                Tansaku.Controls("DefocusLabel").Text = "Focus shift: "
            Else
                Tansaku.Controls("DefocusLabel").Text = "フォーカスシフト量："
            End If
            'フォーカスシフト   入力欄
            Tansaku.Controls("BfGiven").Visible = True
            Tansaku.Controls("BfGiven").Enabled = True
            ' BfGivenV starts at 0, which the comment caption below defines as using the paraxial
            ' image distance of the original data.
            BfGivenV = 0
            '指定可能値
            Tansaku.Controls("DefocusComment").Visible = False
            If Language = "ENG" Then
                Tansaku.Controls("DefocusComment").Text = "0 means nominal image distance"
            Else
                Tansaku.Controls("DefocusComment").Text = "0の時､近軸BFを採用"
            End If
            'Ztarget!値は取らない
            Tansaku.Controls("Ztarget").Visible = False
            ' The target-value field and its label are hidden because this mode takes no target
            ' value.
            Tansaku.Controls("ZtargetLabel").Visible = False
            '目標値
            Tansaku.Controls("MokuhyoComment").Visible = False


            '計算ステップ数
            If Language = "ENG" Then
                Tansaku.MoveStepLabel.Text = "Number of position steps"
            Else
                Tansaku.Controls("MoveStepLabel").Text = "計算ステップ数"
            End If
            ' The step-count label and input are shown; the English branch above reaches the label
            ' as a member and the Japanese branch by name, but both end up making it visible here.
            Tansaku.Controls("MoveStepLabel").Visible = True
            Tansaku.Controls("MoveStepNbr").Visible = True
            'メモリー関連
            Tansaku.Controls("MemoShokika").Visible = False
            Tansaku.Controls("MemoryHozon").Visible = False
            Tansaku.Controls("MemoryHyouji").Visible = False
            Tansaku.Controls("UpdateTh").Visible = False
            ' Final cursor reset, so the normal cursor is back when the configured dialog is left
            ' open for input.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

End Class
