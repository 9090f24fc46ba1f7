' Two menu handlers open the Tansaku dialog for component analysis of a span of lens surfaces, one
' where the user gives an image distance and one where the user gives an object distance. Both run
' the same gate in order: lens data must be open, no grid cell may be mid-edit, the medium after
' the last surface must have index magnitude 1, and DEFINI.ConfirmE must report no errors. Only
' then do they write DEFINI.Mokuteki, DEFINI.GrpAnaType, DEFINI.ObjGivenV and DEFINI.BfGivenV and
' lay out Tansaku's controls. The handlers differ only in the GrpAnaType value and the captions
' they show.
Option Strict Off
Option Explicit On
Imports System
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Runtime.Serialization.Formatters.Binary
Partial Friend Class MIVIRO
	Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
#End Region

	''' <summary>
	''' Sets up the image-distance mode, marked by GrpAnaType 3; every failed check exits before any
	''' shared state or form is touched.
	''' </summary>
	Public Sub BubunBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BubunBack.Click
		
		Dim message As String
		
        ' Both language branches test the same conditions and differ only in the message text.
        If ComAnalysis.Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not open.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                message = "Before leaving spreadsheet cell, "
                message = message & ControlChars.CrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(message, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                message = "データセルに入力中です。"
                message = message & ControlChars.CrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(message, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        ' Abs lets both 1 and -1 pass, so a sign on the index does not block the run; a value such
        ' as 1.5 stops it here.
        If Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            ' Points at column 4 of the row two above the grid's row count; with 10 rows that is
            ' row 8, the cell the air-medium message refers to.
            ComAnalysis.LDrow = Lens.RowCount - 2
            ComAnalysis.LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            ' Moving CurrentCell puts the user on the offending cell before the handler returns.
            Lens.CurrentCell = Lens(ComAnalysis.LDcol, ComAnalysis.LDrow)
            Exit Sub
        End If
        'アナログウオッチカーソル
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' ConfirmE fills the two counters by reference; the wait cursor covers only this check and
        ' is reset before the result is tested.
        Dim ErrCount, ConfCount As Short, ConfMes As String
        Call DEFINI.ConfirmE(ConfCount, ErrCount)
        'アナログウオッチカーソル
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' ErrCount is a Short used as a condition, so any nonzero count aborts, and nothing below
        ' has been changed yet.
        If ErrCount Then Exit Sub
        DEFINI.Mokuteki = 2
        ' 3 is what separates this mode from BubunObj_Click, which writes 2 into the same field.
        DEFINI.GrpAnaType = 3
        ' Hyouji is closed before a new analysis so no earlier result stays shown.
        Hyouji.Close()              '表示を消す
        ' Closing before Show means the captions and visibility set below come from this mode, not
        ' from the mode last used.
        Tansaku.Close()
        Tansaku.Show()
        ' Both modes share help topic 14000.
        Tansaku.HelpProvider1.SetHelpNavigator(Tansaku, HelpNavigator.TopicId)
        Tansaku.HelpProvider1.SetHelpKeyword(Tansaku, "14000")

        ' Japanese captions are written first; the ENG block further down overwrites the visible
        ' ones.
        Tansaku.Text = "部分系解析（像点距離指定）"
        Tansaku.Controls("Head").Visible = True
        Tansaku.Controls("Head").Text = "指示された部分系の近軸諸値を表示します。指示された像点距離を部分系にもたらす物点距離を算出表示します。"
        Tansaku.Controls("FocusLabel").Visible = True
        Tansaku.Controls("FocusLabel").Text = "部分系を指定して下さい"
        Tansaku.Controls("FcsNbr").Visible = False
        Tansaku.Controls("FcsNbr").Enabled = False
        Tansaku.Controls("BariLabel").Visible = True
        Tansaku.Controls("BariLabel").Text = "開始面番号"
        ' The first and last surface number boxes are enabled, while FcsNbr stays hidden and
        ' disabled.
        Tansaku.Controls("BariNbr").Visible = True
        Tansaku.Controls("BariNbr").Enabled = True
        ConfMes = "     "
        Tansaku.Controls("CompeLabel").Visible = True
        Tansaku.Controls("CompeLabel").Text = "最終面番号"
        Tansaku.Controls("CompeNbr").Visible = True
        Tansaku.Controls("CompeNbr").Enabled = True
        ConfMes = "     "
        Tansaku.Controls("ObjLabel").Visible = True
        Tansaku.Controls("ObjLabel").Text = "像点距離指定:"
        Tansaku.Controls("ObjGiven").Visible = True
        Tansaku.Controls("ObjGiven").Enabled = True
        ' ObjGiven is emptied so a distance typed in the other mode is not carried over.
        Tansaku.Controls("ObjGiven").Text = ""
        ' Only controls left visible get English text; the hidden comment labels below keep their
        ' Japanese text.
        If ComAnalysis.Language = "ENG" Then
            Tansaku.Text = "Component Analysis ( for indicateed image distance)"            'En
            Tansaku.Head.Text = "Display the paraxial data for indicated component with the object distance to yield the indicated image distance."            'En
            Tansaku.FocusLabel.Text = "Indicate the component."     'EN
            Tansaku.BariLabel.Text = "First Surf Nbr"               'EN
            Tansaku.CompeLabel.Text = "Last Surf Nbr"               'EN
            Tansaku.ObjLabel.Text = "Indicate image distance"       'EN
            Tansaku.ExeCute.Text = "Execute"                        'EN
            Tansaku.TansakuCancell.Text = "Cancel"                  'EN
            Tansaku.HelpButton.Text = "Help[F1]"                    'EN
            Tansaku.MemoShokika.Text = "Clear Memory"               'En
            Tansaku.MemoryHozon.Text = "Save to Memory"             'En
            Tansaku.MemoryHyouji.Text = "Display Memory"            'En
        End If
        ' ObjGivenV and BfGivenV are zeroed together with the hiding of their related controls, so
        ' each run starts from 0.
        DEFINI.ObjGivenV = 0.0#
        Tansaku.Controls("ObjComment").Visible = False
        Tansaku.Controls("ObjComment").Text = "0の時､ﾚﾝｽﾞﾃﾞｰﾀを採用"
        ' The defocus and target inputs are hidden and disabled because this mode takes only the
        ' surface span and one distance.
        Tansaku.Controls("DefocusLabel").Visible = False
        Tansaku.Controls("DefocusLabel").Text = "ﾃﾞﾌｫｰｶｽ量"
        Tansaku.Controls("BfGiven").Visible = False
        Tansaku.Controls("BfGiven").Enabled = False
        DEFINI.BfGivenV = 0.0#
        Tansaku.Controls("DefocusComment").Visible = False
        Tansaku.Controls("DefocusComment").Text = "0の時､ｶﾚﾝﾄﾊﾞｯｸを採用"
        Tansaku.Controls("ZtargetLabel").Visible = False
        Tansaku.Controls("ZtargetLabel").Text = "ﾃﾞﾌｫｰｶｽ量"
        Tansaku.Controls("Ztarget").Visible = False
        Tansaku.Controls("Ztarget").Enabled = False
        Tansaku.Controls("MokuhyoComment").Visible = False
        Tansaku.Controls("MokuhyoComment").Text = "0の時､ｶﾚﾝﾄﾊﾞｯｸを採用"
        'アナログウオッチカーソル
        System.Windows.Forms.Cursor.Current = Cursors.Default
        
    End Sub

    ''' <summary>
    ''' Sets up the object-distance mode, marked by GrpAnaType 2; its gate and control layout match
    ''' BubunBack_Click line for line.
    ''' </summary>
    Public Sub BubunObj_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BubunObj.Click

        Dim message As String

        If ComAnalysis.Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not open.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                message = "Before leaving spreadsheet cell, "
                message = message & ControlChars.CrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(message, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                message = "データセルに入力中です。"
                message = message & ControlChars.CrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(message, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        ' The same air check as the image-distance mode, so both modes refuse a system whose last
        ' medium index magnitude is not 1.
        If Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            ComAnalysis.LDrow = Lens.RowCount - 2
            ComAnalysis.LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens(ComAnalysis.LDcol, ComAnalysis.LDrow)
            Exit Sub
        End If
        'アナログウオッチカーソル
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim ErrCount, ConfCount As Short, ConfMes As String
        Call DEFINI.ConfirmE(ConfCount, ErrCount)
        'アナログウオッチカーソル
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' A nonzero error count from ConfirmE ends the handler with Mokuteki and GrpAnaType
        ' unchanged.
        If ErrCount Then Exit Sub
        DEFINI.Mokuteki = 2
        ' 2 selects the object-distance mode; BubunBack_Click writes 3 into the same field.
        DEFINI.GrpAnaType = 2
        ' Hyouji is closed whether or not a component result is shown.
        Hyouji.Close()                              '部分系の有無にかかわらず表示を消す
        Tansaku.Close()
        Tansaku.Show()
        Tansaku.HelpProvider1.SetHelpNavigator(Tansaku, HelpNavigator.TopicId)
        Tansaku.HelpProvider1.SetHelpKeyword(Tansaku, "14000")

        ' Only the title, Head and ObjLabel captions differ from the image-distance setup; every
        ' other control gets the same state.
        Tansaku.Text = "部分系解析（物体距離指定）"
        Tansaku.Controls("Head").Visible = True
        Tansaku.Controls("Head").Text = "指示された部分系の近軸諸値を表示します。指示された物体距離による部分系の像点距離も算出表示します。"
        Tansaku.Controls("FocusLabel").Visible = True
        Tansaku.Controls("FocusLabel").Text = "部分系を指定して下さい"
        Tansaku.Controls("FcsNbr").Visible = False
        Tansaku.Controls("FcsNbr").Enabled = False
        Tansaku.Controls("BariLabel").Visible = True
        Tansaku.Controls("BariLabel").Text = "開始面番号"
        Tansaku.Controls("BariNbr").Visible = True
        Tansaku.Controls("BariNbr").Enabled = True
        ConfMes = "     "
        Tansaku.Controls("CompeLabel").Visible = True
        Tansaku.Controls("CompeLabel").Text = "最終面番号"
        Tansaku.Controls("CompeNbr").Visible = True
        Tansaku.Controls("CompeNbr").Enabled = True
        ConfMes = "     "
        ' ObjGiven now takes the object distance instead of the image distance, through the same
        ' control and cleared the same way.
        Tansaku.Controls("ObjLabel").Visible = True
        Tansaku.Controls("ObjLabel").Text = "物体距離指定:"
        Tansaku.Controls("ObjGiven").Visible = True
        Tansaku.Controls("ObjGiven").Enabled = True
        Tansaku.Controls("ObjGiven").Text = ""
        ' English captions replace the Japanese ones just set, for the same controls as in the
        ' other mode.
        If ComAnalysis.Language = "ENG" Then
            Tansaku.Text = "Component Analysis( for indicated objct distance)"            'En
            Tansaku.Head.Text = "This function displays the paraxial data for indicated component with the focus point yielded by the object distance."            'En
            Tansaku.FocusLabel.Text = "Indicate the component."     'EN
            Tansaku.BariLabel.Text = "First Surf Nbr"               'EN
            Tansaku.CompeLabel.Text = "Last Surf Nbr"               'EN
            Tansaku.ObjLabel.Text = "Indicate object distance"      'EN
            Tansaku.ExeCute.Text = "Execute"                        'EN
            Tansaku.TansakuCancell.Text = "Cancel"                  'EN
            Tansaku.HelpButton.Text = "Help[F1]"                    'EN
            Tansaku.MemoShokika.Text = "Clear Memory"               'En
            Tansaku.MemoryHozon.Text = "Save to Memory"             'En
            Tansaku.MemoryHyouji.Text = "Display Memory"            'En
        End If
        ' Zeroing ObjGivenV here as well keeps a value left by the other mode out of this one.
        DEFINI.ObjGivenV = 0.0#
        Tansaku.Controls("ObjComment").Visible = False
        Tansaku.Controls("ObjComment").Text = "0の時､ﾚﾝｽﾞﾃﾞｰﾀを採用"
        Tansaku.Controls("DefocusLabel").Visible = False
        Tansaku.Controls("DefocusLabel").Text = "ﾃﾞﾌｫｰｶｽ量"
        Tansaku.Controls("BfGiven").Visible = False
        Tansaku.Controls("BfGiven").Enabled = False
        ' BfGivenV is reset while BfGiven stays disabled, so no defocus value reaches this mode.
        DEFINI.BfGivenV = 0.0#
        Tansaku.Controls("DefocusComment").Visible = False
        Tansaku.Controls("DefocusComment").Text = "0の時､ｶﾚﾝﾄﾊﾞｯｸを採用"
        Tansaku.Controls("ZtargetLabel").Visible = False
        Tansaku.Controls("ZtargetLabel").Text = "ﾃﾞﾌｫｰｶｽ量"
        Tansaku.Controls("Ztarget").Visible = False
        Tansaku.Controls("Ztarget").Enabled = False
        Tansaku.Controls("MokuhyoComment").Visible = False
        Tansaku.Controls("MokuhyoComment").Text = "0の時､ｶﾚﾝﾄﾊﾞｯｸを採用"
        'アナログウオッチカーソル
        System.Windows.Forms.Cursor.Current = Cursors.Default
        
    End Sub
End Class
