' Handles the Tansaku form's memory table and two of its input boxes: showing, sorting and
' clearing stored records, checking surface numbers, and editing the move-step and object-value
' boxes. The display handler reads group end surfaces from MoveMemory row 1 and computes TTL for
' the whole surface range and for each group. In modes 1 and 11 it then refills MoveMemory from
' DataMemory and sorts it, and MemoryOut shows the result. State is shared through DEFINI and the
' DataMemory/MoveMemory arrays; clearing resets them together with MaxDataMemory. Both text boxes
' save their text in Tag on Enter so Escape can restore it.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class Tansaku
    Inherits System.Windows.Forms.Form
    '================================================================================
    'MoveMemory テーブル表示
    '================================================================================
    Private Sub MemoryHyouji_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MemoryHyouji.Click
        '----------------------------------------------------------
        Dim AcumBX As Object
        ' BX..VX first hold group start and end surfaces; after the TTL step the same variables
        ' are reused as loop indices and sort positions.
        Dim BX, BY, SX, SY, TX, TY, UX, ViSrX, VX As Short
        '----------------------------------------------------------
        BX = 1
        ' Row 1, columns 2 to 4 of MoveMemory hold the last surface of groups 1 to 3. They must be
        ' read here, before modes 1 and 11 overwrite MoveMemory from DataMemory below.
        BY = CShort(MoveMemory(1, 2))
        SX = BY + 1
        SY = CShort(MoveMemory(1, 3))
        TX = SY + 1
        TY = CShort(MoveMemory(1, 4))
        UX = TY + 1
        ' The last group always ends at Msurf-1. For example, with Msurf = 12 and a group-1 end of
        ' 5, two groups cover surfaces 1..5 and 6..11.
        VX = DEFINI.Msurf - 1
        '----------------------------------------------------------
        '総長算定
        CalcTTL(TTL(0), 1, DEFINI.Msurf - 1)
        ' TTL(0) covers surfaces 1..Msurf-1 as a whole. The group slots are zeroed first, so slots
        ' beyond the current group count read 0 rather than a value left from an earlier run.
        TTL(1) = 0
        TTL(2) = 0
        TTL(3) = 0
        TTL(4) = 0
        '----------------------------------------------------------
        If DEFINI.Gunsu = 2 Then
            ' Each group starts one surface after the previous group's end. Any Gunsu other than 2
            ' or 3 takes the four-group split.
            CalcTTL(TTL(1), BX, BY)
            CalcTTL(TTL(2), SX, VX)
        ElseIf DEFINI.Gunsu = 3 Then
            CalcTTL(TTL(1), BX, BY)
            CalcTTL(TTL(2), SX, SY)
            CalcTTL(TTL(3), TX, VX)
        Else
            CalcTTL(TTL(1), BX, BY)
            CalcTTL(TTL(2), SX, SY)
            CalcTTL(TTL(3), TX, TY)
            CalcTTL(TTL(4), UX, VX)
        End If
        '----------------------------------------------------------
        If (DEFINI.Mokuteki = 1) Or (DEFINI.Mokuteki = 11) Then
            ' Rows 0..MaxDataMemory and columns 0..12 are copied, so any row-1 contents of
            ' MoveMemory from before are replaced here.
            For BX = 0 To DEFINI.MaxDataMemory
                For SX = 0 To 12
                    MoveMemory(BX, SX) = DataMemory(BX, SX)
                Next
            Next
            ' The sort key column depends on the group count: 6, 8 or 10. For any other Gunsu,
            ' ViSrX keeps its default 0 and column 0 becomes the key.
            If DEFINI.Gunsu = 2 Then
                ViSrX = 6
            ElseIf DEFINI.Gunsu = 3 Then
                ViSrX = 8
            ElseIf DEFINI.Gunsu = 4 Then
                ViSrX = 10
            End If
            ' Selection sort on rows 1..MaxDataMemory in ascending order of the key column; row 0
            ' is never moved. For example, keys 5, 2, 9 in rows 1 to 3: the first pass finds row 2
            ' and swaps it with row 1, giving 2, 5, 9.
            For SX = 1 To DEFINI.MaxDataMemory - 1
                TX = SX
                For UX = SX + 1 To DEFINI.MaxDataMemory
                    ' The strict less-than keeps the first of equal keys as the minimum, so rows
                    ' with ties are not swapped with each other.
                    If MoveMemory(UX, ViSrX) < MoveMemory(TX, ViSrX) Then
                        TX = UX
                    End If
                Next UX
                ' Whole rows of 13 columns are exchanged, so every field stays with its key. When
                ' TX equals SX the exchange changes nothing.
                For BX = 0 To 12
                    AcumBX = MoveMemory(TX, BX)
                    MoveMemory(TX, BX) = MoveMemory(SX, BX)
                    MoveMemory(SX, BX) = AcumBX
                Next BX
            Next SX
        End If
        ' The table is shown after the sort, and Hyouji is then kept above other windows.
        Call MemoryOut()
        Hyouji.TopMost = True
    End Sub
    '================================================================================
    'MoveMemory,DataMemory  初期化
    '================================================================================
    Private Sub MemoShokika_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MemoShokika.Click
        '----------------------------------------------------------
        Dim AX, BX As Short
        '----------------------------------------------------------
        For AX = 1 To DEFINI.LimDataMemory
            ' Rows 1..LimDataMemory are cleared, not just the rows in use. Row 0 is cleared
            ' separately below; column 0 of every row is left as it was.
            For BX = 1 To 12
                DataMemory(AX, BX) = 0
            Next
        Next
        ' With MaxDataMemory at 0, the display loops above see only row 0 until new data is
        ' stored.
        DEFINI.MaxDataMemory = 0
        For BX = 1 To 12
            DataMemory(0, BX) = 0
        Next
        '====================================================================================
        FcsNbr.Text = ""
        BariNbr.Text = ""
        If (DEFINI.Mokuteki = 3) And (DEFINI.KuridasiType = 0) Then
            ' In mode 3 with KuridasiType 0, the box is prefilled with the last surface, Msurf-1,
            ' right-aligned to 5 characters; for example, Msurf = 12 gives "   11".
            BariNbr.Text = RSet((DEFINI.Msurf - 1).ToString("0"), 5)
        End If
        CompeNbr.Text = ""
        ObjGiven.Text = ""
        BfGiven.Text = ""
        MoveStepNbr.Text = ""
        Ztarget.Text = ""
        Kekka.Image = Nothing
        UpdateTh.Visible = False
        '====================================================================================
        MemoryHozon.Focus()
        '====================================================================================
    End Sub
    '================================================================================
    'NbrCheckサブに引き継ぐ（Fcs,Cmp,Barの各番号の確認）
    '================================================================================
    Private Sub NbrCheck(ByRef Nflag As Object, ByRef ErFlag As Object)
        '----------------------------------------------------------
        Dim SMlength As Short
        '----------------------------------------------------------
        If Nflag = 1 Then
            ' The "@@@@@" format right-aligns the text in five places before Val reads its leading
            ' number; text with no leading digits gives 0.
            FcsNbr.Text = VB6.Format(FcsNbr.Text, "@@@@@")
            DEFINI.FcsNbrV = CShort(Val(FcsNbr.Text))
            SMlength = DEFINI.FcsNbrV
        ElseIf Nflag = 2 Then
            BariNbr.Text = VB6.Format(BariNbr.Text, "@@@@@")
            DEFINI.BariNbrV = CShort(Val(BariNbr.Text))
            SMlength = DEFINI.BariNbrV
        ElseIf Nflag = 3 Then
            CompeNbr.Text = VB6.Format(CompeNbr.Text, "@@@@@")
            DEFINI.CompeNbrV = CShort(Val(CompeNbr.Text))
            SMlength = DEFINI.CompeNbrV
        End If
        '---------------------------------------------------------------------
        ErFlag = 0
        ' Valid surface numbers are 1..Msurf-1. A zero from blank text, or an Nflag other than 1
        ' to 3 (which leaves SMlength at 0), also sets ErFlag. For example, with Msurf = 10, "12"
        ' fails and "9" passes.
        If ((SMlength < 1) Or (SMlength > DEFINI.Msurf - 1)) Then
            ErFlag = 1
            MsgBox("面番号が不適切です", , DEFINI.AppName)
            Exit Sub
        End If
    End Sub
    Private Sub MoveStepNbr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveStepNbr.Click
        MoveStepNbr.SelectAll()
    End Sub
    ''' <summary>
    ''' The value saved in Tag here is what Escape puts back in the KeyUp handler.
    ''' </summary>
    Private Sub MoveStepNbr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveStepNbr.Enter '今の値をTagに入れておく
        MoveStepNbr.Tag = MoveStepNbr.Text
        MoveStepNbr.SelectAll()
    End Sub
    Private Sub MoveStepNbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MoveStepNbr.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        '----------------------------------------------------------
        If (DEFINI.Mokuteki = 11) And (DEFINI.Gunsu = 4) Then
            ' Arrow-key navigation applies only in mode 11 with four groups; in that case the key
            ' is not marked handled.
            If KeyCode = System.Windows.Forms.Keys.Down Then '↓
                ExeCute.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then '↑
                BfGiven.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Right Then '→
                ExeCute.Focus()
            End If
            Exit Sub
        End If
        ' In every other mode the arrow and other KeyDown keys are marked handled and do not move
        ' focus.
        eventArgs.Handled = True
    End Sub
    Private Sub MoveStepNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MoveStepNbr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim HBS As String = (Chr(KeyAscii))
        ' Enter or Tab ends editing by right-aligning the text in five places, as Leave does.
        If HBS = Chr(&HD) Or HBS = Chr(&H9) Then
            DEFINI.TempText = ""
            KeyAscii = 0
            MoveStepNbr.Text = VB6.Format(MoveStepNbr.Text, "@@@@@")
        Else
            ' Every other key goes to InpInt with a limit of 4, and KeyAscii is set to 0. As a
            ' result, the text box never inserts the typed character itself; any change comes from
            ' InpInt.
            Call InpInt(MoveStepNbr, 4, HBS) '整数入力1～9999
            KeyAscii = 0
        End If
        ' KeyAscii is always 0 here, so the key is always marked handled and the text is
        ' reselected.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            MoveStepNbr.SelectAll()
        End If
    End Sub
    Private Sub MoveStepNbr_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MoveStepNbr.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Escape restores the text saved on Enter, undoing edits made since focus arrived.
            MoveStepNbr.Text = CStr(MoveStepNbr.Tag)
            MoveStepNbr.SelectAll()
        End If
    End Sub
    Private Sub MoveStepNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveStepNbr.Leave
        DEFINI.TempText = ""
        ' The same right-alignment runs on leaving, so the text is formatted however focus
        ' departs.
        MoveStepNbr.Text = VB6.Format(MoveStepNbr.Text, "@@@@@")
    End Sub
    Private Sub ObjGiven_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjGiven.Click
        ObjGiven.SelectAll()
    End Sub
    Private Sub ObjGiven_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ObjGiven.Enter '今の値をTagに入れておく
        ObjGiven.Tag = ObjGiven.Text
        ObjGiven.SelectAll()
    End Sub
    Private Sub ObjGiven_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ObjGiven.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        '----------------------------------------------------------
        If (DEFINI.Mokuteki = 1) And (DEFINI.Gunsu = 4) Then
            ' In mode 1 with four groups, Down goes to BfGiven only while it is visible and
            ' otherwise skips to Ztarget.
            If KeyCode = System.Windows.Forms.Keys.Down Then '↓
                If BfGiven.Visible Then
                    BfGiven.Focus()
                    Exit Sub
                End If
                Ztarget.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then '↑
                CompeNbr.Focus()
            End If
            '-------------------------------------------------------------
        ElseIf DEFINI.Mokuteki = 2 Then
            ' In mode 2, both Down and Right lead to ExeCute.
            If KeyCode = System.Windows.Forms.Keys.Down Then '↓
                ExeCute.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then '↑
                CompeNbr.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Right Then '→
                ExeCute.Focus()
            End If
        ElseIf (DEFINI.Mokuteki = 11) And (DEFINI.Gunsu = 4) Then
            ' In mode 11 with four groups, Down always goes to BfGiven, with no visibility check.
            If KeyCode = System.Windows.Forms.Keys.Down Then '↓
                BfGiven.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then '↑
                CompeNbr.Focus()
            End If
            '-------------------------------------------------------------
        Else
            ' Keys are marked handled only in the modes without navigation.
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub ObjGiven_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ObjGiven.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim HBS As String = (Chr(KeyAscii))
        ' Only Enter commits the value here; Tab goes to InpFloat like any other key.
        If HBS = Chr(&HD) Then '! ENTER
            DEFINI.TempText = ""
            DEFINI.ObjGivenV = Val(ObjGiven.Text)
            If (DEFINI.ObjGivenV = 0) Then
                ' Zero is shown fixed as "0.000000". Magnitudes of 100000 or more, or of 0.00001
                ' or less, use exponent form, so 123456 becomes "1.234560E+05" while 0.5 stays
                ' "0.500000". The result is then right-aligned in 16 places.
                ObjGiven.Text = VB6.Format(DEFINI.ObjGivenV, "0.000000")
            ElseIf (Math.Abs(DEFINI.ObjGivenV) >= 100000 Or Math.Abs(DEFINI.ObjGivenV) <= 0.00001) Then
                ObjGiven.Text = VB6.Format(DEFINI.ObjGivenV, "0.000000E+00")
            Else
                ObjGiven.Text = VB6.Format(DEFINI.ObjGivenV, "0.000000")
            End If
            ObjGiven.Text = VB6.Format(ObjGiven.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            ' Editing keys are handled by InpFloat with a width of 16, matching the 16-place
            ' alignment used on commit.
            Call InpFloat(ObjGiven, 16, HBS, 1)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ObjGiven.SelectAll()
        End If
    End Sub
    Private Sub ObjGiven_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ObjGiven.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ObjGiven.Text = CStr(ObjGiven.Tag)
            ObjGiven.SelectAll()
        End If
    End Sub
    Private Sub ObjGiven_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ObjGiven.Leave
        DEFINI.TempText = ""
        ' Leaving applies the same parse and formatting as Enter, so ObjGivenV always matches the
        ' text once focus leaves.
        DEFINI.ObjGivenV = Val(ObjGiven.Text)
        If (DEFINI.ObjGivenV = 0) Then
            ObjGiven.Text = VB6.Format(DEFINI.ObjGivenV, "0.000000")
        ElseIf (Math.Abs(DEFINI.ObjGivenV) >= 100000 Or Math.Abs(DEFINI.ObjGivenV) <= 0.00001) Then
            ObjGiven.Text = VB6.Format(DEFINI.ObjGivenV, "0.000000E+00")
        Else
            ObjGiven.Text = VB6.Format(DEFINI.ObjGivenV, "0.000000")
        End If
        ObjGiven.Text = VB6.Format(ObjGiven.Text, "@@@@@@@@@@@@@@@@")
    End Sub
    '================================================================================
    'Tansaku 終了
    '================================================================================
    Private Sub TansakuCancell_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TansakuCancell.Click
        ' The stored-record count is reset before the related forms LensMoveG and Hyouji are
        ' closed along with this form.
        DEFINI.MaxDataMemory = 0
        LensMoveG.Close()
        Hyouji.Close()
        Me.Close()
    End Sub
End Class
