' Handles the main form's lens-grid commands: showing one surface's tilt and decenter values,
' starting a curvature or thickness solve, opening a lens file from the recent-files list,
' choosing the MTF method and tracking the selected cell. The grid row index is treated as the
' surface number throughout. All of these read and write shared state in the DEFINI and
' ComAnalysis modules rather than passing values between methods. Opening a recent file runs in a
' fixed order: optionally save and stop, hide the editing controls, check that the file exists,
' load it through InputDirect, then add it to the list only if the load reported no error.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO

Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    '****************************************************************

    Private Sub DAT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DAT.Click
        '------------------------------------------
        'リクエスト面の仕様を表示
        '------------------------------------------
        Dim i As Short
        ' w holds each raw value and ws its formatted text; both are reused for the five tilt and
        ' decenter fields below.
        Dim w As Double
        Dim ws As String
        ' Only rows 1 through Msurf-1 are accepted, so row 0 and any row at or beyond Msurf
        ' produce the error box instead of the dialog.
        i = CShort(Lens.CurrentCell.RowIndex)
        If i < 1 Or i >= DEFINI.Msurf Then
            If ComAnalysis.Language = "ENG" Then
                VB.MsgBox("Invalid surface number.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                VB.MsgBox("面番号が不適切です", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
        Else
            ' The "@@@@@" pattern right-aligns the surface number in five characters, so 3 is
            ' shown as four spaces followed by 3.
            CObj(TiltDec.Controls("NbrSurf")).Text = VB6.Format(i, "@@@@@")

            ' ITILT of 1 selects the tilt option and -1 selects the Rtilt option. Any other value
            ' leaves both radio buttons as they already were.
            If DEFINI.ITILT(i) = 1 Then
                CObj(TiltDec.Controls("TiltSelButton")).Checked = True
            ElseIf DEFINI.ITILT(i) = -1 Then
                CObj(TiltDec.Controls("RtiltSelButton")).Checked = True
            Else
                '斜面傾けでない場合
            End If

            ' Index 1 of DEC fills the Y box and index 2 the X box. The same three-way format is
            ' used for all five values: zero gives "0.000000", a magnitude of 100000 or more or
            ' below 0.00001 gives scientific form (0.000002 becomes "2.00000E-06"), and anything
            ' else gets six decimals (12.5 becomes "12.500000").
            w = DEFINI.DEC(i, 1)
            If w = 0.0 Then
                ws = VB6.Format(w, "0.000000")
            Else
                If Math.Abs(w) >= 100000.0# Or Math.Abs(w) < 0.00001 Then
                    ws = VB6.Format(w, "0.00000E+00")
                Else
                    ws = VB6.Format(w, "####0.000000")
                End If
            End If
            ' The formatted text is right-aligned again in a 16-character field so the numbers
            ' line up in the dialog.
            CObj(TiltDec.Controls("DecYbox")).Text = VB6.Format(ws, "@@@@@@@@@@@@@@@@")

            w = DEFINI.DEC(i, 2)
            If w = 0.0 Then
                ws = VB6.Format(w, "0.000000")
            Else
                If Math.Abs(w) >= 100000.0# Or Math.Abs(w) < 0.00001 Then
                    ws = VB6.Format(w, "0.00000E+00")
                Else
                    ws = VB6.Format(w, "####0.000000")
                End If
            End If
            CObj(TiltDec.Controls("DecXbox")).Text = VB6.Format(ws, "@@@@@@@@@@@@@@@@")

            ' TILT indexes 1, 2 and 3 go to the Alpha, Beta and Gamma boxes, using the same
            ' formatting rules as the decenter values.
            w = DEFINI.TILT(i, 1)
            If w = 0.0 Then
                ws = VB6.Format(w, "0.000000")
            Else
                If Math.Abs(w) >= 100000.0# Or Math.Abs(w) < 0.00001 Then
                    ws = VB6.Format(w, "0.00000E+00")
                Else
                    ws = VB6.Format(w, "####0.000000")
                End If
            End If
            CObj(TiltDec.Controls("AlphaBox")).Text = VB6.Format(ws, "@@@@@@@@@@@@@@@@")

            w = DEFINI.TILT(i, 2)
            If w = 0.0 Then
                ws = VB6.Format(w, "0.000000")
            Else
                If Math.Abs(w) >= 100000.0# Or Math.Abs(w) < 0.00001 Then
                    ws = VB6.Format(w, "0.00000E+00")
                Else
                    ws = VB6.Format(w, "####0.000000")
                End If
            End If
            CObj(TiltDec.Controls("BetaBox")).Text = VB6.Format(ws, "@@@@@@@@@@@@@@@@")

            w = DEFINI.TILT(i, 3)
            If w = 0.0 Then
                ws = VB6.Format(w, "0.000000")
            Else
                If Math.Abs(w) >= 100000.0# Or Math.Abs(w) < 0.00001 Then
                    ws = VB6.Format(w, "0.00000E+00")
                Else
                    ws = VB6.Format(w, "####0.000000")
                End If
            End If
            CObj(TiltDec.Controls("GammaBox")).Text = VB6.Format(ws, "@@@@@@@@@@@@@@@@")

            ' Show opens TiltDec modelessly, so disabling this form is what keeps the lens grid
            ' from being edited while the dialog is open.
            TiltDec.Show()
            Me.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The handler removes itself before it sets CurrentCell. Setting CurrentCell raises
    ''' SelectionChanged again, so without the removal it would call itself. Once removed, it no
    ''' longer reacts to selection changes until it is added back.
    ''' </summary>
    Private Sub Lens_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lens.SelectionChanged
        'PRG INTRUDUCING REASON: Solve処理の戻り処理のため
        RemoveHandler Lens.SelectionChanged, AddressOf Lens_SelectionChanged

        ' Moves the grid back to the cell saved in TempCol and TempRow.
        Lens.CurrentCell = Lens.Item(DEFINI.TempCol, DEFINI.TempRow)
    End Sub

    Private Sub MnuCV1Solve_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCV1Solve.Click
        Dim s As String
        Dim iSur As Integer
        ' Aperture specifications 3 and 4 are rejected, because the message says this solve cannot
        ' be used when the aperture is given on the image side.
        If ComAnalysis.SysApertureSpec = 3 Or ComAnalysis.SysApertureSpec = 4 Then
            If ComAnalysis.Language = "ENG" Then
                s = "Curvature Solve by angle of paraxial axial ray fails "
                s = s + vbCrLf + "for the case system aperture is specified at image space."
            Else
                s = "近軸条件の設定で開口が像側で指定されています。"
                s = s + vbCrLf + "曲率半径の近軸軸上線の射出角によるソルブ指定はできません。"
            End If
            VB.MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
            Exit Sub
        End If

        ' The current grid row is taken as the surface to solve. Row 0 is refused, which also
        ' keeps the iSur-1 index used below at 0 or above.
        iSur = Lens.CurrentCell.RowIndex
        If iSur < 1 Then
            If ComAnalysis.Language = "ENG" Then
                VB.MsgBox("Invalid surface number.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                VB.MsgBox("面番号が不適切です", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Exit Sub
        End If
        ' A nonzero PickCoef in column 1 means the curvature is a pickup. The user must remove the
        ' pickup before a solve can be assigned.
        If ComAnalysis.PickCoef(iSur, 1) <> 0.0 Then
            If ComAnalysis.Language = "ENG" Then
                s = "Curvature radius of this surface has been defined by 'Pickup' option."
                s = s + vbCrLf + "Pickup option must be removed to use Solve option."
                s = s + vbCrLf + "Direct input of the curvature radius to the cell "
                s = s + vbCrLf + "removes 'Pickup' option."
            Else
                s = "この面の曲率半径はピックアップ指定されています。"
                s = s + vbCrLf + "ソルブ指定のためにはピックアップを解除してください。"
                s = s + vbCrLf + "この面の曲率半径を直接入力してEnterキーで確定する"
                s = s + vbCrLf + "ことでもピックアップは解除されます。"
            End If
            VB.MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
            Exit Sub
        End If

        ' Rn(iSur,1) and Rn(iSur-1,1) are compared as the indices after and before the surface.
        ' For example, 1.5 and 1.5 differ by less than 0.000001, so the solve is refused.
        If Math.Abs(DEFINI.Rn(iSur, 1) - DEFINI.Rn(iSur - 1, 1)) < 0.000001 Then
            If ComAnalysis.Language = "ENG" Then
                VB.MsgBox("Curvature Solve not available. Refractive index before and after this surface are same.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                VB.MsgBox("前後の屈折率が同じです。曲率半径Solveの指定ができません", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Exit Sub
        End If

        ' A negative product means the two indices have opposite signs, and the message treats
        ' that as a reflecting surface. For example, 1.0 and -1.0 give -1.0, so the solve is
        ' refused.
        If DEFINI.Rn(iSur, 1) * DEFINI.Rn(iSur - 1, 1) < 0.0 Then
            If ComAnalysis.Language = "ENG" Then
                VB.MsgBox("Curvature Solve not available for Reflective surface.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                VB.MsgBox("反射面では曲率半径Solveの指定ができません", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Exit Sub
        End If

        ' The chosen surface and solve type are stored in shared state before SolveOption is
        ' shown. Type 1 is the curvature solve; the thickness solve uses 2.
        ComAnalysis.iSolvSurf = CShort(iSur)
        ComAnalysis.iSolvType = 1

        ' The dialog is placed at half the primary screen height, converted to twips and back to
        ' pixels. Its left edge is placed at half of ScrWidth, which is converted from twips.
        SolveOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) * 0.5)
        SolveOption.Left = VB6.TwipsToPixelsX(ComAnalysis.ScrWidth * 0.5)
        SolveOption.Show()
    End Sub

    Private Sub MnuThic1Solve_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuThic1Solve.Click
        Dim s As String
        Dim iSur As Integer

        iSur = Lens.CurrentCell.RowIndex
        ' Column 2 of PickCoef marks a thickness pickup, which must also be removed before a
        ' thickness solve.
        If ComAnalysis.PickCoef(iSur, 2) <> 0.0 Then
            If ComAnalysis.Language = "ENG" Then
                s = "Thickness of this surface has been defined by 'Pickup' option."
                s = s + vbCrLf + "Pickup option must be removed to use Solve option."
                s = s + vbCrLf + "Direct input of the thickness to the cell "
                s = s + vbCrLf + "removes 'Pickup' option."
            Else
                s = "この面の面間隔はピックアップ指定されています。"
                s = s + vbCrLf + "ソルブ指定のためにはピックアップを解除してください。"
                s = s + vbCrLf + "この面の面間隔を直接入力してEnterキーで確定する"
                s = s + vbCrLf + "ことでもピックアップは解除されます。"
            End If
            VB.MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
            Exit Sub
        End If

        ComAnalysis.iSolvSurf = CShort(iSur)
        ComAnalysis.iSolvType = 2

        SolveOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) * 0.5)
        SolveOption.Left = VB6.TwipsToPixelsX(ComAnalysis.ScrWidth * 0.5)
        SolveOption.Show()
    End Sub

    Private Sub m_MruList_OpenFile(ByVal file_name As String) Handles m_MruList.OpenFile
        Dim response As Short

        'save before open new file ?
        If DEFINI.EditOpen = 1 Then  'in Edit Mode
            ' Answering Yes opens the save dialog and then leaves the method, so the chosen recent
            ' file is not opened. Answering No discards the edits and continues.
            If ComAnalysis.Language = "ENG" Then
                response = CShort(MessageBox.Show(Me, "Save the current lens?", DEFINI.AppName, MessageBoxButtons.YesNo))
            Else
                response = CShort(MessageBox.Show(Me, "開かれているレンズデータを保存しますか", DEFINI.AppName, MessageBoxButtons.YesNo))
            End If
            If response = DialogResult.Yes Then
                ComAnalysis.SaveLensFileDialog()
                Exit Sub
            Else
                '何もしない
            End If
        Else  'not in Edit Mode
            '何もしない
        End If

        ' The lens drawing window is closed only when LensDrawnFlag reports it as drawn.
        If ComAnalysis.LensDrawnFlag = 1 Then
            LensDrawG.Close()
        End If
        ' Leaves edit mode and hides every lens-editing control, label and summary box, putting
        ' the form back in its no-lens state before the new file is read.
        DEFINI.EditOpen = 0
        DEFINI.NewDataFlag = 0
        CObj(Me.Controls("Kakunin")).Visible = False
        CObj(Me.Controls("LensListButton")).Visible = False
        CObj(Me.Controls("EditorComment")).Visible = False
        CObj(Me.Controls("LensDrawButton")).Visible = False
        CObj(Me.Controls("TraButton")).Visible = False
        CObj(Me.Controls("EditLabel")).Visible = False
        CObj(Me.Controls("EditCloseLabel")).Visible = False
        CObj(Me.Controls("EditClose")).Visible = False
        CObj(Me.Controls("EditIns")).Visible = False
        CObj(Me.Controls("EditDel")).Visible = False
        CObj(Me.Controls("EditCopy")).Visible = False
        CObj(Me.Controls("EditCut")).Visible = False
        CObj(Me.Controls("EditPaste")).Visible = False
        CObj(Me.Controls("AspDataLabel")).Visible = False
        CObj(Me.Controls("AspDataName")).Visible = False
        CObj(Me.Controls("Lens")).Visible = False
        Me.Text = DEFINI.CopyRight
        If DEFINI.DemoFlag <> 0 Then Me.Text = DEFINI.AppName + " Lite " + DEFINI.VerNbr
        CObj(Me.Controls("EFLlabel")).Visible = False
        CObj(Me.Controls("APERTlabel")).Visible = False
        CObj(Me.Controls("FIELDlabel")).Visible = False
        CObj(Me.Controls("EflBox")).Visible = False
        CObj(Me.Controls("ApertBox")).Visible = False
        CObj(Me.Controls("FieldBox")).Visible = False
        CObj(Me.Controls("MagLabel")).Visible = False
        CObj(Me.Controls("MagBox")).Visible = False
        PrimeWavLenLabel.Visible = False
        PrimeWavLenBox.Visible = False

        DEFINI.NEditLines = 0
        Dim InpDirectErr As Short = 0

        ' LensDataFile is cleared first, so a missing file or a failed load leaves it empty.
        DEFINI.LensDataFile = ""
        If System.IO.File.Exists(file_name) Then
            '選択結果を表示
        Else
            If ComAnalysis.Language = "ENG" Then
                VB.MsgBox("Specified file: " & file_name & " not found here.", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                VB.MsgBox("ファイル(" & file_name & ")は存在しません", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
            DEFINI.LensDataFile = ""
            Exit Sub
        End If

        '入力
        InputDirect(file_name, InpDirectErr)

        ' The file is added to the recent list only when InputDirect reports no error. The name
        ' added is DEFINI.LensDataFile, which InputDirect sets to the path it opened.
        If InpDirectErr = 0 Then 'When OK
            Me.m_MruList.Add(DEFINI.LensDataFile)
        Else
            DEFINI.LensDataFile = ""
        End If

    End Sub

    ''' <summary>
    ''' The attribute stops the JIT compiler from inlining or optimizing this method.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
    Private Sub InputDirect(ByVal OfdFileName As String, ByRef InpDirectErr As Short)
        '***************************************
        ' ファイルの入力
        '***************************************

        InpDirectErr = 0

        Dim FilNam As String
        Dim EndFlg As Short
        EndFlg = 0
        FilNam = OfdFileName
        ComAnalysis.GraphReportExeCount = 0

        ' From here on, any runtime error jumps to Err10, which closes the file and sets the error
        ' flag.
        On Error GoTo Err10

        '短縮入力 Step1
        DEFINI.Extension = VB.UCase(Microsoft.VisualBasic.Right(FilNam, 3))
        ' The file is opened as file number 5 for input, and that is the number both exit paths
        ' close.
        FileSystem.FileOpen(5, FilNam, OpenMode.Input)

        ' Each branch makes the same InZdt(1, EndFlg) call, so the extension only matters through
        ' the value stored in DEFINI.Extension. A nonzero EndFlg is handled as a load error.
        If DEFINI.Extension = "ALF" Then
            Call DEFINI.InZdt(1, EndFlg)
            If EndFlg <> 0 Then GoTo Err10
        ElseIf DEFINI.Extension = "TXT" Then
            Call DEFINI.InZdt(1, EndFlg)
            If EndFlg <> 0 Then GoTo Err10
        ElseIf DEFINI.Extension = "MOS" Then
            Call DEFINI.InZdt(1, EndFlg)
            If EndFlg <> 0 Then GoTo Err10
        Else
            Call DEFINI.InZdt(1, EndFlg)
            If EndFlg <> 0 Then GoTo Err10
        End If

        FileSystem.FileClose(5)

        ' Selects column 2, row 1 of the grid and records the same position in LDcol and LDrow,
        ' the way Lens_CellClick does.
        Me.Lens.Focus()
        Me.Lens.CurrentCell = Lens.Item(2, 1)
        ComAnalysis.LDcol = 2
        ComAnalysis.LDrow = 1

        'ファイル名+ディレクトリ名の分析
        Dim directoryName As String
        ' FileInfo splits the path. Only the directory and the bare file name are stored, as
        ' CurDataDir and CurDataFile.
        Dim fi As FileInfo = New FileInfo(FilNam)
        Dim fileName As String = fi.Name
        directoryName = fi.DirectoryName
        Dim fullName As String = fi.FullName
        Dim extension As String = fi.Extension
        Dim di As DirectoryInfo = fi.Directory

        DEFINI.CurDataDir = directoryName
        DEFINI.CurDataFile = fileName
        ' Titleバーの更新
        Me.Text = DEFINI.AppName + " [" + FilNam + "]"
        DEFINI.LensDataFile = FilNam

        'Main Screenで単位表示をする
        Call DEFINI.DispPxtMain()

        '************************
        'ユーザー設定可能変数初期化
        ' デフォールト設定に相当する
        '************************
        DEFINI.RayObjYV = 0.0#
        DEFINI.RayObjXV = 0.0#
        DEFINI.RayObjZV = 0.0#
        DEFINI.RayRefYV = 0.0#
        DEFINI.RayRefXV = 0.0#
        DEFINI.WaveNbrV = 1
        ComAnalysis.SPDwaveNbr = 0    '0 -- Prime Wave Length 1
        ComAnalysis.PVopdLim = ComAnalysis.PVopdLimDefault
        ComAnalysis.DefocusZ = 0.0#
        '
        'サムネール表示関連初期化
        ComAnalysis.mmSPDwaveNbr = -99
        ComAnalysis.mmNPupilDev = -99
        ComAnalysis.mmNfftGrid = -99
        ComAnalysis.mmPVopdLim = ComAnalysis.PVopdLimDefault
        ComAnalysis.mmDefocusZ = 0.0#
        'ComAnalysisによる初期化
        ComAnalysis.SPDwaveNbr = 0    '0 -- Prime Wave Length 1
        ComAnalysis.NpupilDev = 32
        ' The FFT grid is twice the pupil division: 32 * 2 = 64.
        ComAnalysis.NfftGrid = CShort(ComAnalysis.NpupilDev * 2)
        '
        ComAnalysis.PVopdLim = ComAnalysis.mmPVopdLim
        ComAnalysis.DefocusZ = ComAnalysis.mmDefocusZ
        ComAnalysis.RayYloV = -1.0#
        ComAnalysis.RayYupV = 1.0#
        ComAnalysis.RayYNbrV = 11
        ComAnalysis.RayXloV = 0.0#
        ComAnalysis.RayXupV = 1.0#
        ComAnalysis.RayXNbrV = 6
        DEFINI.RayObjYV = 0.0#      '-- rayObjY
        DEFINI.RayObjXV = 0.0#      '-- rayObjX
        DEFINI.RayObjZV = 0.0#      '-- rayObjZ
        DEFINI.RayRefYV = 0.0#      '-- rayRefY
        DEFINI.RayRefXV = 0.0#      '-- rayRefX
        DEFINI.WaveNbrV = 1         '-- waveNbr
        ComAnalysis.EntPupilScale = 1.0# '-- entPupilScale
        ComAnalysis.SPDwaveNbr = 0    '-- waveNbr1
        ComAnalysis.IntensityPatch = 0.0#
        '
        'Passing the shape data to ComAnalysis module
        'for New Pathlength Shape Handle introduced 14/02/18
        'PROGRAM INTRODUCING REASON:
        'Pathlength Diagramで指定された形状をComAnalysisで設定する
        ComAnalysis.PLObjNbr = 11
        ComAnalysis.PLObjY(1) = 1.0#
        ComAnalysis.PLObjY(2) = 0.9#
        ComAnalysis.PLObjY(3) = 0.8#
        ComAnalysis.PLObjY(4) = 0.7#
        ComAnalysis.PLObjY(5) = 0.6#
        ComAnalysis.PLObjY(6) = 0.5#
        ComAnalysis.PLObjY(7) = 0.4#
        ComAnalysis.PLObjY(8) = 0.3#
        ComAnalysis.PLObjY(9) = 0.2#
        ComAnalysis.PLObjY(10) = 0.1#
        ComAnalysis.PLObjY(11) = 0.0#
        ComAnalysis.PLAxRayNbr = 11
        ComAnalysis.PLAxialY(1) = 1.0#
        ComAnalysis.PLAxialY(2) = 0.9#
        ComAnalysis.PLAxialY(3) = 0.8#
        ComAnalysis.PLAxialY(4) = 0.7#
        ComAnalysis.PLAxialY(5) = 0.6#
        ComAnalysis.PLAxialY(6) = 0.5#
        ComAnalysis.PLAxialY(7) = 0.4#
        ComAnalysis.PLAxialY(8) = 0.3#
        ComAnalysis.PLAxialY(9) = 0.2#
        ComAnalysis.PLAxialY(10) = 0.1#
        ComAnalysis.PLAxialY(11) = 0.0#


        'Others

        ComAnalysis.LenSca = 0.0#
        DEFINI.TempText = ""
        Exit Sub
' Reached on any runtime error or a nonzero EndFlg. The title and LensDataFile are not updated on
' this path, so the caller sees InpDirectErr = 1 and clears LensDataFile.
Err10:
        FileSystem.FileClose(5)
        InpDirectErr = 1

    End Sub

    Private Sub MultiMTF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiMTF.Click
        ' A GRMMTF of 0 selects the FFT-based MTF, and any other value selects the direct MTF.
        If ComAnalysis.GRMMTF = 0 Then
            U_FFT_MTF()
        Else
            U_Direct_MTF()
        End If
    End Sub

    Private Sub Lens_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Lens.CellClick
        '目的: セルが左クリックされた時の処理

        'カレントセルの列名と行名を取得する
        ComAnalysis.LDcol = CShort(Lens.CurrentCell.ColumnIndex)
        ComAnalysis.LDrow = CShort(Lens.CurrentCell.RowIndex)

        'PRG INTRUCING REASON: DataGridView化に伴い現在位置の保持を更新する
    End Sub
End Class
