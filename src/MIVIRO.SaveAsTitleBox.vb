' Holds handlers on the main form that check the editing state, then open or reset other forms for
' file, correction, aspheric-fit and surface-split commands. HozonWithNamaeU runs a license check
' that ends the program on a result below 2, then opens LoadFile or RegFile depending on
' LensOrAsp. KinkyoriHoseiU and BubunAllUnit_Click refuse to run unless lens data is open, call
' ConfirmE, and stop if Tmp is nonzero afterwards. They then set Mokuteki, close Hyouji and
' Tansaku, and either rebuild Tansaku or call BubunAll. The AspDataName handlers keep the title
' box in step with LensHeadder or Asp_Title. Most handlers read the shared globals EditOpen,
' TempText, Language and LensOrAsp.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Runtime.InteropServices
Imports System
Imports System.Windows.Forms
Imports CheckDrive

Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    '-----------------------------------------------------------------------------
    ' Ｆ２ファイル読込
    '-----------------------------------------------------------------------------
    Private Sub HozonWithNamaeU()
        ' Declared as Object so it can hold whichever checker's result comes back; under Option
        ' Strict Off the later "Flag < 2" comparison is resolved by late binding.
        Dim Flag As Object ' モード
        Dim ErrorNbr As Integer
        Dim Tmp As Short
        Dim MsgBoxReturn As MsgBoxResult
        Dim SeizonFlag As Short
        Dim k As Short, i As Short

        '非正規状態のチェック
        If DLLflag = 0 Then
            ' With DLLflag 0 the form's own checker is used; otherwise a CheckDrive.Common
            ' instance is given the release stage, language, user, term and host fields as
            ' arguments.
            Flag = Check2DriveSerial() ' 保護ドライブフォルダのチェック
        Else
            Dim obj As Common = New CheckDrive.Common
            Flag = obj.Check2DriveSerial(RelStageFlag, Language, UserInfo1, UserInfo2, UserInfo3, _
                TermDates1, TermDates2, UserRandom, HostEther, IssueDateV, TermLimitV, BaseDateV)
        End If

        ' Any result below 2 shows the message in the chosen language, then End stops the whole
        ' process at once, so none of the code below runs.
        If Flag < 2 Then
            If Language = "ENG" Then
                MsgBox("Invalid License", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("ライセンスが正しくありません。", MsgBoxStyle.OkOnly, AppName)
            End If

            End 'アプリケーションの終了
        Else
            ' TermLimitV and IssueDateV are read as OLE Automation date serials, and
            ' DateValue(CStr(Now)) drops the time of day, so the comparison is by day: a
            ' whole-number TermLimitV equal to today's serial gives equal dates, and that is not
            ' "less than".
            If Date.FromOADate(TermLimitV) < DateValue(CStr(Now)) Then
                'ライセンス期限が切れています。"
            Else
                If DateValue(CStr(Now)) < Date.FromOADate(IssueDateV) Then
                    'ホストコンピュータの日付・時刻設定が正しくありません。"
                Else

                End If
            End If
        End If

        If LensOrAsp = 1 Then
            '3D図のcheck
            Tmp = 0
            SeizonFlag = 0

            ConfirmE(SeizonFlag, Tmp)

            ' Whatever ConfirmE leaves in Tmp, both branches set FileIO to -1 and bring LoadFile
            ' up on top, so this check never prevents the open.
            If Tmp <> 0 Then
                FileIO = -1
                'Ｆ２で開く（分担面作成）
                LoadFile.Show()
                LoadFile.TopMost = True
            Else
                FileIO = -1
                'Ｆ２で開く（分担面作成）
                LoadFile.Show()
                LoadFile.TopMost = True
            End If
        ElseIf LensOrAsp = 2 Then
            ' With LensOrAsp 2, there must be a visible Lens grid, and a half-typed cell (EditOpen
            ' 1 with text in TempText) blocks the command until the user commits or cancels it.
            If Lens.Visible = False Then
                MsgBox("表示データがありません。", MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            Else
                If EditOpen = 1 And TempText <> "" Then
                    MsgBox("データセルに入力中です。入力完了するかEscキーで取り消してください。", MsgBoxStyle.Critical, AppName)
                    Exit Sub
                End If
            End If

            ' Set before RegFile is shown, so any code that form runs as it appears sees mode 6.
            AspFileFlag = 6
            RegFile.Show()
            RegFile.TopMost = True

        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' 補正コマンド
    '-----------------------------------------------------------------------------
    Private Sub KinkyoriHoseiU()
        Dim Ret As Short
        Dim Tmp As Short
        Dim Response As MsgBoxResult
        Dim BariNbrBoxV As Object
        Dim BarihNbrBoxV As Object
        Dim ParaObjectBoxV As Object
        Dim k As Short, i As Short

        '条件チェック
        If EditOpen = 0 Then '基本の編集中では？
            If Language = "ENG" Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
            End If
            Exit Sub
        End If

        ' Lite limit on surface count Msurf - 1: for example, Msurf 12 with DemoLimLensNbr2 10
        ' gives 11 > 10 and the command is refused.
        If DemoFlag <> 0 And Msurf - 1 > DemoLimLensNbr2 Then
            If Language = "ENG" Then
                MsgBox("Max number of surfaces is " & DemoLimLensNbr2 & " for Lite Edition.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("Lite版のレンズ面数の上限は" & DemoLimLensNbr2 & "です。", MsgBoxStyle.Critical, AppName)
            End If
            Exit Sub
        End If

        Tmp = 0
        Ret = 0

        ' Both arguments start at 0; a nonzero Tmp afterwards abandons the command before any form
        ' is touched.
        ConfirmE(Ret, Tmp)

        If Tmp <> 0 Then Exit Sub
        Mokuteki = 3

        ' Closing the default instances means the next reference to Tansaku builds a fresh form,
        ' so captions and visibility from an earlier search do not carry over.
        Call Hyouji.Close()
        Call Tansaku.Close()

        If Language = "ENG" Then
            Tansaku.ExeCute.Text = "Execute"
            Tansaku.TansakuCancell.Text = "Cancel"
            Tansaku.HelpButton.Text = "Help[F1]"
            Tansaku.MemoShokika.Text = "Clear Memory"
            Tansaku.MemoryHozon.Text = "Save to Memory"
            Tansaku.MemoryHyouji.Text = "Display Memory"
        End If

        Call Tansaku.Show()

        ' Controls are fetched by name and late-bound through CObj; Controls.Item returns Nothing
        ' for an unknown name, and the property set would then fail at run time.
        CObj(Tansaku.Controls.Item("FocusLabel")).Visible = False
        CObj(Tansaku.Controls.Item("FocusLabel")).Text = "第1群の最終面番号"
        CObj(Tansaku.Controls.Item("FcsNbr")).Visible = False
        CObj(Tansaku.Controls.Item("FcsNbr")).Enabled = False
        FcsNbrV = 0
        CObj(Tansaku.Controls.Item("BariLabel")).Visible = True
        If Language = "ENG" Then
            Tansaku.BariLabel.Text = "Last srf nbr of moving component"
        Else
            CObj(Tansaku.Controls.Item("BariLabel")).Text = "繰り出し面番号"
        End If
        CObj(Tansaku.Controls.Item("BariNbr")).Visible = True
        ' KuridasiType 0 fixes the moving-component number to the last real surface and locks the
        ' box; any other value starts it at 0 and lets the user enter it.
        If KuridasiType = 0 Then
            If Language = "ENG" Then
                Tansaku.Text = "Whole Lens Move for finite conjugate"
            Else
                Tansaku.Text = "近距離補正（全体繰り出し）"
            End If
            ' Both branches use the same help topic ID, 15000.
            Tansaku.HelpProvider1.SetHelpNavigator(Tansaku, System.Windows.Forms.HelpNavigator.TopicId)
            Tansaku.HelpProvider1.SetHelpKeyword(Tansaku, "15000")
            CObj(Tansaku.Controls.Item("Head")).Visible = True
            If Language = "ENG" Then
                Tansaku.Head.Text = "This function fixes the whole lens position to yield the indicated Object-Image distance"
            Else
                CObj(Tansaku.Controls.Item("Head")).Text = "指定された有限物像間距離になるような全系位置を探索します"
            End If
            BariNbrV = Msurf - 1
            BarihNbrBoxV = VB6.Format(BariNbrV, "####0")
            ' The second assignment overwrites the first; for example, Msurf 12 gives BariNbrV 11,
            ' which "@@@" right-aligns to " 11".
            CObj(Tansaku.Controls.Item("BariNbr")).Text = VB6.Format(BarihNbrBoxV, "@@@@@")
            CObj(Tansaku.Controls.Item("BariNbr")).Text = VB6.Format(BariNbrV, "@@@")
            CObj(Tansaku.Controls.Item("BariNbr")).Enabled = False
        Else
            BariNbrV = 0
            CObj(Tansaku.Controls.Item("Head")).Visible = True
            If Language = "ENG" Then
                Tansaku.Head.Text = "This function fixes the position of front component to yield the indicated Object-Image distance (Image distance in Infinite Conjugate is maintained)."
            Else
                CObj(Tansaku.Controls.Item("Head")).Text = "前側レンズ群を移動して像点距離は無限共役時の値を維持して、指定された有限物像間距離になる位置を探します。"
            End If
            If Language = "ENG" Then
                Tansaku.Text = "Front Lens Move for finite conjugate"
            Else
                Tansaku.Text = "近距離補正（前玉繰り出し）"
            End If
            Tansaku.HelpProvider1.SetHelpNavigator(Tansaku, System.Windows.Forms.HelpNavigator.TopicId)
            Tansaku.HelpProvider1.SetHelpKeyword(Tansaku, "15000")
            CObj(Tansaku.Controls.Item("BariNbr")).Text = VB6.Format(BariNbrV, "@@@@@")
            CObj(Tansaku.Controls.Item("BariNbr")).Enabled = True
        End If

        ' コンペンセータ面の設定
        CObj(Tansaku.Controls.Item("CompeLabel")).Visible = True
        If KuridasiType = 0 Then
            If Language = "ENG" Then
                Tansaku.CompeLabel.Text = "(Whole Lens Move)"
            Else
                CObj(Tansaku.Controls.Item("CompeLabel")).Text = "(全体繰り出し)"
            End If
        Else
            If Language = "ENG" Then
                Tansaku.CompeLabel.Text = "(Front Lens Move)"
            Else
                CObj(Tansaku.Controls.Item("CompeLabel")).Text = "(前玉繰り出し、像点距離は無限共役時の値を保持)"
            End If
        End If
        CObj(Tansaku.Controls.Item("CompeNbr")).Visible = False
        CObj(Tansaku.Controls.Item("CompeNbr")).Enabled = False

        ' 物体距離or倍率or境界条件の設定
        CObj(Tansaku.Controls.Item("ObjLabel")).Visible = False
        ' The object, defocus and focus inputs are hidden and disabled, and their backing values
        ' ObjGivenV, BfGivenV and FcsNbrV are zeroed along with them.
        CObj(Tansaku.Controls.Item("ObjGiven")).Visible = False
        CObj(Tansaku.Controls.Item("ObjGiven")).Enabled = False
        ObjGivenV = 0
        CObj(Tansaku.Controls.Item("ObjComment")).Visible = False
        ' デフォーカスの設定
        CObj(Tansaku.Controls.Item("DefocusLabel")).Visible = False
        CObj(Tansaku.Controls.Item("BfGiven")).Visible = False
        CObj(Tansaku.Controls.Item("BfGiven")).Enabled = False
        CObj(Tansaku.Controls.Item("DefocusComment")).Visible = False
        BfGivenV = 0
        CObj(Tansaku.Controls.Item("ZtargetLabel")).Visible = True
        If Language = "ENG" Then
            Tansaku.ZtargetLabel.Text = "Target Value"
        Else
            CObj(Tansaku.Controls.Item("ZtargetLabel")).text = "目標値"
        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' OptionButton.Click Event Procedure
    '-----------------------------------------------------------------------------
    Private Sub AspStd_Click(ByRef Index As Short)

        ' Lays out rows for NPARM = 6 coefficients; element i of each control array sits at Top 50
        ' + (i - 1) * 30, so row 2 is at 80 and row 6 at 200, with columns at Left 35, 80, 250 and
        ' 290.
        AspType = 1

        AspFit.Left = 50
        AspFit.Top = 50
        AspFit.Width = 500
        AspFit.Height = 700
        AspPlotFlag = True


        Dim i As Short
        Dim GyouF As Short = 0 ' イニシャルボックス番号
        NPARM = 6

        For i = 2 To NPARM
            ' Only elements 2 to NPARM are loaded here; element 1 of each array is expected to
            ' exist already.
            AspFit.KeiLabel.Load(i)
            AspFit.KeiLabel(i).Visible = True
            AspFit.KeiLabel(i).Top = 50 + (i - 1) * 30
            AspFit.KeiLabel(i).Left = 35
            AspFit.IniKei.Load(i)
            AspFit.IniKei(i).Visible = True
            AspFit.IniKei(i).Top = 50 + (i - 1) * 30
            AspFit.IniKei(i).Left = 80
            AspFit.Check.Load(i)
            AspFit.Check(i).Visible = True
            AspFit.Check(i).Top = 50 + (i - 1) * 30
            AspFit.Check(i).Left = 250
            AspFit.SolKei.Load(i)
            AspFit.SolKei(i).Visible = True
            AspFit.SolKei(i).Top = 50 + (i - 1) * 30
            AspFit.SolKei(i).Left = 290
        Next i

        ' ラベルプロパティの設定
        AspKeiLabel(1) = "CV"
        ' Label index matches the row index used in the loop above, 1 to NPARM.
        AspKeiLabel(2) = "CC"
        AspKeiLabel(3) = "AD"
        AspKeiLabel(4) = "AE"
        AspKeiLabel(5) = "AF"
        AspKeiLabel(6) = "AG"

        ' Hiding and showing again redisplays AspFit with the new layout.
        AspFit.Hide()
        AspFit.Show()

    End Sub
    '--- データ名 --------------------------------------------------------------
    Private Sub AspDataName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AspDataName.Click
    End Sub

    Private Sub AspDataName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AspDataName.Enter
        ' Saves the text on entry so that Escape in the KeyUp handler can put it back.
        AspDataName.Tag = AspDataName.Text
    End Sub

    Private Sub AspDataName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles AspDataName.GotFocus

        ' Clears the grid's current cell while the title box has focus.
        Lens.CurrentCell = Nothing

    End Sub

    Private Sub AspDataName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AspDataName.KeyPress
        ' The key is converted to a code and back to a character so that Enter can be compared
        ' with vbCr.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim CharIn As String
        Dim Msg As String

        CharIn = Chr(KeyAscii)

        Dim VbKeyReturn As String ' returnキー
        VbKeyReturn = CChar(vbCr)

        ' While a grid cell holds uncommitted text, every keystroke into the title box is
        ' rejected; setting Handled stops the character from reaching the box.
        If EditOpen = 1 And TempText <> "" Then
            If Language = "ENG" Then
                Msg = "Before leaving spreadsheet cell, "
                Msg = Msg & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
            Else
                Msg = "データセルに入力中です。"
                Msg = Msg & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
            End If
            MsgBox(Msg, MsgBoxStyle.Critical, AppName)
            eventArgs.Handled = True
        ElseIf CharIn = VbKeyReturn And TempText <> "" Then ' データセルに入力中で
            LensHeadder = AspDataName.Text
            AspDataName.SelectAll()
            eventArgs.Handled = True
        ElseIf CharIn = VbKeyReturn And TempText = "" Then '最後の列の次はデータ名
            LensHeadder = AspDataName.Text
            AspDataName.SelectAll()
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub AspDataName_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AspDataName.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Restores the text saved in Tag by the Enter handler.
            AspDataName.Text = CStr(AspDataName.Tag)
            AspDataName.SelectAll()
        End If

    End Sub

    Private Sub AspDataName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AspDataName.Leave
        ' On leaving the box, the title goes to LensHeadder for lens data (1) or to Asp_Title for
        ' aspheric data (2); other values store nothing.
        If LensOrAsp = 1 Then
            LensHeadder = AspDataName.Text
        ElseIf LensOrAsp = 2 Then
            Asp_Title = AspDataName.Text
        End If

    End Sub

    '----------------------------------------------------------------------------
    ' 分担面分割
    '----------------------------------------------------------------------------
    Public Sub BubunAllUnit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BubunAllUnit.Click
        Dim Msg As String

        ' The same two checks are repeated per language: no open data, or a cell still being typed
        ' into, both refuse the command.
        If Language = "ENG" Then
            If EditOpen = 0 Then '基本の編集中では？
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                Msg = "Before leaving spreadsheet cell, "
                Msg = Msg & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Msg, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then '基本の編集中では？
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                Msg = "データセルに入力中です。"
                Msg = Msg & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Msg, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If

        Dim Ret As Short
        Dim Tmp As Short
        Dim Response As MsgBoxResult

        ' Surfaces 1 to Msurf - 1 are checked, and a nonzero result stops the split.
        If CheckReflect(1, Msurf - 1) <> 0 Then
            If Language = "ENG" Then
                MsgBox("Not available for the system including reflective surface.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("反射面を含む系には適用できません", MsgBoxStyle.Critical, AppName)
            End If

            Exit Sub
        End If

        ' The index of the last surface's medium must be 1 in absolute value, so both 1 and -1
        ' pass; otherwise the grid's current cell is moved to column 4 of the second-to-last row
        ' so the user lands on the value to fix.
        If System.Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then
            LDrow = CShort(Lens.RowCount - 2)
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, AppName)
            End If

            Lens.CurrentCell = Lens(LDcol, LDrow)
            Exit Sub
        End If

        ' The wait cursor covers only the ConfirmE call and is reset straight after it.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor ' マウスカーソルを砂時計にする

        Tmp = 0
        Ret = 0
        ConfirmE(Ret, Tmp)

        Cursor.Current = System.Windows.Forms.Cursors.Default ' マウスカーソルを元に戻す

        If Tmp <> 0 Then Exit Sub
        ' Purpose code 2 marks this path, while the correction command uses 3.
        Mokuteki = 2
        GrpAnaType = 0 ' レンズデータによる領域決定

        Call Hyouji.Close()
        Call Tansaku.Close()
        Call BubunAll()

        ' Reset again after BubunAll, in case that routine changed the cursor.
        Cursor.Current = System.Windows.Forms.Cursors.Default ' マウスカーソルを元に戻す

    End Sub

End Class
