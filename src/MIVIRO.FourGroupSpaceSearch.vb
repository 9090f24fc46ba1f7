' Opens the dialog for a four-group zoom position search in which the user gives the G1-G2 space.
' The click handler runs a fixed chain of checks on shared program state: lens data open, no
' pending cell edit, registered user, no reflective surface, no solve or pickup, the ConfirmE
' result, an infinite object distance, and air in image space. The first failing check shows a
' message in the chosen language and ends the handler. When all checks pass, it sets the shared
' mode values Mokuteki, Gunsu and GunsuB, clears Finite, then closes, relabels and shows the
' Tansaku form with input boxes for the group boundaries, the G1-G2 space and the focus shift.
Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    Public Sub G4TansakuA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles G4TansakuA.Click
        Dim Krr, Jrr, Lrr, Mrr As Short
        Dim ErrMessage As String
        '//////////////////////制限事項の確認/////////////////////////
        If Language = "ENG" Then
            ' EditOpen = 0 is treated as no lens loaded. With EditOpen = 1, a non-empty TempText
            ' means a cell input is still uncommitted, so the handler stops until the user presses
            ' Enter or Esc.
            If EditOpen = 0 Then
                MsgBox("Lens data is Not opened.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                ErrMessage = "Before leaving spreadsheet cell, "
                ErrMessage = ErrMessage & vbCrLf & "press Enter-key to validate the input, Or press Esc-key to cancel the input."
                MsgBox(ErrMessage, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                ErrMessage = "データセルに入力中です。"
                ErrMessage = ErrMessage & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(ErrMessage, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If
        If Language = "ENG" Then
            ' Trial users (TrialFlag = 1) are stopped before any lens checks run.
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
        '//////////////////////制限事項の確認/////////////////////////
        If (CheckReflect(1, Msurf - 1) <> 0) Then
            If Language = "ENG" Then
                MsgBox("Not available for the lens including the reflective surface.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("反射面を含む系には適用できません", MsgBoxStyle.Critical, AppName)
            End If
            ' This path only resets the cursor and leaves; the wait cursor is not set until after
            ' the solve and pickup scan.
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        ' Lrr is a flag that the loop sets to 1 at the first surface from 1 to Msurf - 1 with a
        ' curvature or thickness solve, or with a pickup coefficient. For example, if iSolvTh(3) =
        ' 2, Lrr becomes 1 and the scan stops at Krr = 3. If Msurf - 1 < 1, the loop never runs
        ' and Lrr stays 0.
        Lrr = 0
        For Krr = 1 To Msurf - 1
            If (iSolvCv(Krr) <> 0) Or (iSolvTh(Krr) <> 0) Then Lrr = 1 : Exit For
            ' PickCoef(Krr, 2) is compared with zero, so any nonzero value counts as a pickup.
            If (PickCoef(Krr, 1) <> 0) Or (PickCoef(Krr, 2) <> 0) Then Lrr = 1 : Exit For
        Next
        If Language = "ENG" Then
            If Lrr = 1 Then
                ErrMessage = "Not available for the lens including Solve Or PickUp surface. "
                ErrMessage = ErrMessage & vbCrLf & "Remove those specification."
                MsgBox(ErrMessage, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If Lrr = 1 Then
                ErrMessage = "曲率半径や面間隔のソルブまたはピックアップ指定面を含む系"
                ErrMessage = ErrMessage & vbCrLf & "には適用できません。これらの指定は解除してください。"
                MsgBox(ErrMessage, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If
        Cursor.Current = Cursors.WaitCursor 'カーソルを砂時計にする
        '/////////////////Ｅｆｆｆｌ文字の存在の確認///////////////////
        Jrr = 0
        Mrr = 0
        ' Jrr and Mrr are zeroed before ConfirmE. The handler then reads Jrr as the failure
        ' result, so it relies on ConfirmE writing back through its arguments.
        ConfirmE(Mrr, Jrr)
        Cursor.Current = Cursors.Default 'カーソルを元に戻す
        ' A Short used as a condition is True when nonzero, so any nonzero Jrr ends the handler.
        ' No message is shown at this point.
        If Jrr Then Exit Sub
        '/////////////////Ｅｆｆｆｌ文字の存在の確認///////////////////

        If YugenFlag = 1 Then
            If Language = "ENG" Then
                ErrMessage = "Not available for the lens with the finite object distance."
                ' This message uses the function title as its caption instead of AppName.
                MsgBox(ErrMessage, MsgBoxStyle.Critical, "Zoom position for 4-group zoom lens")
            Else
                ErrMessage = "このメニューは無限遠物点距離のレンズデータに対してだけ有効です。"
                MsgBox(ErrMessage, MsgBoxStyle.Critical, "４群ズームのポジション探索")
            End If
            Exit Sub
        End If

        '/////////////////////////束縛条件下で設定するデータのチェック/////////////////////////
        If (Math.Abs(Rn(Msurf - 1, 1)) <> 1) Then
            ' Both +1 and -1 pass, because the index of the last medium is compared by absolute
            ' value. On failure, the shared LDrow and LDcol point to column 4 of the
            ' second-to-last grid row, so the user lands on the image-space medium cell.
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
        '/////////////////////////束縛条件下で設定するデータのチェック/////////////////////////
        Mokuteki = 1 : Gunsu = 4 : GunsuB = 42

        '///////////////////////////Ｆｉｎｉｔｅ条件データのリセット//////////////////////////
        Finite = 0
        '///////////////////////////Ｆｉｎｉｔｅ条件データのリセット/////////////////////////

        'データ探索条件指定のフォームTansakuのコントロールを配置
        Tansaku.Close()
        ' Tansaku is closed first so that each click relabels and reshows the dialog from this
        ' handler's settings instead of reusing whatever an earlier search mode left on it.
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
            Tansaku.Text = "Zoom position for 4-group zoom lens (Indicate G1-G2 space)"
        Else
            Tansaku.Text = "4群ズームのポジション探索（第1-2群間隔指定）"
        End If
        ' The help provider opens topic id 10000 for the whole Tansaku form, even though the Help
        ' button is hidden.
        Tansaku.HelpProvider1.SetHelpNavigator(Tansaku, System.Windows.Forms.HelpNavigator.TopicId)
        Tansaku.HelpProvider1.SetHelpKeyword(Tansaku, "10000")

        ' Controls are looked up by name in Tansaku's top-level collection. A name that does not
        ' match a control returns Nothing, and the following property access would throw.
        Tansaku.Controls("Head").Visible = True
        If Language = "ENG" Then
            Tansaku.Head.Text = "This function search the position of the 2nd Group Component(G2)" _
            & " and the 3rd group componnent(G3) for the indicated space between the 1st group component(G1)" _
            & " And the 2nd group component(G2) fixing G1 And G4 position ofthe infinite conjugate mechanical zoom lens." _
            & " The image distance of original lens is nominal position for the focal shift of the image. "
        Else
            Tansaku.Head.Text = "機械補正型4群ズームレンズ（第1群と第4群の位置固定)に対して、" _
            & "第1-2群間隔を与えたとき、第3群のポジションを探索します。物体距離は無限遠の結像系を対象とし、" _
            & "像点距離は原データの近軸像点を基準とします。"
        End If
        ' The FcsNbr, BariNbr and CompeNbr boxes are reused here to take the last surface numbers
        ' of G1, G2 and G3. The G4 boundary is not asked for.
        Tansaku.Controls("FocusLabel").Visible = True
        If Language = "ENG" Then
            Tansaku.Controls("FocusLabel").Text = "Last surf number of G1"
        Else
            Tansaku.Controls("FocusLabel").Text = "第1群の最終面番号"
        End If
        Tansaku.Controls("FcsNbr").Visible = True : Tansaku.Controls("FcsNbr").Enabled = True
        Tansaku.Controls("BariLabel").Visible = True
        If Language = "ENG" Then
            Tansaku.Controls("BariLabel").Text = "Last surf number of G2"
        Else
            Tansaku.Controls("BariLabel").Text = "第2群の最終面番号"
        End If
        Tansaku.Controls("BariNbr").Visible = True : Tansaku.Controls("BariNbr").Enabled = True
        Tansaku.Controls("CompeLabel").Visible = True
        If Language = "ENG" Then
            Tansaku.Controls("CompeLabel").Text = "Last surf number of G3"
        Else
            Tansaku.Controls("CompeLabel").Text = "第3群の最終面番号"
        End If
        Tansaku.Controls("CompeNbr").Visible = True : Tansaku.Controls("CompeNbr").Enabled = True
        Tansaku.Controls("ObjLabel").Visible = True
        If Language = "ENG" Then
            Tansaku.Controls("ObjLabel").Text = "G1-G2 space:"
        Else
            Tansaku.Controls("ObjLabel").Text = "第1-2群間隔:"
        End If
        Tansaku.Controls("ObjGiven").Visible = True : Tansaku.Controls("ObjGiven").Enabled = True
        ' The shared G1-G2 space value is reset to 0 each time the dialog opens. The text in the
        ' ObjGiven box is not changed here.
        ObjGivenV = 0.0#
        Tansaku.Controls("ObjComment").Visible = False
        Tansaku.Controls("DefocusLabel").Visible = True
        If Language = "ENG" Then
            Tansaku.Controls("DefocusLabel").Text = "Focus shift:"
        Else
            Tansaku.Controls("DefocusLabel").Text = "ﾌｫｰｶｽｼﾌﾄ量："
        End If

        Tansaku.Controls("BfGiven").Visible = True : Tansaku.Controls("BfGiven").Enabled = True
        ' The focus shift starts at 0, which the dialog text defines as the nominal paraxial image
        ' distance of the original data.
        BfGivenV = 0.0#
        Tansaku.Controls("DefocusComment").Visible = False
        ' This hint is set in English for both languages, and the control stays hidden.
        Tansaku.Controls("DefocusComment").Text = "0 means nominal image distance"
        ' The Ztarget box and its labels are hidden and disabled because this search mode takes no
        ' zoom target input.
        Tansaku.Controls("Ztarget").Visible = False
        Tansaku.Controls("Ztarget").Enabled = False
        Tansaku.Controls("ZtargetLabel").Visible = False
        Tansaku.Controls("MokuhyoComment").Visible = False
    End Sub
End Class
