' Steps the gap after the first lens group of a four-group zoom from its current value Th(FcsNbrV)
' to the typed end value ObjGivenV, and builds a step table from the results. Calc4GLensMove first
' validates the group-boundary surface numbers, the target focal length and the step count. For
' each step it calls ZoomPosTan4M and hands each solved step to MoveMemoryHozon, which appends it
' to DataMemory. If any step cannot be solved, it restores Th and the lens editor from a snapshot
' taken at step 0. Afterwards UpdTh writes ThTemp into Th and the lens editor grid, and the event
' handlers keep the input boxes selected, restorable with Escape, and moving focus by Mokuteki and
' Gunsu.
Imports CheckDrive
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class Tansaku
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
#End Region

    'データ処理メソッド

    Private Sub MoveMemoryHozon()
        ' Appends row 0 of DataMemory to the table. MaxDataMemory is raised before the copy, so
        ' from 3 the row lands in slot 4. Only columns 1 to 12 are copied; column 0 is not.
        Dim i As Short
        If MaxDataMemory < MaxMoveStepNbr Then
            MaxDataMemory = MaxDataMemory + 1
            For i = 1 To 12
                DataMemory(MaxDataMemory, i) = DataMemory(0, i) ' データ記録用クラス配列へのコピー
            Next i
        Else
            ' When full, nothing is stored and MaxDataMemory is unchanged, but the focus moves
            ' below still run.
            MsgBox("データ格納領域が一杯ですよ", , AppName)
        End If
        ' Focus goes to the next input for the current Mokuteki; with Gunsu 4 ObjGiven is
        ' preferred, and Ztarget is used only if ObjGiven is hidden.
        If Mokuteki = 1 Then
            If Gunsu = 3 Then
                BfGiven.Focus()
            ElseIf Gunsu = 4 Then
                If ObjGiven.Visible = True Then
                    ObjGiven.Focus()
                ElseIf Ztarget.Visible = True Then
                    Ztarget.Focus()
                End If
            Else
                If Ztarget.Visible = True Then
                    Ztarget.Focus()
                End If
            End If
        End If
        If Mokuteki = 2 Then
            BariNbr.Focus()
        End If
        If Mokuteki = 3 Then
            Ztarget.Focus()
        End If
        If Mokuteki = 4 Then
            BariNbr.Focus()
        End If
        If Mokuteki = 11 Then
            ObjGiven.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Builds the zoom table for the 4-group case, and the validation chain stops at the first
    ''' failing check. The boundaries must satisfy 1 ≤ FcsNbrV &lt; BariNbrV &lt; CompeNbrV ≤
    ''' Msurf-2, so at least one surface follows the third group. The medium after each boundary
    ''' surface must have index 1.
    ''' </summary>
    Private Sub Calc4GLensMove()
        Dim ErrorText As String
        Dim FcsLensTh, BariLensTh, MoveStep, Zstart, BfMove As Double
        Dim Start_CellTh0, Start_CellTh1, Start_CellTh2, Start_CellTh3 As Double
        Dim Start_CellBack, RearFcs As Double
        Dim BariPosZone As Short
        Dim GapText As String = ""
        ' g draws on Kekka and is cleared on each step; the Finally block disposes g, f and b on
        ' every exit, including the Exit Sub paths inside the Try.
        Dim g As Graphics = Kekka.CreateGraphics
        Dim f As Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim b As New SolidBrush(Color.Black)
        Dim k, i As Short
        Dim fs As New SizeF

        Try

        If FcsNbrV < 1 Or FcsNbrV >= BariNbrV Then
            If ComAnalysis.Language = "ENG" Then
                ErrorText = "Surface Number is invalid"
                ErrorText &= "(Last Surf Nbr of 1st group should be smaller than Last Surf Nbr of 2nd group)"
                MsgBox(ErrorText, 48, "4-group zoom lens")
            Else
                ErrorText = "面番号が不適切です"
                ErrorText &= "（第2群最終面は第1群最終面より後になければならない）"
                MsgBox(ErrorText, 48, "4-group zoom lens")
            End If
            FcsNbr.Focus()
        ElseIf BariNbrV >= CompeNbrV Then
            If ComAnalysis.Language = "ENG" Then
                ErrorText = "Surface Number is invalid"
                ErrorText &= "(Last Surf Nbr of 2nd group should be smaller than Last Surf Nbr of 3rd group)"
                MsgBox(ErrorText, 48, "4-group zoom lens")
            Else
                ErrorText = "面番号が不適切です"
                ErrorText &= "（第3群最終面は第2群最終面より後になければならない）"
                MsgBox(ErrorText, 48, "4群ズームポジション探索")
                ' The current G1-G2 gap is shown only when FcsNbrV is a valid surface index;
                ' otherwise GapText stays empty.
                If 0 < FcsNbrV And FcsNbrV < Msurf Then
                    GapText = VB6.Format(Th(FcsNbrV), "#0.00000")
                End If
                ObjLabel.Text = "第1-2群間現在値 " & GapText & "～"
            End If
            BariNbr.Focus()
        ElseIf CompeNbrV > (Msurf - 2) Then
            If ComAnalysis.Language = "ENG" Then
                ErrorText = "Surface Number is invalid"
                ErrorText &= "(4th-group is None)"
                MsgBox(ErrorText, 48, "4-group zoom lens")
            Else
                ErrorText = "面番号が不適切です"
                ErrorText &= "(第3群の後にレンズがありません)"
                MsgBox(ErrorText, 48, "4群ズームポジション探索")
            End If
            CompeNbr.Focus()
        ElseIf Rn(FcsNbrV, 1) <> 1 Then
            If ComAnalysis.Language = "ENG" Then
                ErrorText = "Surface Number is invalid" & vbCrLf
                ErrorText &= "(Refractive index of the Last Surface is not 1.0)"
                MsgBox(ErrorText, 48, "4-group zoom lens")
            Else
                ErrorText = "面番号が不適切です" & vbCrLf
                ErrorText &= "（群間の屈折率が1でない）"
                MsgBox(ErrorText, 48, "4群ズームポジション探索")
            End If
            FcsNbr.Focus()
        ElseIf Rn(BariNbrV, 1) <> 1 Then
            If ComAnalysis.Language = "ENG" Then
                ErrorText = "Surface Number is invalid" & vbCrLf
                ErrorText &= "(Refractive index of the Last surface is not 1.0)"
                MsgBox(ErrorText, 48, "4-group zoom lens")
            Else
                ErrorText = "面番号が不適切です" & vbCrLf
                ErrorText &= "（群間の屈折率が1でない）"
                MsgBox(ErrorText, 48, "4群ズームポジション探索")
            End If
            BariNbr.Focus()
        ElseIf Rn(CompeNbrV, 1) <> 1 Then
            If ComAnalysis.Language = "ENG" Then
                ErrorText = "Surface Number is invalid" & vbCrLf
                ErrorText &= "(Refractive index of the Last surface is not 1.0)"
                MsgBox(ErrorText, 48, "4-group zoom lens")
            Else
                ErrorText = "面番号が不適切です" & vbCrLf
                ErrorText &= "（群間の屈折率が1でない）"
                MsgBox(ErrorText, 48, "4群ズームポジション探索")
            End If
            CompeNbr.Focus()
        ElseIf Ztarget.Visible = True And ZtargetV = 0 Then
            If ComAnalysis.Language = "ENG" Then
                ErrorText = "Target EFL is invalid" & vbCrLf
                ErrorText &= "(It shoud not be zero.)"
                MsgBox(ErrorText, 48, "4-group zoom lens")
            Else
                ErrorText = "目標焦点距離が不適切です" & vbCrLf
                ErrorText &= "（ゼロ値が指定されている）"
                MsgBox(ErrorText, 48, "4群ズームポジション探索")
            End If
            Ztarget.Focus()
        ElseIf Mokuteki = 11 And MoveStepNbrV <= 0 Then
            If ComAnalysis.Language = "ENG" Then
                ErrorText = "Number of steps is invalid" & vbCrLf
                ErrorText &= "（It should be positive value）"
                MsgBox(ErrorText, 48, "4-group zoom lens (Table Generation)")
            Else
                ErrorText = "ステップ数が不適切です" & vbCrLf
                ErrorText &= "（ゼロまたは負値が指定されている）"
                MsgBox(ErrorText, 48, "4群ズームポジション変化")
            End If
            MoveStepNbr.Focus()
        ElseIf Mokuteki = 11 And ((MaxDataMemory + MoveStepNbrV) > MaxMoveStepNbr Or (MaxDataMemory <= 1 And (MaxDataMemory + MoveStepNbrV) >= MaxMoveStepNbr)) Then
            If ComAnalysis.Language = "ENG" Then
                ErrorText = "Number of steps is invalid"
                ErrorText = ErrorText & vbCrLf & "(Total number of steps exceed the upper limit " & MaxMoveStepNbr - 1 & ")"
                MsgBox(ErrorText, 48, "4-group zoom lens (Table Generation)")
            Else
                ErrorText = "ステップ数が不適切です"
                ErrorText = ErrorText & vbCrLf & "（合計ステップ数が上限値" & MaxMoveStepNbr - 1 & "を超えます）"
                MsgBox(ErrorText, 48, "4群ズームポジション変化")
            End If
            MoveStepNbr.Focus()
        ElseIf TutorialFlag <> 0 And (MaxDataMemory + MoveStepNbrV) > (MaxMoveStepNbrLite - 1) Then
            ErrorText = "ステップ数が不適切です"
            ErrorText = ErrorText & vbCrLf & "（Lite版の合計ステップ数の上限" & MaxMoveStepNbrLite - 1 & "を超えます）"
            MsgBox(ErrorText, 48, "4群ズームポジション変化")
            MoveStepNbr.Focus()
        Else
            ' Zstart is read once before the loop, so any change ZoomPosTan4M makes to Th(FcsNbrV)
            ' does not shift later steps. Example: Th=10, ObjGivenV=20 and 5 steps give BfMove 2
            ' and gaps 10, 12, …, 20 over i = 0 to 5, six solves in all.
            Zstart = Th(FcsNbrV)
            BfMove = (ObjGivenV - Th(FcsNbrV)) / MoveStepNbrV
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            For i = 0 To MoveStepNbrV
                ' At step 0 the thicknesses at the three boundaries, surface 0, the last surface
                ' and the table length are snapshot, together with the matching lens editor cells,
                ' so a failure can undo everything.
                If i = 0 Then
                    Start_TempTh0 = Th(0)
                    Start_TempTh1 = Th(FcsNbrV)
                    Start_TempTh2 = Th(BariNbrV)
                    Start_TempTh3 = Th(CompeNbrV)
                    Start_tempback = Th(Msurf - 1)
                    Start_MaxDataMemory = MaxDataMemory
                    Start_CellTh0 = Val(MIVIRO.Lens(2, 0).Value)
                    Start_CellTh1 = Val(MIVIRO.Lens(2, FcsNbrV).Value)
                    Start_CellTh2 = Val(MIVIRO.Lens(2, BariNbrV).Value)
                    Start_CellTh3 = Val(MIVIRO.Lens(2, CompeNbrV).Value)
                    Start_CellBack = Val(MIVIRO.Lens(2, Msurf - 1).Value)
                End If
                g.Clear(Color.White)
                FcsLensTh = Zstart + i * BfMove
                ' Without the ObjGiven box visible the loop only clears the drawing surface and
                ' solves nothing.
                If ObjGiven.Visible Then
                    Call ZoomPosTan4M(FcsLensTh, BariPosZone)
                    ' A nonzero BariPosZone means ZoomPosTan4M found no position. The shown step
                    ' number is MaxDataMemory-1, the table length at the time of the failure.
                    If BariPosZone <> 0 Then
                        If ComAnalysis.Language = "ENG" Then
                            ErrorText = "Position Indeterminate !!!"
                            ErrorText = ErrorText & vbCrLf & "(Step# " & MaxDataMemory - 1 & ")"
                            ErrorText = ErrorText & vbCrLf & "Lens Editor is reurned to the starting step."
                        Else
                            ErrorText = "レンズポジションを決定できません"
                            ErrorText = ErrorText & vbCrLf & "（ステップ# " & MaxDataMemory - 1 & ")"
                            ErrorText = ErrorText & vbCrLf & "レンズエディタは、スタートステップに戻します。"
                        End If
                        MsgBox(ErrorText, 48, AppName)
                        ' Rows already appended stay in DataMemory, but MaxDataMemory is reset, so
                        ' they are treated as unused and will be overwritten.
                        MaxDataMemory = Start_MaxDataMemory
                        Th(0) = Start_TempTh0
                        Th(FcsNbrV) = Start_TempTh1
                        Th(BariNbrV) = Start_TempTh2
                        Th(CompeNbrV) = Start_TempTh3
                        Th(Msurf - 1) = Start_tempback
                        MIVIRO.Lens(2, 0).Value = CStr(Start_CellTh0)
                        MIVIRO.Lens(2, FcsNbrV).Value = CStr(Start_CellTh1)
                        MIVIRO.Lens(2, BariNbrV).Value = CStr(Start_CellTh2)
                        MIVIRO.Lens(2, CompeNbrV).Value = CStr(Start_CellTh3)
                        MIVIRO.Lens(2, Msurf - 1).Value = CStr(Start_CellBack)
                        GapText = VB6.Format(Th(FcsNbrV), "#0.00000")
                        g.Clear(Color.White)
                        TempText = ""
                        If ComAnalysis.Language = "ENG" Then
                            ObjLabel.Text = "G1-G2 space     " & GapText & "～"
                        Else
                            ObjLabel.Text = "第1-2群間現在値 " & GapText & "～"
                        End If
                        ObjGiven.Text = ""
                        ObjGiven.Focus()
                        UpdateTh.Visible = False
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    Else
                        ' Step 0 is not stored when the table already holds more than one row;
                        ' otherwise every solved step, step 0 included, goes through
                        ' MoveMemoryHozon, which copies whatever row 0 holds at that moment.
                        If i = 0 And MaxDataMemory > 1 Then
                        Else
                            Call MoveMemoryHozon()
                        End If
                    End If
                End If ' ループ終わり
            Next i
            Cursor.Current = System.Windows.Forms.Cursors.Default
            ' DataMemory is backed up to DataMemoryZ before UpdTh and copied back afterwards, but
            ' only if MoveAutoFlag is still 114.
            MoveAutoFlag = 114 ' 114テーブル作成自動更新解除フラグ
            For k = 0 To MaxDataMemory
                For i = 0 To 12
                    DataMemoryZ(k, i) = DataMemory(k, i)
                Next i
            Next k
            ' The lens editor ends up with ThTemp, which the message below describes as the last
            ' step of the table.
            Call UpdTh() ' レンズエディタ更新
            UpdateTh.Visible = False
            If ComAnalysis.Language = "ENG" Then
                ErrorText = "Note: Lens Editor was updated by the last step data of the table."
            Else
                ErrorText = "注意：レンズエディタは、変化表の最終データで更新しました。"
            End If
            MsgBox(ErrorText, 48, AppName)
            If MoveAutoFlag = 114 Then ' 114テーブル作成自動更新解除フラグ
                For k = 0 To MaxDataMemory
                    For i = 0 To 12
                        DataMemory(k, i) = DataMemoryZ(k, i)
                    Next i
                Next k
            End If
            ' After a table build the three surface-number boxes are disabled, so the group split
            ' cannot change while rows built with it remain. ObjGiven is cleared for the next end
            ' value.
            If Mokuteki = 11 And Gunsu = 4 Then
                If 0 < FcsNbrV And FcsNbrV < Msurf Then
                    GapText = VB6.Format(Th(FcsNbrV), "#0.00000")
                End If
                FcsNbr.Enabled = False
                BariNbr.Enabled = False
                CompeNbr.Enabled = False
                TempText = ""
                If ComAnalysis.Language = "ENG" Then
                    ObjLabel.Text = "G1-G2 space     " & GapText & "～"
                Else
                    ObjLabel.Text = "第1-2群間現在値 " & GapText & "～"
                End If
                ObjGiven.Text = ""
                ObjGiven.Focus()
                MemoryHyouji.Visible = True
                Exit Sub
            End If
        End If

        Finally
            g.Dispose()
            f.Dispose()
            b.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Copies ThTemp into Th for surfaces 0 to Msurf-1 and writes each value into column 2 of the
    ''' lens editor. Each value is fixed-point with 6 decimals, right-aligned in 16 characters.
    ''' Nonzero magnitudes below 0.00001 or from 9999999.99999 up switch to scientific notation, so
    ''' 0.000002 becomes "2.000000E-06", while 12.5 stays "12.500000" and 0 stays fixed.
    ''' </summary>
    Private Sub UpdTh()
        Dim j As Short
        Dim w1, wJ As Double
        Dim Format1, wJCheck As String
        Dim Idx, NmbrCnt As Short

        For j = 0 To Msurf - 1
            Th(j) = ThTemp(j)
            wJ = Th(j)
            wJCheck = VB6.Format(wJ, "########0.000000")
            If System.Math.Abs(wJ) = 0 Then
            ElseIf System.Math.Abs(wJ) >= 9999999.99999 Or System.Math.Abs(wJ) < 0.00001 Then
                wJCheck = VB6.Format(wJ, "0.000000E+00")
            Else
            End If
            Format1 = VB6.Format(wJCheck, "@@@@@@@@@@@@@@@@")
            MIVIRO.Lens(2, j).Value = Format1
        Next j
        'レンズエディタの境界値を変更してから空間主点位置（-Th(Msurf)-NBTH(Msurf)）を表示するための行
        NmbrCnt = 0
        Idx = 0
        ' A nonzero NmbrCnt from ConfirmE ends the method, so the last surface is not rewritten
        ' and Hyouji stays open.
        Call ConfirmE(Idx, NmbrCnt)
        If NmbrCnt <> 0 Then Exit Sub 'レンズエディタ境界値をチェックする
        ' The last surface is formatted and written a second time, now after the boundary check
        ' has passed.
        wJ = Th(Msurf - 1)
        wJCheck = VB6.Format(wJ, "########0.000000")
        If System.Math.Abs(wJ) = 0 Then
        ElseIf System.Math.Abs(wJ) >= 9999999.99999 Or System.Math.Abs(wJ) < 0.00001 Then
            wJCheck = VB6.Format(wJ, "0.000000E+00")
        Else
        End If
        Format1 = VB6.Format(wJCheck, "@@@@@@@@@@@@@@@@")
        MIVIRO.Lens(2, Msurf - 1).Value = Format1
        Hyouji.Close()
    End Sub

    'イベントプロシージャー
    Private Sub BariNbr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BariNbr.Click
        ' Selecting all on click lets a typed number replace the old one.
        BariNbr.SelectAll()
    End Sub

    Private Sub BariNbr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BariNbr.Enter

        ' Tag keeps the text on entry so Escape in KeyUp can restore it.
        BariNbr.Tag = BariNbr.Text

        BariNbr.SelectAll()
    End Sub

    Private Sub BariNbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BariNbr.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' With Mokuteki 1 and Gunsu 2 only Down is handled. Any Mokuteki/Gunsu pair not listed
        ' marks the key handled and moves nothing.
        If Mokuteki = 1 And Gunsu = 2 Then
            ' Down and Up move focus between fields depending on Mokuteki and Gunsu.
            If KeyCode = System.Windows.Forms.Keys.Down Then
                Ztarget.Focus()
            End If
        ElseIf Mokuteki = 1 And Gunsu = 3 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                BfGiven.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
                FcsNbr.Focus()
            End If
        ElseIf Mokuteki = 1 And Gunsu = 4 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                CompeNbr.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
                FcsNbr.Focus()
            End If
        ElseIf Mokuteki = 11 And Gunsu = 4 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                CompeNbr.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
                FcsNbr.Focus()
            End If
        ElseIf Mokuteki = 2 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                CompeNbr.Focus()
            End If
        ElseIf Mokuteki = 3 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                Ztarget.Focus()
            End If
        ElseIf Mokuteki = 4 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                CompeNbr.Focus()
            End If
        Else
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub BariNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BariNbr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Key As String = Chr(KeyAscii)
        Dim bs As String = Chr(8)
        Dim cr As String = Chr(13)
        Dim ht As String = Chr(9)
        Dim ValueInt As Short
        ValueInt = Val(BariNbr.Text)
        ' Enter or Tab right-aligns the text to five characters. Every other key is passed to
        ' InpInt and its default insertion is suppressed, so any change to the text comes from
        ' InpInt.
        If Key = cr Or Key = ht Then
            TempText = ""
            KeyAscii = 0
            BariNbr.Text = VB6.Format(BariNbr.Text, "@@@@@")
        Else
            Call InpInt(BariNbr, 4, Key)
            KeyAscii = 0
        End If

        ' KeyAscii is always 0 here, so every key press is marked handled and the box is
        ' reselected.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            BariNbr.SelectAll()
        End If
    End Sub

    Private Sub BariNbr_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BariNbr.KeyUp

        If e.KeyCode = System.Windows.Forms.Keys.Escape Then

            ' Restores the value saved on Enter, undoing edits made since the box got focus.
            BariNbr.Text = BariNbr.Tag

            BariNbr.SelectAll()
        End If
    End Sub

    Private Sub BariNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BariNbr.Leave

        Dim ValueInt As Short
        ValueInt = Val(BariNbr.Text)

        ' フォーカスを喪失するときの処理を記述
        TempText = ""
        ' Right-aligns the text to five characters on leaving, the same as Enter or Tab does in
        ' KeyPress.
        BariNbr.Text = VB6.Format(BariNbr.Text, "@@@@@")
    End Sub

	Private Sub BfGiven_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BfGiven.Click
		BfGiven.SelectAll()
	End Sub

	Private Sub BfGiven_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BfGiven.Enter
		' Same Enter/Escape pattern as BariNbr: the entry text is kept in Tag.
		BfGiven.Tag = BfGiven.Text
		BfGiven.SelectAll()
	End Sub

	Private Sub BfGiven_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BfGiven.KeyDown

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' With Gunsu 2 and 4 the target boxes may be hidden, so focus moves only to a visible box.
        ' With Gunsu 4, Up falls back to CompeNbr when ObjGiven is hidden.
        If Mokuteki = 1 And Gunsu = 2 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                If Ztarget.Visible = True Then Ztarget.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
                If ObjGiven.Visible = True Then ObjGiven.Focus()
            End If
        ElseIf Mokuteki = 1 And Gunsu = 3 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                Ztarget.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
                BariNbr.Focus()
            End If
        ElseIf Mokuteki = 1 And Gunsu = 4 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                If Ztarget.Visible = True Then Ztarget.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
                If ObjGiven.Visible = True Then
                    ObjGiven.Focus()
                Else
                    CompeNbr.Focus()
                End If
            End If
        ElseIf Mokuteki = 2 Then
            ' For Mokuteki 2 and 3 the key passes through unhandled, unlike the final Else, which
            ' swallows it.
            Exit Sub
        ElseIf Mokuteki = 3 Then
            Exit Sub
        ElseIf Mokuteki = 11 And Gunsu = 4 Then
            ' In table mode Down leads to the step-count box and Up returns to the end-value box.
            If KeyCode = System.Windows.Forms.Keys.Down Then
                MoveStepNbr.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
                ObjGiven.Focus()
            End If
        Else
            eventArgs.Handled = True
        End If
    End Sub

End Class
