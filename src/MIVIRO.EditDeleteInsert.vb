' Deletes a block of surfaces selected in the Lens grid, opens the AspFunc formula editor in one
' of two modes, and prepares a surface insertion. Delete and insert read the selected row range
' from the grid and reject ranges outside the editable surfaces. Delete also refuses ranges that
' other data depends on: the stop, pickups, solves, optimization variables and merit operands. An
' accepted delete runs through DEFINI.InsDel, and the handler then rebuilds the grid cursor, the
' per-cell context menus and the highlight. Insert only stores the range and a flag in shared
' state and shows the DataInsDel form, and most messages switch between English for "ENG" and
' Japanese otherwise.
Option Explicit On

Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Partial Friend Class MIVIRO
  Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs a chain of guard checks, and each failure shows a message, refocuses the grid and
    ''' leaves the handler. Only after all of them pass, and only when LensOrAsp is 1, does it ask
    ''' for confirmation and delete. The context-menu pass near the end runs whether or not anything
    ''' was deleted.
    ''' </summary>
    Private Sub EditDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EditDel.Click

        ' Row indices and loop counters are Short, so every grid index passes through CShort. j
        ' doubles as a 0/1 "found" flag in each dependency scan.
        Dim i, j, k, iStart, iLast, itmp, iRow, iCol, ierr As Short
        Dim Vstr As String

        If ComAnalysis.Language = "ENG" Then
            ' Deleting is refused when no lens data is open, or when it is open and TempText still
            ' holds an unconfirmed cell entry, since deleting would act on data with a pending
            ' edit.
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", , DEFINI.AppName) : Exit Sub
            ElseIf DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                Vstr = "Before leaving spreadsheet cell, "
                Vstr = Vstr & Chr(13) & Chr(10) & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Vstr, CInt(vbCritical), DEFINI.AppName) : Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", , DEFINI.AppName) : Exit Sub
            ElseIf DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                Vstr = "データセルに入力中です。"
                Vstr = Vstr & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Vstr, CInt(vbCritical), DEFINI.AppName) : Exit Sub
            End If
        End If

        ' GetFirstRow and GetLastRow return -1 when nothing is selected, which lands in the iStart
        ' <= 0 rejection below.
        iStart = CShort(Lens.Rows.GetFirstRow(DataGridViewElementStates.Selected))
        iLast = CShort(Lens.Rows.GetLastRow(DataGridViewElementStates.Selected))
        ' Orders the pair so that iStart <= iLast, which every range test that follows relies on.
        If iLast < iStart Then
            itmp = iStart : iStart = iLast : iLast = itmp
        End If

        ' Accepts rows 1 through Msurf + 1 only. Row 0 and an empty selection are both rejected
        ' here.
        If (iStart <= 0) Or (DEFINI.Msurf + 1 < iLast) Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("No selected surface, or Invalid selected surfaces.", , DEFINI.AppName)
            Else
                MsgBox("選択行が指定されていないか、適切ではありません。", , DEFINI.AppName)
            End If
            Lens.Focus() : Exit Sub
        End If

        If (DEFINI.LensOrAsp = 1) And (iStart < 1) Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("'Delete' of object surface is not permitted.", , DEFINI.AppName)
            Else
                MsgBox("第0面を削除することはできません。", , DEFINI.AppName)
            End If
            Lens.Focus() : Exit Sub
        End If
        ' The image surface is Msurf, so any block that reaches it is refused. For example, with
        ' Msurf = 8, deleting 6..8 stops here.
        If (DEFINI.LensOrAsp = 1) And (DEFINI.Msurf <= iLast) Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("'Delete' of image surface is not permitted.", , DEFINI.AppName)
            Else
                MsgBox("像面を削除することはできません。", , DEFINI.AppName)
            End If
            Lens.Focus() : Exit Sub
        End If

        ' Refuses when ASTOP lies within iStart..iLast inclusive.
        If (DEFINI.LensOrAsp = 1) And ((iStart <= ComAnalysis.ASTOP) And (ComAnalysis.ASTOP <= iLast)) Then
            If ComAnalysis.Language = "ENG" Then
                Vstr = "Deleted surfaces include 'STOP' surface."
                Vstr = Vstr & Chr(13) & Chr(10) & "Move STOP surface before 'Delete'."
                Vstr = Vstr & Chr(13) & Chr(10) & "STOP surface number defined in the window "
                Vstr = Vstr & Chr(13) & Chr(10) & "opened by main menu [Edit][Paraxial Setup]."
            Else
                Vstr = "削除される面に絞り面が含まれています。"
                Vstr = Vstr & Chr(13) & Chr(10) & "絞り面を移動してください。"
                Vstr = Vstr & Chr(13) & Chr(10) & "絞り面番号はメインメニューの[編集][近軸条件の設定]を"
                Vstr = Vstr & Chr(13) & Chr(10) & "選ぶと開かれるウィンドウで変更できます。"
            End If
            MsgBox(Vstr, , DEFINI.AppName)
            Lens.Focus() : Exit Sub
        End If
        If (DEFINI.LensOrAsp = 1) Then
            'Check if iStart - iLast surfaces include pickup-referres surface or not
            j = 0
            ' Scans all three pickup-reference slots of every surface 1..Msurf. If any slot points
            ' into the doomed range, the pickup would lose its source, so the delete is blocked.
            For i = 1 To DEFINI.Msurf
                For k = 1 To 3
                    If (iStart <= ComAnalysis.PickRefSurf(i, k)) And (ComAnalysis.PickRefSurf(i, k) <= iLast) Then j = 1
                Next k
                If j = 1 Then Exit For
            Next i
            If (j) Then
                If ComAnalysis.Language = "ENG" Then
                    Vstr = "Deleted surfaces include 'Pickup' referred surface."
                    Vstr = Vstr & Chr(13) & Chr(10) & "[Delete] request is canceled."
                Else
                    Vstr = "削除される面にピックアップ参照面が含まれています。"
                    Vstr = Vstr & Chr(13) & Chr(10) & "[削除]リクエストは取消されます。"
                End If
                MsgBox(Vstr, , DEFINI.AppName)
                Lens.Focus() : Exit Sub
            End If

            'Check if deleted surfaces include pickup or not
            j = 0
            ' The reverse case: a deleted surface that itself carries a pickup, meaning any of its
            ' three PickCoef slots is nonzero.
            For i = iStart To iLast
                For k = 1 To 3
                    If (ComAnalysis.PickCoef(i, k) <> 0) Then j = 1
                Next k
                If (j) Then Exit For
            Next i
            If (j) Then
                If ComAnalysis.Language = "ENG" Then
                    Vstr = "Deleted surfaces include 'Pickup' surface."
                    Vstr = Vstr & Chr(13) & Chr(10) & "[Delete] request is canceled."
                Else
                    Vstr = "削除される面がピックアップ指定面を含んでいます。"
                    Vstr = Vstr & Chr(13) & Chr(10) & "[削除]リクエストは取消されます。"
                End If
                MsgBox(Vstr, , DEFINI.AppName)
                Lens.Focus() : Exit Sub
            End If

            'Check if deleted surfaces include solve surface or not
            j = 0
            For i = iStart To iLast
                ' A surface counts as a solve surface when either its curvature or its thickness
                ' solve code is nonzero.
                If ComAnalysis.iSolvCv(i) <> 0.0 Or ComAnalysis.iSolvTh(i) <> 0.0 Then j = 1
                If j Then Exit For
            Next i
            If j <> 0 Then
                If ComAnalysis.Language = "ENG" Then
                    Vstr = "Deleted surfaces include 'Solve' surface."
                    Vstr = Vstr & Chr(13) & Chr(10) & "[Delete] request is canceled."
                Else
                    Vstr = "削除される面がソルブ指定面を含んでいます。"
                    Vstr = Vstr & Chr(13) & Chr(10) & "[削除]リクエストは取消されます。"
                End If
                MsgBox(Vstr, , DEFINI.AppName)
                Lens.Focus() : Exit Sub
            End If

            'Check if deleted surfaces include variable-surface in optimization or not
            If OptimizeCom.Nvariab > 0 Then
                j = 0
                ' Blocks the delete when any optimization variable jVariab(i) names a surface
                ' inside the range.
                For i = 1 To OptimizeCom.Nvariab
                    If iStart <= OptimizeCom.jVariab(i) And OptimizeCom.jVariab(i) <= iLast Then j = 1
                    If j Then Exit For
                Next i
                If (j) Then
                    If ComAnalysis.Language = "ENG" Then
                        Vstr = "Deleted surfaces include 'Variable' surface."
                        Vstr = Vstr & Chr(13) & Chr(10) & "[Delete] request is canceled."
                    Else
                        Vstr = "削除されるに変数指定面が含まれています。"
                        Vstr = Vstr & Chr(13) & Chr(10) & "[削除]リクエストは取消されます。"
                    End If
                    MsgBox(Vstr, , DEFINI.AppName)
                    Lens.Focus() : Exit Sub
                End If
            End If

            'Check if deleted surfaces are referred to in merit function or not
            If OptimizeCom.Noperand > 0 Then
                j = 0
                For i = 1 To OptimizeCom.Noperand
                    ' Only these six operand types carry a surface range. The type strings are
                    ' compared with their trailing space, so they must match that exact padded
                    ' form.
                    If (OptimizeCom.OpeType(i) = "SYSLEN " Or OptimizeCom.OpeType(i) = "RAYLEN " Or _
                        OptimizeCom.OpeType(i) = "RAYCOY " Or OptimizeCom.OpeType(i) = "RAYCOX " Or _
                        OptimizeCom.OpeType(i) = "RAYANY " Or OptimizeCom.OpeType(i) = "RAYANX ") Then
                        ' The delete is blocked when either end of the block falls inside an
                        ' operand's surface range jsOpe..jeOpe, or the block encloses that range.
                        ' Example: an operand over 3..6
                        ' blocks deleting 5..8, because 5 lies in 3..6.
                        If (OptimizeCom.jsOpe(i) <= iStart And iStart <= OptimizeCom.jeOpe(i)) Or _
                           (OptimizeCom.jsOpe(i) <= iLast And iLast <= OptimizeCom.jeOpe(i)) Or _
                           (iStart <= OptimizeCom.jsOpe(i) And OptimizeCom.jeOpe(i) <= iLast) Then j = 1
                    End If
                    If j Then Exit For
                Next i
                If (j) Then
                    If ComAnalysis.Language = "ENG" Then
                        Vstr = "Deleted surfaces include 'Element' surface referred by merit function of optimization."
                        Vstr = Vstr & Chr(13) & Chr(10) & "[Delete] request is canceled."
                    Else
                        Vstr = "切取られる面に評価関数構成要素で参照される面が含まれています。"
                        Vstr = Vstr & Chr(13) & Chr(10) & "[削除]リクエストは取消されます。"
                    End If
                    MsgBox(Vstr, , DEFINI.AppName)
                    Lens.Focus() : Exit Sub
                End If
            End If

        End If

        If (DEFINI.LensOrAsp = 1) Then

            ' Publishes the request in DEFINI before confirming. InsDelNbrV receives the last
            ' surface of the block, not a count.
            DEFINI.DataInsDelFlag = -1 'Delete'
            DEFINI.InsDelStartV = iStart
            DEFINI.InsDelNbrV = iLast
            Dim tmpMsg As Object
            If ComAnalysis.Language = "ENG" Then
                Vstr = "Delete From Surf." & CStr(DEFINI.InsDelStartV) & " To Surf." & CStr(DEFINI.InsDelNbrV) & ""
                tmpMsg = MsgBox(Vstr, MsgBoxStyle.YesNo, "Delete selected surfs")
            Else
                Vstr = CStr(DEFINI.InsDelStartV) & "行目から" & CStr(DEFINI.InsDelNbrV) & "行目を削除します"
                tmpMsg = MsgBox(Vstr, MsgBoxStyle.YesNo, "選択行の削除")
            End If
            ' The grid is hidden while InsDel rewrites the data and shown again afterwards. A
            ' nonzero ierr restores it and leaves the handler without moving the cursor. Answering
            ' No skips InsDel but still runs the cursor and menu steps below.
            If (tmpMsg = MsgBoxResult.Yes) Then
                Lens.Visible = False
                DEFINI.InsDel(-1, ierr)
                If ierr <> 0 Then Lens.Visible = True : Lens.Focus() : Exit Sub 'Error in data insert or delete
            End If
            Lens.Visible = True : Lens.Focus()

            ' Clamps the new cursor row into 1..RowCount-2. For example, with 10 rows and a
            ' deletion starting at 9, the cursor lands on row 8. Column 0 is always chosen.
            If DEFINI.InsDelStartV < 1 Then
                iRow = 1
            ElseIf DEFINI.InsDelStartV > (Lens.RowCount - 2) Then
                iRow = CShort(Lens.RowCount - 2)
            Else
                iRow = DEFINI.InsDelStartV
            End If
            iCol = 0 : Lens.CurrentCell = Lens.Item(iCol, iRow)
        End If


        ' Row count changes after a delete, so context menus are reassigned cell by cell. The two
        ' columns near the right end shift with Nwave; for example, Nwave = 3 gives columns 11 and
        ' 10. Row 1 gets the solve variants in columns 1 and 3. Rows 2..Msurf-1 get the plain
        ' shape, thickness and index menus. Cells that match no branch keep whatever menu they
        ' already had.
        For j = 1 To Lens.RowCount - 1
            For i = 1 To Lens.ColumnCount - 1
                If (i = 5 + DEFINI.Nwave + 3) And (1 <= j And j < DEFINI.Msurf) Then
                    Lens.Item(i, j).ContextMenuStrip = MnuSP
                ElseIf (i = 5 + DEFINI.Nwave + 2) And (1 <= j And j < DEFINI.Msurf) Then
                    Lens.Item(i, j).ContextMenuStrip = MnuCA
                ElseIf (i = 1) And (j = 1) Then
                    Lens.Item(i, j).ContextMenuStrip = MnuShapeSolve
                ElseIf (i = 1) And (2 <= j And j <= DEFINI.Msurf - 1) Then
                    Lens.Item(i, j).ContextMenuStrip = MnuShape
                ElseIf (i = 3) And (j = 1) Then
                    Lens.Item(i, j).ContextMenuStrip = MnuThicSolve
                ElseIf (i = 3) And (2 <= j And j <= DEFINI.Msurf - 1) Then
                    Lens.Item(i, j).ContextMenuStrip = MnuThick
                ElseIf (i = 5) And (2 <= j And j <= DEFINI.Msurf - 1) Then
                    Lens.Item(i, j).ContextMenuStrip = MnuIndex
                End If
            Next i
        Next j

        Dim mx1, my1 As Short : mx1 = 0 : my1 = 0
        ' ConfirmE is called with both arguments zeroed. A nonzero mx1 afterwards ends the handler
        ' before the cursor position is stored and highlighted.
        Call DEFINI.ConfirmE(my1, mx1)
        If mx1 <> 0 Then Exit Sub
        ' Records the cursor in LDrow and LDcol and paints that cell in white on midnight blue,
        ' then clears the row selection so that the painted cell is the only marker.
        ComAnalysis.LDrow = iRow : ComAnalysis.LDcol = iCol
        Lens.CurrentCell = Lens.Item(iCol, iRow)
        Lens.CurrentCell.Style.BackColor = Color.MidnightBlue
        Lens.CurrentCell.Style.ForeColor = Color.White
        Lens.ClearSelection()
        Lens.Focus()
        ' Warns, without undoing anything, when the absolute value of Rn(Msurf-1, 1) is not
        ' exactly 1.0.
        If Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1.0 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Exclamation, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Exclamation, DEFINI.AppName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when called by name. It first calls
    ''' Check2DriveSerial, either DEFINI's own or the CheckDrive.Common one fed with the stored user
    ''' fields, depending on DLLflag.
    ''' </summary>
    Private Sub EditFunc1_Click()

        Dim rt As Short
        If ComAnalysis.DLLflag = 0 Then
            rt = DEFINI.Check2DriveSerial()
        Else
            Dim vbcomn As New CheckDrive.Common()
            rt = vbcomn.Check2DriveSerial(ComAnalysis.RelStageFlag, ComAnalysis.Language, _
                                     DEFINI.UserInfo1, DEFINI.UserInfo2, DEFINI.UserInfo3, _
                                     DEFINI.TermDates1, DEFINI.TermDates2, DEFINI.UserRandom, _
                                     DEFINI.HostEther, DEFINI.IssueDateV, DEFINI.TermLimitV, DEFINI.BaseDateV)
        End If
        ' A result below 2 ends the whole application through End, not just this handler. 9999
        ' only cancels opening the editor.
        If rt < 2 Then End
        'Modified to prohibit use of 2D-lens library in DEMO mode 2008.Jan.26
        If rt = 9999 Then Exit Sub

        ' The function editor and the data editor are exclusive, so this refuses while EditOpen is
        ' 1. The message is in Japanese only.
        If DEFINI.EditOpen = 1 Then
            MsgBox("関数エディタを開くためにはデータエディタを閉じてください。", CInt(vbCritical), DEFINI.AppName)
            Exit Sub
        End If

        ' Closes both fit windows before the editor reopens so that they do not stay open
        ' alongside it.
        AspFit.Close() : AspFit2.Close()

        ' AspD3func = 1 selects the single-variable formula mode. EditFunc2 sets 2.
        DEFINI.AspSplineMode = 0 : DEFINI.AspD3func = 1
        AspFunc.Text = "関数式の定義・編集"
        ' Controls.Item returns a plain Control, so CObj late binding is what allows
        ' SelectionStart to be set. A value of 999 places the caret at the end of the just-emptied
        ' text.
        CObj(AspFunc.Controls.Item("FuncName")).Text = ""
        CObj(AspFunc.Controls.Item("FuncName")).SelectionStart = 999
        CObj(AspFunc.Controls.Item("VarName")).Text = ""
        ' Only one variable name is used in this mode, so the second name box is hidden.
        CObj(AspFunc.Controls.Item("VarName2")).Visible = False
        CObj(AspFunc.Controls.Item("VarName")).SelectionStart = 999
        CObj(AspFunc.Controls.Item("FuncDef")).Text = ""
        CObj(AspFunc.Controls.Item("FuncDef")).SelectionStart = 999
        CObj(AspFunc.Controls.Item("Label3")).Text = "F()="
        ' Shows the template sag: a conic with curvature CV and conic constant CC, plus x^4
        ' through x^10 terms.
        CObj(AspFunc.Controls.Item("Label11")).Text = "CV*x^2  / (1 + Sqr(1 - CV^2 * (CC+1) *x^2)) + AD *x^4 + AE *x^ 6 + AF * x^8 + AG * x^10"
        AspFunc.Show()

    End Sub

    ''' <summary>
    ''' Same gate and reset sequence as EditFunc1, but selects mode 2 and clears VarName2 instead of
    ''' hiding it.
    ''' </summary>
    Private Sub EditFunc2_Click()

        Dim rt As Short
        If ComAnalysis.DLLflag = 0 Then
            rt = DEFINI.Check2DriveSerial()
        Else
            Dim vbcomn As New CheckDrive.Common()
            rt = vbcomn.Check2DriveSerial(ComAnalysis.RelStageFlag, ComAnalysis.Language, _
                                     DEFINI.UserInfo1, DEFINI.UserInfo2, DEFINI.UserInfo3, _
                                     DEFINI.TermDates1, DEFINI.TermDates2, DEFINI.UserRandom, _
                                     DEFINI.HostEther, DEFINI.IssueDateV, DEFINI.TermLimitV, DEFINI.BaseDateV)
        End If
        If rt < 2 Then End
        'Modified to prohibit use of 2D-lens library in DEMO mode 2008.Jan.26
        If rt = 9999 Then Exit Sub

        If DEFINI.EditOpen = 1 Then
            MsgBox("関数エディタを開くためにはデータエディタを閉じてください。", CInt(vbCritical), DEFINI.AppName)
            Exit Sub
        End If

        AspFit.Close() : AspFit2.Close()

        DEFINI.AspSplineMode = 0 : DEFINI.AspD3func = 2
        AspFunc.Text = "関数式の定義・編集"
        CObj(AspFunc.Controls.Item("FuncName")).Text = ""
        CObj(AspFunc.Controls.Item("FuncName")).SelectionStart = 999
        CObj(AspFunc.Controls.Item("VarName")).Text = ""
        CObj(AspFunc.Controls.Item("VarName2")).Text = ""
        CObj(AspFunc.Controls.Item("VarName")).SelectionStart = 999
        CObj(AspFunc.Controls.Item("FuncDef")).Text = ""
        CObj(AspFunc.Controls.Item("FuncDef")).SelectionStart = 999
        CObj(AspFunc.Controls.Item("Label3")).Text = "F()="
        ' The template has separate curvatures and conic constants for x and y, plus four terms in
        ' weighted x^2, y^2 combinations raised to powers 2 through 5.
        CObj(AspFunc.Controls.Item("Label11")).Text = "(CV1*x^2+CV2*y^2)  / (1 + Sqr(1 - CV1^2 * (CC1+1) *x^2-CV2^2*(CC2+1)*y^2)) + as0*((1-as1)*x^2+(1+as1)*y^2)^2 + as2*((1-as3)*x^2+(1+as3)*y^2)^3+ as4*((1-as5)*x^2+(1+as5)*y^2)^4 + as6*((1-as7)*x^2+(1+as7)*y^2)^5"
        AspFunc.Show()

    End Sub

    ''' <summary>
    ''' Applies the same selection validation as delete, but does not check EditOpen or pending cell
    ''' text. It only hands the range to DataInsDel through ComAnalysis.EditSelStart and EditSelEnd
    ''' and sets DataInsDelFlag to 1.
    ''' </summary>
    Private Sub EditIns_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EditIns.Click

        Dim iStart, iLast, iTemp As Short
        Dim MsgBuf As String

        iStart = CShort(Lens.Rows.GetFirstRow(DataGridViewElementStates.Selected))
        iLast = CShort(Lens.Rows.GetLastRow(DataGridViewElementStates.Selected))
        If iLast < iStart Then iTemp = iStart : iStart = iLast : iLast = iTemp
        ' Same accepted row range as delete, 1..Msurf+1, and here the messages are shown as
        ' critical.
        If (iStart <= 0) Or (DEFINI.Msurf + 1 < iLast) Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("No selected surface, or Invalid selected surfaces.", CInt(vbCritical), DEFINI.AppName)
            Else
                MsgBox("選択行が指定されていないか、適切ではありません。", CInt(vbCritical), DEFINI.AppName)
            End If
            Lens.Focus() : Exit Sub
        End If

        If (DEFINI.LensOrAsp = 1) And (iStart < 1) Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("'Insert' before object surface is not permitted.", CInt(vbCritical), DEFINI.AppName)
            Else
                MsgBox("第0面より前に面を挿入することはできません。", CInt(vbCritical), DEFINI.AppName)
            End If
            Lens.Focus() : Exit Sub
        ElseIf (DEFINI.LensOrAsp = 1) And (ComAnalysis.iSolvCv(iStart) <> 0) Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("'Insert' before CV-solve surface is not permitted.", CInt(vbCritical), DEFINI.AppName)
            Else
                MsgBox("曲率ソルブ面の直前に面を挿入することはできません。", CInt(vbCritical), DEFINI.AppName)
            End If
            Lens.Focus() : Exit Sub
        End If

        ComAnalysis.EditSelStart = iStart : ComAnalysis.EditSelEnd = iLast
        DEFINI.DataInsDelFlag = 1 'Insert'
        DataInsDel.Show()

    End Sub

End Class
