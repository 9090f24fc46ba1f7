' Copy and cut handlers for the lens data grid put a contiguous block of selected surface rows
' into the Edit* buffer arrays, which their messages say are kept for a later paste. Both first
' refuse when no lens data is open or a cell edit is pending. They then turn the grid selection
' into a surface range i1 to i2 and, when LensOrAsp is 1, reject ranges that reach the image
' surface or hold pickup, solve or optimization-variable settings. Copy only fills the buffers and
' sets DataInsDelFlag to 2. Cut also protects the stop surface, pickup references and
' merit-function operands, asks for confirmation, sets DataInsDelFlag to 3 and calls InsDel(-1,
' ...). It then rebuilds per-cell context menus, runs ConfirmE and restores the grid cursor.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.io
Partial Friend Class MIVIRO
	Inherits System.Windows.Forms.Form
	'Lens data spread menu

    Private Sub EditCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EditCopy.Click
        Dim k, iL, iY, iX, i1, i2, k0, k1, k2, kp As Short, SameB As Short
        Dim strrn As String

        ' The guards are the same in both languages; only the message text differs, so a change to
        ' one branch must be made in the other too.
        If Language = "ENG" Then

            ' EditOpen of 0 means there is no lens data to copy from, so the handler stops before
            ' touching the grid selection.
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
            ' A non-empty TempText while EditOpen is 1 marks a cell whose input is not yet
            ' committed, so the copy waits until the user confirms or cancels that input.
            If EditOpen = 1 And Not TempText = "" Then
                strrn = "Before leaving spreadsheet cell, "
                strrn = strrn & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(strrn, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else

            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                strrn = "データセルに入力中です。"
                strrn = strrn & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(strrn, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If

        ' DataGridView returns -1 from GetFirstRow and GetLastRow when no row is selected, and the
        ' check below catches that through i1 <= 0; otherwise the row index is used directly as
        ' the surface number.
        i1 = Lens.Rows.GetFirstRow(DataGridViewElementStates.Selected)
        i2 = Lens.Rows.GetLastRow(DataGridViewElementStates.Selected)
        ' The swap makes sure i1 <= i2, which every range loop and the NEditLines count below rely
        ' on.
        If i2 < i1 Then
            Dim iSwap As Integer = i1
            i1 = i2
            i2 = CShort(iSwap)
        End If
        ' Row 0 is rejected here, together with any selection that runs past Msurf + 1; the
        ' image-surface limit is tightened further down for LensOrAsp 1.
        If i1 <= 0 Or Msurf + 1 < i2 Then
            If Language = "ENG" Then
                MsgBox("No selected surface, or Invalid selected surfaces.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("選択行が指定されていないか、適切ではありません。", MsgBoxStyle.Critical, AppName)
            End If
            Lens.Focus()
            Exit Sub
        End If
        If LensOrAsp = 1 And i1 < 1 Then
            If Language = "ENG" Then
                MsgBox("Copy of object surface is not permitted.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("第0面を複写することはできません。", MsgBoxStyle.Critical, AppName)
            End If
            Lens.Focus()
            Exit Sub
        End If
        ' Surfaces from Msurf upward count as the image side, so a range for LensOrAsp 1 must end
        ' at Msurf - 1 or earlier.
        If LensOrAsp = 1 And i2 >= Msurf Then
            If Language = "ENG" Then
                MsgBox("Copy of image surface is not permitted.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("像面を複写することはできません。", MsgBoxStyle.Critical, AppName)
            End If
            Lens.Focus()
            Exit Sub
        End If

        '第i1面から第i1-i2面までが複写されるとした場合
        'ピックアップ設定面を含んでいるときは、MsgBoxを表示して複写処理を中断する。
        If LensOrAsp = 1 Then

            '-----------------------------------
            'Search for detecting Pickup setting
            '-----------------------------------
            SameB = 0
            ' A surface counts as a pickup surface when any of its three PickCoef slots is
            ' nonzero. Exit For only leaves the iY loop, so SameB is tested again to leave the iL
            ' loop as well.
            For iL = i1 To i2
                For iY = 1 To 3
                    If PickCoef(iL, iY) <> 0.0 Then
                        SameB = 1
                        Exit For
                    End If
                Next iY
                'Pickup指定面の検出
                If SameB <> 0 Then
                    Exit For
                End If
            Next iL

            If SameB <> 0 Then
                If Language = "ENG" Then
                    strrn = "Copied surfaces include 'Pickup' surface."
                    strrn = strrn & vbCrLf & "[Copy] request is canceled."
                Else
                    strrn = "複写される面がピックアップ指定面を含んでいます。"
                    strrn = strrn & vbCrLf & "[複写]リクエストは取消されます。"
                End If
                MsgBox(strrn, MsgBoxStyle.Critical, AppName)
                Lens.Focus()
                Exit Sub
            End If
            '----------------------------------
            'Search for detecting Solve setting
            '----------------------------------
            SameB = 0
            For iL = i1 To i2
                ' A surface is a solve surface when either its curvature solve flag or its
                ' thickness solve flag is nonzero.
                If iSolvCv(iL) <> 0 Or iSolvTh(iL) <> 0 Then
                    SameB = 1
                    Exit For
                End If
            Next iL
            If SameB <> 0 Then
                If Language = "ENG" Then
                    strrn = "Copied surfaces include 'Solve' surface."
                    strrn = strrn & vbCrLf & "[Copy] request is canceled."
                Else
                    strrn = "複写される面にソルブ指定面が含まれています。"
                    strrn = strrn & vbCrLf & "[複写]リクエストは取消されます。"
                End If
                MsgBox(strrn, MsgBoxStyle.Critical, AppName)
                Lens.Focus()
                Exit Sub
            End If
            '--------------------------------------
            'Search for detecting optimizing variable
            '--------------------------------------
            If Nvariab > 0 Then
                SameB = 0
                ' jVariab holds the surface number of each optimization variable. Any variable
                ' whose surface lies from i1 to i2 blocks the copy.
                For k = 1 To Nvariab
                    If i1 <= jVariab(k) And jVariab(k) <= i2 Then
                        SameB = 1
                        Exit For
                    End If
                Next k
                If SameB <> 0 Then
                    If Language = "ENG" Then
                        strrn = "Copied surfaces include 'Variable' surface."
                        strrn = strrn & vbCrLf & "[Copy] request is canceled."
                    Else
                        strrn = "複写される面に変数指定面が含まれています。"
                        strrn = strrn & vbCrLf & "[複写]リクエストは取消されます。"
                    End If
                    MsgBox(strrn, MsgBoxStyle.Critical, AppName)
                    Lens.Focus()
                    Exit Sub
                End If
            End If
        End If
        '-------------------------------------------
        'Copy lens data from spread-sheet memory
        '-------------------------------------------
        If LensOrAsp = 1 Then
            ' DataInsDelFlag 2 marks the buffer as a copy, while cut uses 3. InsDelNbrV holds the
            ' last surface number, not a count; the count is NEditLines.
            DataInsDelFlag = 2
            InsDelStartV = i1
            InsDelNbrV = i2
            NEditLines = InsDelNbrV - InsDelStartV + 1

            ' Buffer slot k1 starts at 1 and maps to surface InsDelStartV - 1 + k1. For example,
            ' surfaces 3 to 5 give NEditLines 3 and fill slots 1, 2 and 3 from surfaces 3, 4 and
            ' 5.
            For k1 = 1 To NEditLines
                k0 = InsDelStartV - 1 + k1
                EditRd(k1) = Rd(k0)
                EditCv(k1) = cv(k0)
                EditTh(k1) = Th(k0)
                EditGLname(k1) = GLname(k0)
                EditGTP(k1) = GTP(k0) : EditIREFL(k1) = IREFL(k0)
                ' Rn is copied for each of its six entries, 0 to 5, per surface.
                For kp = 0 To 5
                    EditRn(k1, kp) = Rn(k0, kp)
                Next kp
                EditClap(k1) = Clap(k0)
                EditCOBS(k1) = COBS(k0)
                EditIClap(k1) = IClap(k0)
                EditUclap(k1) = Uclap(k0)
                EditIobsV(k1) = IobsV(k0) : EditObsYV(k1) = ObsXV(k0)
                EditCAcom(k1) = CAcom(k0)
                EditSPCom(k1) = SPCom(k0) : EditIASPV(k1) = IASPV(k0)
                ' ASPV has five entries per surface, 0 to 4, and all of them go into the buffer.
                For kp = 0 To 4
                    EditASPV(k1, kp) = ASPV(k0, kp)
                Next kp
                EditConic(k1) = Conic(k0)
                EditITILT(k1) = ITILT(k0) '-----INSERT PART 1 OF 2 FOR TILT ------
                ' TILT has four entries per surface (0 to 3) and DEC has three (0 to 2). Both are
                ' copied so that the tilt and decenter data travel with the surface.
                For kp = 0 To 3
                    EditTILT(k1, kp) = TILT(k0, kp)
                Next kp
                For kp = 0 To 2
                    EditDEC(k1, kp) = DEC(k0, kp)
                Next kp
            Next k1

            ' The confirmation only reports the range that was buffered; grid and lens arrays stay
            ' unchanged by a copy.
            If Language = "ENG" Then
                strrn = "Copied From Surf." & CStr(i1) & " To Surf." & CStr(i2) & " for paste."
            Else
                strrn = "第" & CStr(i1) & "面から第" & CStr(i2) & "面のデータをコピー保存しました。"
            End If
            MsgBox(strrn, MsgBoxStyle.OKOnly, AppName)
            Lens.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Cut keeps the guards and checks from copy and adds others, because the surfaces are removed
    ''' and any reference to them elsewhere would lose its target.
    ''' </summary>
    Private Sub EditCut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EditCut.Click
        Dim k, iL, iY, iX, i1, i2, k0, k1, k2, SameB As Short
        Dim strrn As String
        ' The result is held as Object and compared with MsgBoxResult.Yes through late binding,
        ' which Option Strict Off permits.
        Dim MsgBoxResultV As Object
        Dim SO As Short
        Dim SE As Short
        Dim iSwap As Short
        ' The value checked after the InsDel call; a nonzero value ends the handler before the
        ' grid is refreshed.
        Dim FunctionReturnValue As Short
        Dim LDrow, LDcol As Short

        If Language = "ENG" Then

            If EditOpen = 0 Then
                ' Cut shows the OKOnly style here, where copy shows Critical for the same
                ' situation.
                MsgBox("Lens data is not opened.", MsgBoxStyle.OKOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                strrn = "Before leaving spreadsheet cell, "
                strrn = strrn & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(strrn, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else

            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.OKOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                strrn = "データセルに入力中です。"
                strrn = strrn & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(strrn, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If

        ' The same selection-to-range handling as in copy: -1 for no selection is rejected, and
        ' the swap keeps i1 <= i2.
        i1 = Lens.Rows.GetFirstRow(DataGridViewElementStates.Selected)
        i2 = Lens.Rows.GetLastRow(DataGridViewElementStates.Selected)
        If i2 < i1 Then
            iSwap = i1
            i1 = i2
            i2 = iSwap
        End If
        If i1 <= 0 Or Msurf + 1 < i2 Then

            If Language = "ENG" Then
                MsgBox("No selected surface, or Invalid selected surfaces.", MsgBoxStyle.OKOnly, AppName)
            Else
                MsgBox("選択行が指定されていないか、適切ではありません。", MsgBoxStyle.OKOnly, AppName)
            End If
            Lens.Focus()
            Exit Sub
        End If
        If LensOrAsp = 1 And i1 < 1 Then
            If Language = "ENG" Then
                MsgBox("Cut of object surface is not permitted.", MsgBoxStyle.OKOnly, AppName)
            Else
                MsgBox("第0面を切取ることはできません。", MsgBoxStyle.OKOnly, AppName)
            End If
            Lens.Focus()
            Exit Sub
        End If
        If LensOrAsp = 1 And i2 >= Msurf Then
            If Language = "ENG" Then
                MsgBox("Cut of image surface is not permitted.", MsgBoxStyle.OKOnly, AppName)
            Else
                MsgBox("像面を切取ることはできません。", MsgBoxStyle.OKOnly, AppName)
            End If
            Lens.Focus()
            Exit Sub
        End If
        ' ASTOP is the stop surface number. A range that holds it is refused, and the user is told
        ' to move the stop first through the paraxial setup window.
        If LensOrAsp = 1 And i1 <= ASTOP And ASTOP <= i2 Then
            If Language = "ENG" Then
                strrn = "'Cut' surfaces  include 'STOP' surface."
                strrn = strrn & vbCrLf & "Move STOP surface before 'Cut'."
                strrn = strrn & vbCrLf & "STOP surface number defined in the window "
                strrn = strrn & vbCrLf & "opened by main menu [Edit][Paraxial Setup]."
            Else
                strrn = "切取られる面に絞り面が含まれています。"
                strrn = strrn & vbCrLf & "絞り面を移動してください。"
                strrn = strrn & vbCrLf & "絞り面番号はメインメニューの[編集][近軸条件の設定]を"
                strrn = strrn & vbCrLf & "選ぶと開かれるウィンドウで変更できます。"
            End If
            MsgBox(strrn, MsgBoxStyle.OKOnly, AppName)
            Lens.Focus()
            Exit Sub
        End If
        '第i1面から第i1-i2面までが切取られるとした場合
        'ピックアップ設定面を含んでいるときは、MsgBoxを表示して切取り処理を中断する。
        If LensOrAsp = 1 Then

            '-----------------------------------
            'Search for detecting Pickup setting
            '-----------------------------------
            SameB = 0
            ' Every surface 1 to Msurf is scanned, not just the cut range, because here a
            ' rejection comes from any of the three PickRefSurf entries pointing into i1 to i2,
            ' wherever the pickup surface itself is.
            For iL = 1 To Msurf
                For iY = 1 To 3
                    If i1 <= PickRefSurf(iL, iY) And PickRefSurf(iL, iY) <= i2 Then
                        SameB = 1
                        Exit For
                    End If
                Next iY
                'Pickup指定面の検出
                If SameB = 1 Then
                    Exit For
                End If
            Next iL
            If SameB <> 0 Then
                If Language = "ENG" Then
                    strrn = "Cut surfaces include 'Pickup' referred surface."
                    strrn = strrn & vbCrLf & "[Cut] request is canceled."
                Else
                    strrn = "切取られる面にピックアップ参照面が含まれています。"
                    strrn = strrn & vbCrLf & "[切取り]リクエストは取消されます。"
                End If
                MsgBox(strrn, MsgBoxStyle.OKOnly, AppName)
                Lens.Focus()
                Exit Sub
            End If
            SameB = 0
            '-----------------------------------
            'Search for detecting Pickup setting
            '-----------------------------------
            For iL = i1 To i2
                For iY = 1 To 3
                    If PickCoef(iL, iY) <> 0.0 Then
                        SameB = 1
                        Exit For
                    End If
                Next iY
                'Pickup指定面の検出
                If SameB <> 0 Then
                    Exit For
                End If
            Next iL

            If SameB <> 0 Then
                If Language = "ENG" Then
                    strrn = "Cut surfaces include 'Pickup' surface."
                    strrn = strrn & vbCrLf & "[Cut] request is canceled."
                Else
                    strrn = "切取られる面がピックアップ指定面を含んでいます。"
                    strrn = strrn & vbCrLf & "[切取り]リクエストは取消されます。"
                End If
                MsgBox(strrn, MsgBoxStyle.OKOnly, AppName)
                Lens.Focus()
                Exit Sub
            End If

            '----------------------------------
            'Search for detecting Solve setting
            '----------------------------------
            SameB = 0
            ' Solve flags on the cut surfaces block the cut in the same way as in copy.
            For iL = i1 To i2
                If iSolvCv(iL) <> 0 Or iSolvTh(iL) <> 0 Then
                    SameB = 1
                    Exit For
                End If
            Next iL

            If SameB <> 0 Then
                If Language = "ENG" Then
                    strrn = "Cut surfaces include 'Solve' surface."
                    strrn = strrn & vbCrLf & "[Cut] request is canceled."
                Else
                    strrn = "切取られる面がソルブ指定面を含んでいます。"
                    strrn = strrn & vbCrLf & "[切取り]リクエストは取消されます。"
                End If
                MsgBox(strrn, MsgBoxStyle.OKOnly, AppName)
                Lens.Focus()
                Exit Sub
            End If
            '--------------------------------------
            'Search for detecting optimizing variable
            '--------------------------------------
            If Nvariab > 0 Then
                SameB = 0
                ' Any optimization variable whose surface number jVariab lies from i1 to i2 blocks
                ' the cut.
                For k = 1 To Nvariab
                    If i1 <= jVariab(k) And jVariab(k) <= i2 Then
                        SameB = 1
                        Exit For
                    End If
                Next k
                If SameB <> 0 Then
                    If Language = "ENG" Then
                        strrn = "Cut surfaces include 'Variable' surface."
                        strrn = strrn & vbCrLf & "[Cut] request is canceled."
                    Else
                        strrn = "切取られる面に変数指定面が含まれています。"
                        strrn = strrn & vbCrLf & "[切取り]リクエストは取消されます。"
                    End If
                    MsgBox(strrn, MsgBoxStyle.OKOnly, AppName)
                    Lens.Focus()
                    Exit Sub
                End If
            End If
            '-------------------------------------------
            'Search for detecting optimizing operand
            '-------------------------------------------
            If Noperand > 0 Then
                ' Only the six listed operand types, each compared with its trailing space, are
                ' checked against the cut range; operands of other types never block a cut.
                SameB = 0
                For k = 1 To Noperand
                    If (OpeType(k) = "SYSLEN ") Or (OpeType(k) = "RAYLEN ") Or (OpeType(k) = "RAYCOY ") Or (OpeType(k) = "RAYCOX ") Or (OpeType(k) = "RAYANY ") Or (OpeType(k) = "RAYANX ") Then
                        ' And binds tighter than Or here. The operand matches when its surface
                        ' span jsOpe to jeOpe contains either end of the cut range, or the cut range
                        ' encloses that span.
                        If jsOpe(k) <= i1 And i1 <= jeOpe(k) Or jsOpe(k) <= i2 And i2 <= jeOpe(k) Or i1 <= jsOpe(k) And jeOpe(k) <= i2 Then
                            ' For an operand span of 4 to 8, a cut of 2 to 3 passes, while a cut
                            ' of 2 to 4, 5 to 6 or 3 to 9 overlaps the span and is refused.
                            SameB = 1 : Exit For
                        End If
                    End If
                Next k

                If SameB <> 0 Then
                    If Language = "ENG" Then
                        strrn = "Cut surfaces include 'Element' surface referred by merit function of optimization."
                        strrn = strrn & vbCrLf & "[Cut] request is canceled."
                    Else
                        strrn = "切取られる面に評価関数構成要素で参照される面が含まれています。"
                        strrn = strrn & vbCrLf & "[切取り]リクエストは取消されます。"
                    End If
                    MsgBox(strrn, MsgBoxStyle.OKOnly, AppName)
                    Lens.Focus()
                    Exit Sub
                End If
            End If
        End If
        '-------------------------------------------
        'Cut lens data from spread-sheet memory
        '-------------------------------------------
        If LensOrAsp = 1 Then
            ' The flag and range are set before the user answers. A No answer skips buffering and
            ' deletion but still runs the cursor placement, menu rebuild and ConfirmE below.
            DataInsDelFlag = 3
            InsDelStartV = i1
            InsDelNbrV = i2


            If Language = "ENG" Then
                strrn = "Cut From Surf." & CStr(InsDelStartV) & " To Surf." & CStr(InsDelNbrV) & " for paste."
                MsgBoxResultV = MsgBox(strrn, MsgBoxStyle.YesNo, "Cut of selected surfaces")
            Else
                strrn = CStr(InsDelStartV) & "行目から" & CStr(InsDelNbrV) & "行目を切取り保存します"
                MsgBoxResultV = MsgBox(strrn, MsgBoxStyle.YesNo, "選択行の切取り")
            End If

            If MsgBoxResultV = MsgBoxResult.Yes Then
                'The data movement required.
                Lens.Visible = False 'Use spreadsheet display switch.

                ' Buffering happens before InsDel so that the surface data is saved while it is
                ' still at rows InsDelStartV to InsDelNbrV.
                NEditLines = InsDelNbrV - InsDelStartV + 1

                ' The slot mapping and the per-surface fields match the copy handler, so code that
                ' reads the buffer sees the same layout after a cut as after a copy.
                For k1 = 1 To NEditLines
                    k0 = InsDelStartV - 1 + k1
                    EditRd(k1) = Rd(k0) : EditCv(k1) = cv(k0) : EditTh(k1) = Th(k0) : EditGLname(k1) = GLname(k0)
                    EditGTP(k1) = GTP(k0) : EditIREFL(k1) = IREFL(k0)
                    For k2 = 0 To 5
                        EditRn(k1, k2) = Rn(k0, k2)
                    Next k2
                    EditClap(k1) = Clap(k0) : EditCOBS(k1) = COBS(k0) : EditIClap(k1) = IClap(k0) : EditUclap(k1) = Uclap(k0)
                    EditIobsV(k1) = IobsV(k0) : EditObsYV(k1) = ObsXV(k0)
                    EditCAcom(k1) = CAcom(k0) : EditSPCom(k1) = SPCom(k0) : EditIASPV(k1) = IASPV(k0)
                    For k2 = 0 To 4
                        EditASPV(k1, k2) = ASPV(k0, k2)
                    Next k2
                    EditConic(k1) = Conic(k0)
                    EditITILT(k1) = ITILT(k0) '-----INSERT PART 1 OF 2 FOR TILT ------
                    For k2 = 0 To 3
                        EditTILT(k1, k2) = TILT(k0, k2)
                    Next k2
                    For k2 = 0 To 2
                        EditDEC(k1, k2) = DEC(k0, k2)
                    Next k2
                Next k1

                'Delete the data block from the spreadsheet memory

                Call InsDel(-1, FunctionReturnValue)

                ' A nonzero return from InsDel ends the routine here, before the grid is
                ' refreshed; the grid is shown again first.
                If FunctionReturnValue <> 0 Then
                    Lens.Visible = True
                    Exit Sub
                End If
            End If

            ' The grid is shown again whether or not the deletion ran, and the cursor row is
            ' clamped to the data rows. For example, with RowCount 10 and InsDelStartV 9, LDrow
            ' becomes 8; with InsDelStartV 3 it stays 3.
            Lens.Visible = True
            Lens.Focus()
            If InsDelStartV < 1 Then
                LDrow = 1
            ElseIf InsDelStartV > Lens.RowCount - 2 Then
                LDrow = (Lens.RowCount - 2)
            Else
                LDrow = DEFINI.InsDelStartV
            End If
            ' The cursor always goes to column 0 of the chosen row.
            LDcol = 0
            Lens.CurrentCell = Lens(LDcol, LDrow)
        End If

        ' Context menus are assigned again for every cell from row 1 and column 1 onward, since
        ' the row count may have changed. Cells that match no case keep whatever menu they already
        ' had.
        For k1 = 1 To Lens.RowCount - 1
            For k2 = 1 To Lens.ColumnCount - 1
                ' The column positions shift with Nwave. For example, Nwave 3 puts the CA menu in
                ' column 10 and the SP menu in column 11, only for rows 1 to Msurf - 1.
                If k2 = 5 + Nwave + 3 And k1 >= 1 And k1 < Msurf Then
                    Lens(k2, k1).ContextMenuStrip = MnuSP
                ElseIf k2 = 5 + Nwave + 2 And k1 >= 1 And k1 < Msurf Then
                    Lens(k2, k1).ContextMenuStrip = MnuCA
                ElseIf k2 = 1 And k1 = 1 Then
                    Lens(k2, k1).ContextMenuStrip = MnuShapeSolve
                ElseIf k2 = 1 And k1 >= 2 And k1 <= Msurf - 1 Then
                    Lens(k2, k1).ContextMenuStrip = MnuShape
                ElseIf k2 = 3 And k1 = 1 Then
                    Lens(k2, k1).ContextMenuStrip = MnuThicSolve
                ElseIf k2 = 3 And k1 >= 2 And k1 <= Msurf - 1 Then
                    Lens(k2, k1).ContextMenuStrip = MnuThick
                ElseIf k2 = 5 And k1 >= 2 And k1 <= Msurf - 1 Then
                    Lens(k2, k1).ContextMenuStrip = MnuIndex
                End If
            Next k2
        Next k1

        ' SE and SO are cleared before ConfirmE. A nonzero SO after the call ends the handler
        ' before the cursor is stored and highlighted.
        SO = 0
        SE = 0
        Call ConfirmE(SE, SO)
        If SO <> 0 Then Exit Sub

        ' The cursor position is also stored on ComAnalysis so that it matches the grid's current
        ' cell.
        ComAnalysis.LDrow = LDrow
        ComAnalysis.LDcol = LDcol
        Lens.CurrentCell = Lens(LDcol, LDrow)
        ' The current cell is painted white on midnight blue to mark the cursor after the cut.
        Lens.CurrentCell.Style.BackColor = Color.MidnightBlue
        Lens.CurrentCell.Style.ForeColor = Color.White

        ' Clearing the selection stops the old row selection from being read as the range of a
        ' later copy or cut.
        Lens.ClearSelection()
        Lens.Focus()

        ' The check looks at entry 1 of Rn for surface Msurf - 1, the last surface before the
        ' image. It only warns; the cut has already been done and is not undone.
        If System.Math.Abs(Rn(Msurf - 1, 1)) <> 1.0 Then
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Exclamation, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Exclamation, AppName)
            End If
        End If
    End Sub

End Class
