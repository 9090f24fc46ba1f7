' Menu handlers that open the shared Tansaku dialog for paraxial analysis of a component, meaning
' a run of surfaces picked by first and last surface number. There are two modes: one is driven by
' a given object-to-image distance and the other by a given paraxial lateral magnification. Each
' handler first checks that lens data is open, that no spreadsheet cell edit is pending and that
' the image-space medium is air, then runs ConfirmE and stops if it returns a nonzero L. Only
' after those gates does it set the shared Mokuteki and GrpAnaType values and rebuild the dialog's
' labels and inputs for that mode. Two small handlers start ray tracing through RayFobOpen, and
' one forwards the F1 help key.
Imports VB = Microsoft.VisualBasic
Imports System.IO.File
Imports System.math
Imports Microsoft.Win32
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.Compatibility

Partial Class MIVIRO
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "
#End Region

#Region "MIVIRO 部分系解析関連"
'****************************************************************
'*                                                              ＊
'＊  MENUITEM 名称:部分系解析（物像間距離）                     ＊
'＊                                                              ＊
'****************************************************************
    Public Sub BubunOid_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BubunOid.Click
        ' Handler for the object-to-image distance menu item. L receives the status from ConfirmE,
        ' and F1 is passed in at its default of 0.
        Dim L As Short
        Dim F1 As Short
        Dim Title As String
        ' The two language branches run the same checks and differ only in message text. EditOpen
        ' = 0 means no lens data is loaded. EditOpen = 1 with a nonempty TempText means a cell
        ' still holds unconfirmed input, which must be committed with Enter or cancelled with Esc
        ' before the analysis goes on.
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not open.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And TempText <> "" Then
                Title = "Before leaving spreadsheet cell, "
                Title += vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Title, MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And TempText <> "" Then
                Title = "データセルに入力中です。"
                Title += vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Title, MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If
        ' Rn(Msurf - 1, 1) is the medium after the last surface. Because of Abs, both 1 and -1
        ' pass as air, while a value such as 1.5 is rejected.
        If Abs(Rn(Msurf - 1, 1)) <> 1 Then
            ' On rejection, the grid's current cell is moved to column 4 of the second-to-last
            ' row, so the user is placed on the entry that has to change.
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)
            Exit Sub
        End If
        ' ConfirmE runs only after all three checks pass. Any nonzero L ends the action before
        ' Mokuteki, GrpAnaType or the dialog are touched.
        Call ConfirmE(F1, L)
        If L <> 0 Then Exit Sub
        ' Mokuteki = 2 together with GrpAnaType = 4 marks the object-to-image distance mode. The
        ' magnification handler uses the same Mokuteki with GrpAnaType = 1.
        Mokuteki = 2
        GrpAnaType = 4
        ' Closing Hyouji and Tansaku before calling Show means the dialog is rebuilt from scratch,
        ' so no captions or entries carry over from an earlier mode.
        Hyouji.Close()
        Tansaku.Close()
        Lens.CurrentCell = Nothing
        Tansaku.Show()
        Tansaku.Text = "部分系解析（物像間距離指定）"
        ' Japanese captions are set first through the Controls collection and then overwritten
        ' below when Language is ENG. The component is entered in the first-surface box (BariNbr)
        ' and the last-surface box (CompeNbr), while FcsNbr stays hidden and disabled.
        Tansaku.Controls("Head").Visible = True
        Tansaku.Controls("Head").Text = "指示された部分系の近軸諸値を表示します。指示された物像間距離を部分系にもたらす物点距離と像点距離も算出表示します。"
        Tansaku.Controls("FocusLabel").Visible = True
        Tansaku.Controls("FocusLabel").Text = "部分系を指定して下さい"
        Tansaku.Controls("FcsNbr").Visible = False
        Tansaku.Controls("FcsNbr").Enabled = False
        Tansaku.Controls("BariLabel").Visible = True
        Tansaku.Controls("BariLabel").Text = "開始面番号"
        Tansaku.Controls("BariNbr").Visible = True
        Tansaku.Controls("BariNbr").Enabled = True
        Dim Msg As String = "     "
        Tansaku.Controls("CompeLabel").Visible = True
        Tansaku.Controls("CompeLabel").Text = "最終面番号"
        Tansaku.Controls("CompeNbr").Visible = True
        Tansaku.Controls("CompeNbr").Enabled = True
        Dim Msg1 As String = "     "
        ' ObjGiven is the single numeric input for this mode, here the object-to-image distance.
        ' It is emptied and ObjGivenV is set to 0, so a value typed in a previous session cannot
        ' be picked up.
        Tansaku.Controls("ObjLabel").Visible = True
        Tansaku.Controls("ObjLabel").Text = "物像間距離:"
        Tansaku.Controls("ObjGiven").Visible = True
        Tansaku.Controls("ObjGiven").Enabled = True
        Tansaku.Controls("ObjGiven").Text = ""
        ObjGivenV = 0
        If Language = "ENG" Then
            Tansaku.Text = "Component Analysis( for indicated O-I distance)"
            Tansaku.Head.Text = "This function displays the paraxial data for indicated component with obj-dist and image-dist yielded by the O-I distance."
            Tansaku.FocusLabel.Text = "Indicate the component."
            Tansaku.BariLabel.Text = "First Surf Nbr"
            Tansaku.CompeLabel.Text = "Last Surf Nbr"
            Tansaku.ObjLabel.Text = "Indicate O-I distance"
            Tansaku.ExeCute.Text = "Execute"
            Tansaku.TansakuCancell.Text = "Cancel"
            Tansaku.HelpButton.Text = "Help[F1]"
            Tansaku.MemoShokika.Text = "Clear Memory"
            Tansaku.MemoryHozon.Text = "Save to Memory"
            Tansaku.MemoryHyouji.Text = "Display Memory"
        End If
        ' The defocus and target inputs are hidden and disabled, and BfGivenV is zeroed. Their
        ' captions are still reset to fixed text even though they are not shown.
        Tansaku.Controls("ObjComment").Visible = False
        Tansaku.Controls("ObjComment").Text = "0の時､ﾚﾝｽﾞﾃﾞｰﾀを採用"
        Tansaku.Controls("DefocusLabel").Visible = False
        Tansaku.Controls("DefocusLabel").Text = "ﾃﾞﾌｫｰｶｽ量"
        Tansaku.Controls("BfGiven").Visible = False
        Tansaku.Controls("BfGiven").Enabled = False
        BfGivenV = 0
        Tansaku.Controls("DefocusComment").Visible = False
        Tansaku.Controls("DefocusComment").Text = "0の時､ｶﾚﾝﾄﾊﾞｯｸを採用"
        Tansaku.Controls("ZtargetLabel").Visible = False
        Tansaku.Controls("ZtargetLabel").Text = "ﾃﾞﾌｫｰｶｽ量"
        Tansaku.Controls("Ztarget").Visible = False
        Tansaku.Controls("Ztarget").Enabled = False
        Tansaku.Controls("MokuhyoComment").Visible = False
        Tansaku.Controls("MokuhyoComment").Text = "0の時､ｶﾚﾝﾄﾊﾞｯｸを採用"
    End Sub
#End Region
#Region "MIVIRO 部分系解析関連"
'****************************************************************
'*                                                              ＊
'＊  MENUITEM 名称:部分系解析（横倍率）はBubunTmag_Click      　＊
'****************************************************************
    Public Sub BubunTmag_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BubunTmag.Click
        ' Follows BubunOid_Click step for step. The differences are GrpAnaType = 1, the ObjGiven
        ' caption (paraxial lateral magnification), the help topic binding and the wait cursor
        ' around ConfirmE.
        Dim L As Short
        Dim F1 As Short
        Dim Title As String
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not open.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And TempText <> "" Then
                Title = "Before leaving spreadsheet cell, "
                Title += vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Title, MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And TempText <> "" Then
                Title = "データセルに入力中です。"
                Title += vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Title, MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If
        If Abs(Rn(Msurf - 1, 1)) <> 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)
            Exit Sub
        End If
        ' The wait cursor covers the ConfirmE call and is set back to Default right after it and
        ' again at the end of the handler.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Call ConfirmE(F1, L)
        If L <> 0 Then Exit Sub
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Mokuteki = 2
        GrpAnaType = 1
        Hyouji.Close()
        Tansaku.Close()
        Tansaku.Show()
        ' Binds the dialog's F1 help to a topic ID through HelpProvider1. Only this mode makes
        ' that binding.
        Tansaku.HelpProvider1.SetHelpNavigator(Tansaku, HelpNavigator.TopicId)
        Tansaku.HelpProvider1.SetHelpKeyword(Tansaku, "14000")
        Tansaku.Text = "部分系解析（近軸横倍率指定）"
        Tansaku.Controls("Head").Visible = True
        Tansaku.Controls("Head").Text = "指示された部分系の近軸諸値を表示します。指示された近軸横倍率を部分系にもたらす物点距離と像点距離も試算表示します。"
        Tansaku.Controls("FocusLabel").Visible = True
        Tansaku.Controls("FocusLabel").Text = "部分系を指定して下さい"
        Tansaku.Controls("FcsNbr").Visible = False
        Tansaku.Controls("FcsNbr").Enabled = False
        Tansaku.Controls("BariLabel").Visible = True
        Tansaku.Controls("BariLabel").Text = "開始面番号"
        Tansaku.Controls("BariNbr").Visible = True
        Tansaku.Controls("BariNbr").Enabled = True
        Dim Msg As String = "     "
        Tansaku.Controls("CompeLabel").Visible = True
        Tansaku.Controls("CompeLabel").Text = "最終面番号"
        Tansaku.Controls("CompeNbr").Visible = True
        Tansaku.Controls("CompeNbr").Enabled = True
        Dim Msg1 As String = "     "
        Tansaku.Controls("ObjLabel").Visible = True
        Tansaku.Controls("ObjLabel").Text = "近軸横倍率:"
        Tansaku.Controls("ObjGiven").Visible = True
        Tansaku.Controls("ObjGiven").Enabled = True
        ' ObjGiven now takes the lateral magnification. ObjGivenV is zeroed after the English
        ' captions rather than before them as in the distance handler, which makes no difference
        ' since the caption block does not read it.
        Tansaku.Controls("ObjGiven").Text = ""
        If Language = "ENG" Then
            Tansaku.Text = "Component Analysis(Indicate magnification)"
            Tansaku.Head.Text = "This function displays the paraxial data for indicated component with the object point And focus point to yield the indicated magnification."
            Tansaku.FocusLabel.Text = "Indicate the component."
            Tansaku.BariLabel.Text = "First Surf Nbr"
            Tansaku.CompeLabel.Text = "Last Surf Nbr"
            Tansaku.ObjLabel.Text = "Indicate magnification"
            Tansaku.ExeCute.Text = "Execute"
            Tansaku.TansakuCancell.Text = "Cancel"
            Tansaku.HelpButton.Text = "Help[F1]"
            Tansaku.MemoShokika.Text = "Clear Memory"
            Tansaku.MemoryHozon.Text = "Save to Memory"
            Tansaku.MemoryHyouji.Text = "Display Memory"
        End If
        ObjGivenV = 0
        Tansaku.Controls("ObjComment").Visible = False
        Tansaku.Controls("ObjComment").Text = "0の時､ﾚﾝｽﾞﾃﾞｰﾀを採用"
        Tansaku.Controls("DefocusLabel").Visible = False
        Tansaku.Controls("DefocusLabel").Text = "ﾃﾞﾌｫｰｶｽ量"
        Tansaku.Controls("BfGiven").Visible = False
        Tansaku.Controls("BfGiven").Enabled = False
        BfGivenV = 0
        Tansaku.Controls("DefocusComment").Visible = False
        Tansaku.Controls("DefocusComment").Text = "0の時､ｶﾚﾝﾄﾊﾞｯｸを採用"
        Tansaku.Controls("ZtargetLabel").Visible = False
        Tansaku.Controls("ZtargetLabel").Text = "ﾃﾞﾌｫｰｶｽ量"
        Tansaku.Controls("Ztarget").Visible = False
        Tansaku.Controls("Ztarget").Enabled = False
        Tansaku.Controls("MokuhyoComment").Visible = False
        Tansaku.Controls("MokuhyoComment").Text = "0の時､ｶﾚﾝﾄﾊﾞｯｸを採用"
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Starts a ray trace after the same open-data check and ConfirmE gate used above. RayInterFace
    ''' = 1 and PlotSingleRayFlag = 0 are set before RayFobOpen is called.
    ''' </summary>
    Private Sub Command1_Click()
        Dim L As Short
        Dim F1 As Short
        If EditOpen = 0 Then
            MsgBox("レンズデータが開かれていません。", MsgBoxStyle.OKOnly, AppName)
            Exit Sub
        End If
        Call ConfirmE(F1, L)
        If L <> 0 Then Exit Sub
        RayInterFace = 1
        PlotSingleRayFlag = 0
        Call RayFobOpen()
    End Sub
    ''' <summary>
    ''' Sets the same two flags and calls RayFobOpen, but without the open-data check or the
    ''' ConfirmE gate that Command1_Click performs.
    ''' </summary>
    Private Sub ChiefRayTrace_Click()
        RayInterFace = 1
        PlotSingleRayFlag = 0
        Call RayFobOpen()
    End Sub

    Public Sub CFVhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CFVhelp.Click
        ' A pending cell edit is the only thing that blocks help here, and the message is always
        ' the Japanese one, since there is no language branch.
        If EditOpen = 1 And TempText <> "" Then
            Dim Msg As String = "データセルに入力中です。"
            Msg += vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
            MsgBox(Msg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, AppName)
            Exit Sub
        End If
        ' The two KeybdEvent calls for Keys.F1 differ only in the third argument, 0 then 2. Under
        ' the Win32 keybd_event flags these values mean key-down and then key-up, so together they
        ' make one complete press of F1.
        Call KeybdEvent(Keys.F1, 0, 0, 0)
        Call KeybdEvent(Keys.F1, 0, 2, 0)
    End Sub
#End Region

End Class
