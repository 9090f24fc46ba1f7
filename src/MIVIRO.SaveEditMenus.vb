' Handles the main form's save, edit, near-distance and optimization menu commands for the lens
' spreadsheet. Every handler first refuses to act while EditOpen is 0, meaning no lens data is
' open. All but the edit wrappers also stop while TempText holds an unconfirmed cell entry. After
' these checks each handler hands the real work to routines elsewhere in the form (WriteLensFile,
' the Edit*_Click handlers, KinkyoriHoseiU, OperandOut, VariabOut). The save handler also runs the
' license check before writing, and the two optimization handlers disable the main form and open a
' dialog with the OptimHyouji window placed beside it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the open lens over its current file. The order matters: first the edit-state checks,
    ''' then the license check (which can end the program), then ConfirmE, then the visibility and
    ''' file-name checks, and only then WriteLensFile.
    ''' </summary>
    Sub Menu_Wsave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Menu_Wsave.Click
        Dim Index As Short = Menu_Wsave.GetIndex(eventSender)
        Dim NoIssueFlag As Object
        Dim row, col As Short
        Dim StrTEMP2 As String

        ' A nonempty TempText with EditOpen = 1 means a cell entry has been neither confirmed with
        ' Enter nor cancelled with Esc, so the handler stops before anything is written.
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                StrTEMP2 = "Before leaving spreadsheet cell, "
                StrTEMP2 = StrTEMP2 & vbCrLf & _
                        "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(StrTEMP2, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                StrTEMP2 = "データセルに入力中です。"
                StrTEMP2 = StrTEMP2 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(StrTEMP2, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If

        ' DLLflag selects where the license check runs. A value of 0 uses the form's own
        ' Check2DriveSerial; any other value uses the CheckDrive.Common class, which is passed the
        ' user, term and date fields.
        If DLLflag = 0 Then
            NoIssueFlag = Check2DriveSerial()
        Else
            Dim CheckDrv As New CheckDrive.Common
            NoIssueFlag = CheckDrv.Check2DriveSerial(RelStageFlag, Language, UserInfo1, UserInfo2, UserInfo3, _
                  TermDates1, TermDates2, UserRandom, HostEther, IssueDateV, TermLimitV, BaseDateV)

        End If
        ' A result below 2 ends the whole application at once through End, with no message and no
        ' save.
        If NoIssueFlag < 2 Then
            End
        Else
            ' When RelStageFlag equals 777888, both date checks are skipped. Otherwise TermLimitV
            ' and IssueDateV are read as OLE Automation dates and compared with today's date;
            ' DateValue(Now) drops the time of day. The program ends if today is after the limit
            ' or before the issue date. Example: if the limit converts to the day before today,
            ' the first branch shows its message and ends.
            If RelStageFlag = 777888 Then
            ElseIf Date.FromOADate(TermLimitV) < DateValue(Now) Then
                If Language = "ENG" Then
                    MsgBox("Out of licensed term." & vbCrLf & "Program terminates.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("ライセンスの有効期限が切れています。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
                End If
                End
            ElseIf DateValue(Now) < Date.FromOADate(IssueDateV) Then
                If Language = "ENG" Then
                    MsgBox("Out of licensed term." & vbCrLf & "Program terminates.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("ライセンスの有効期間外です。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
                End If
                End
            End If
        End If

        ' Only LensOrAsp = 1 leads to a save.
        If LensOrAsp = 1 Then

            ' row and col start at 0, so a nonzero row after ConfirmE is the signal to abandon the
            ' save.
            row = 0
            col = 0
            ConfirmE(col, row)
            If row <> 0 Then Exit Sub
            FileIO = -11
            If Lens.Visible = False Then
                If Language = "ENG" Then
                    MsgBox("No lens", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("表示データがありません。", MsgBoxStyle.OkOnly, AppName)
                End If
                Exit Sub
            End If

            ' An empty CurDataFile means the lens has never been saved, so there is no path to
            ' overwrite and the user is sent to Save Lens As.
            If CurDataFile = "" Then
                If Language = "ENG" Then
                    MsgBox("Current lens newly created." & Chr(10) & "Select 'Save Lens As ...' instead of 'Save Lens ...'", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("新規作成のデータです。上書き保存はできません。" & Chr(10) & "名前を付けて保存を選んで下さい。", MsgBoxStyle.OkOnly, AppName)
                End If
                Exit Sub
            End If

            If EditOpen = 1 And TempText <> "" Then
                If Language = "ENG" Then
                    MsgBox("Current lens newly created." & Chr(10) & "Select 'Save Lens As ...' instead of 'Save Lens ...'", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("データセルに入力中です。入力完了するかEscキーで取り消してください。", MsgBoxStyle.Critical, AppName)
                End If
                Exit Sub
            End If
            ' Disabling the grid during WriteLensFile keeps it from taking input while the file is
            ' written. Afterwards the cell at LDcol, LDrow is selected and focused again.
            Lens.Enabled = False
            WriteLensFile()
            Lens.Enabled = True

            Lens.CurrentCell = Lens.Item(LDcol, LDrow)
            Lens.Focus()

        ElseIf LensOrAsp = 2 Then
        End If
    End Sub

    ''' <summary>
    ''' Each Edit menu item forwards to the matching Edit*_Click handler, passing that control as
    ''' sender, but only once lens data is open. With EditOpen = 0 it shows the error and does
    ''' nothing.
    ''' </summary>
    Sub MenuEditCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuEditCopy.Click
        If EditOpen = 0 Then
            If Language = "ENG" Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
            End If
        Else
            EditCopy_Click(EditCopy, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as copy, forwarding to EditCut_Click.
    ''' </summary>
    Sub MenuEditCut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuEditCut.Click
        If EditOpen = 0 Then
            If Language = "ENG" Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
            End If
        Else
            EditCut_Click(EditCut, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, forwarding to EditDel_Click.
    ''' </summary>
    Sub MenuEditDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuEditDel.Click
        If EditOpen = 0 Then
            If Language = "ENG" Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
            End If
        Else
            EditDel_Click(EditDel, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, forwarding to EditIns_Click.
    ''' </summary>
    Sub MenuEditIns_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuEditIns.Click
        If EditOpen = 0 Then
            If Language = "ENG" Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
            End If
        Else
            EditIns_Click(EditIns, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, forwarding to EditPaste_Click.
    ''' </summary>
    Sub MenuEditPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuEditPaste.Click
        If EditOpen = 0 Then
            If Language = "ENG" Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
            End If
        Else
            EditPaste_Click(EditPaste, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Runs KinkyoriHoseiU with KuridasiType = 1 only after four checks on the lens pass: an
    ''' infinite object distance, no reflective surface, no curvature solve, and air in image space.
    ''' Each failed check shows a message and returns before KinkyoriHoseiU runs.
    ''' </summary>
    Sub MenuMaeKuri_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuMaeKuri.Click
        Dim i, ir As Short
        Dim StrTEMP2 As String

        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data Is Not open.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                StrTEMP2 = "Before leaving spreadsheet cell, "
                StrTEMP2 = StrTEMP2 & vbCrLf & _
                        "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(StrTEMP2, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                StrTEMP2 = "データセルに入力中です。"
                StrTEMP2 = StrTEMP2 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(StrTEMP2, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If

        ' The object distance Th(0) must be at least FinInf in magnitude; a shorter distance is
        ' rejected.
        If Math.Abs(Th(0)) < FinInf Then
            If Language = "ENG" Then
                MsgBox("This Function Is applied To the lens With infinite (>=" & FinInfStr & ") Object distance.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("この機能は物体距離が無限遠（≧ " & FinInfStr & "）の系に対して適用されます。", MsgBoxStyle.Critical, AppName)
            End If
            Exit Sub
        End If
        ' CheckReflect is asked about surfaces 1 through Msurf - 1, and any nonzero return means a
        ' reflective surface is present.
        If CheckReflect(1, Msurf - 1) <> 0 Then
            If Language = "ENG" Then
                MsgBox("This Function Is Not applied To the lens including the reflective surface.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("反射面を含む系には適用できません", MsgBoxStyle.Critical, AppName)
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        ' i works as a found flag, and the loop stops at the first surface with a nonzero iSolvCv.
        ' For example, with Msurf = 5 it scans surfaces 1 to 4; if surface 3 is a solve, it sets i
        ' = 1 and exits without looking at surface 4.
        i = 0
        For ir = 1 To Msurf - 1
            If iSolvCv(ir) <> 0 Then
                i = 1
                Exit For
            End If
        Next ir
        If i <> 0 Then
            If Language = "ENG" Then
                StrTEMP2 = "This Function Is Not applied To the lens including the Curvature Solve surface. "
                StrTEMP2 = StrTEMP2 & vbCrLf & _
                  "Remove the solve specification."
            Else
                StrTEMP2 = "曲率半径の角度ソルブ指定面を含む系には適用できません。"
                StrTEMP2 = StrTEMP2 & vbCrLf & _
                    "ソルブ指定は解除してください。"
            End If
            MsgBox(StrTEMP2, MsgBoxStyle.Critical, AppName)
            Exit Sub
        End If
        ' Rn(Msurf - 1, 1) is compared with 1 by absolute value, so -1 also passes. On failure,
        ' LDrow and LDcol are moved to column 4 of the second-to-last grid row, and that cell is
        ' selected to point the user at it.
        If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then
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
        ' The wait cursor covers only the KinkyoriHoseiU call and is reset as soon as that call
        ' returns.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor 'カーソルを砂時計に変更
        KuridasiType = 1
        Call KinkyoriHoseiU()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default 'カーソルを元に戻す
        Exit Sub


    End Sub

    ''' <summary>
    ''' Opens the Operands dialog with OptimHyouji beside it, titled as the merit function list. The
    ''' Graphics object from OptimHyouji is created before the Try, so the Finally disposes it on
    ''' every exit, including the early Exit Sub returns.
    ''' </summary>
    Sub MenuOperands_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuOperands.Click
        Dim i, j As Short
        Dim StrTEMP2 As String
        Dim Org1 As System.Drawing.Graphics
        Org1 = OptimHyouji.CreateGraphics
        Try

        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data Is Not open.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                StrTEMP2 = "Before leaving spreadsheet cell, "
                StrTEMP2 = StrTEMP2 & vbCrLf & _
                        "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(StrTEMP2, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                StrTEMP2 = "データセルに入力中です。"
                StrTEMP2 = StrTEMP2 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(StrTEMP2, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If

        ' Same air-in-image-space check as the near-distance command.
        If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then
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


        ' As in the save handler, a nonzero j after ConfirmE stops the command.
        j = 0
        i = 0
        ConfirmE(i, j)
        If j <> 0 Then Exit Sub
        ' Disabling the main form keeps its grid from being edited while the dialog is in use.
        Me.Enabled = False
        Operands.Top = 150
        Operands.Left = 50
        Operands.Width = 430
        Operands.Height = 520

        If Language = "ENG" Then
            ' With ray aiming on and |Th(0)| at least 10^8, the field label describes a fraction
            ' of the semi view angle. Otherwise it describes a fraction of the object height.
            If RayAiming = 1 And Math.Abs(Th(0)) >= 10 ^ 8 Then
                Operands.ObjLabel.Text = "Frac Field (Fraction of (Semi View Angle)"
            Else
                Operands.ObjLabel.Text = "Frac Field (Fraction of Object Height)"
            End If
        Else
            If RayAiming = 1 And Math.Abs(Th(0)) >= 10 ^ 8 Then
                Operands.ObjLabel.Text = "視野角比（視野指定の半画角定義を基準とした比率）"
            Else
                Operands.ObjLabel.Text = "物体高比（視野指定の物体高定義を基準とした比率）"
            End If
        End If

        ' Clearing CurrentCell leaves no grid cell selected while the dialog is open.
        Lens.CurrentCell = Nothing
        Operands.Show()

        Call CreateOptimObjTable()
        Call CreateOptimChiefTable()

        ' FinishStatus = -1 and IoptimState = 2 are shared form state; the Variables command sets
        ' IoptimState = 1 instead.
        FinishStatus = -1
        IoptimState = 2
        If Language = "ENG" Then
            OptimHyouji.Text = "Merit Function For Optimization"
        Else
            OptimHyouji.Text = "評価関数要素リスト"
        End If
        ' OptimHyouji is placed flush to the right of Operands. With Left 50 and Width 430 it
        ' starts at x = 480, with its top at 150.
        OptimHyouji.Top = Operands.Top
        OptimHyouji.Left = Operands.Left + Operands.Width
        OptimHyouji.Width = OptimHyoujiWidth
        OptimHyouji.Height = OptimHyoujiHeight
        OptimHyouji.Show() 'OptimHyouji Resize
        OptimHyouji.Show() 'OptimHyouji Resize Bug work around.


        ' The window is cleared to white before getFunct0 runs, hidden while OperandOut writes the
        ' list, and then shown again.
        Call Org1.Clear(System.Drawing.Color.White)
        Call getFunct0()
        OptimHyouji.Hide() 'OptimHyouji Resize
        Call OperandOut()
        OptimHyouji.Show() 'OptimHyouji Resize
        Operands.OpeNbrBox.Focus()
        ' When a lens drawing exists (LensDrawnFlag = 1), LensDrawG is enabled again. The main
        ' form becomes the owner of LensDrawG and both optimization windows, so they stay above it
        ' and minimize with it.
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = True
            LensDrawG.Owner = Me
            OptimHyouji.Owner = Me
            Operands.Owner = Me
        End If

        Finally
            Org1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the Variables dialog with OptimHyouji beside it listing the variables. The flow
    ''' matches the operands command, but without the image-space medium check or getFunct0.
    ''' </summary>
    Sub MenuVariables_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVariables.Click
        Dim i, j As Short
        Dim StrTEMP2 As String
        Dim Org1 As System.Drawing.Graphics

        Org1 = OptimHyouji.CreateGraphics
        Try
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data Is Not open.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                StrTEMP2 = "Before leaving spreadsheet cell, "
                StrTEMP2 = StrTEMP2 & vbCrLf & _
                        "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(StrTEMP2, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                StrTEMP2 = "データセルに入力中です。"
                StrTEMP2 = StrTEMP2 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(StrTEMP2, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If
        ' Same ConfirmE rule as the other commands: a nonzero j stops here.
        j = 0
        i = 0
        ConfirmE(i, j)
        If j <> 0 Then Exit Sub
        Me.Enabled = False
        Variables.Top = 150
        Variables.Left = 50
        Variables.Width = 500
        Variables.Height = 350
        Variables.Show()

        IoptimState = 1
        If Language = "ENG" Then
            OptimHyouji.Text = "Variables List"
        Else
            OptimHyouji.Text = "変数リスト"
        End If
        ' OptimHyouji starts at x = 50 + 500 = 550, and Test is the screen width minus that. Only
        ' when the screen is narrower than 550 pixels is the window pulled 300 to the left. For
        ' example, a width of 500 gives Test = -50 and Left = 250.
        OptimHyouji.Top = Variables.Top
        OptimHyouji.Left = Variables.Left + Variables.Width
        Dim Test As Double
        Test = Screen.PrimaryScreen.Bounds.Width - OptimHyouji.Left
        If Test < 0 Then
            OptimHyouji.Left = OptimHyouji.Left - 300
        End If
        OptimHyouji.Width = OptimHyoujiWidth
        OptimHyouji.Height = OptimHyoujiHeight
        OptimHyouji.Show()

        ' The window is cleared to white, hidden while VariabOut fills the list, and then shown
        ' again.
        Call Org1.Clear(System.Drawing.Color.White)
        OptimHyouji.Hide() 'OptimHyouji Resize
        Call VariabOut()
        OptimHyouji.Show() 'OptimHyouji Resize
        Variables.SurfNbrBox.Focus()
        ' As in the operands command, LensDrawG and both windows are given the main form as owner
        ' when a drawing exists.
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = True
            LensDrawG.Owner = Me
            OptimHyouji.Owner = Me
            Variables.Owner = Me
        End If

        Finally
            Org1.Dispose()
        End Try
    End Sub


End Class
