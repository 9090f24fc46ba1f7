' SSopen shows, hides or builds the lens data editor on MIVIRO, depending on LensOrAsp. A value of
' 0 hides the editing controls and the Lens grid and clears EditOpen. A value of 1 sizes the grid,
' labels its columns and rows, and fills it from the module arrays Rd, Th, GLname, Rn, Clap, CAcom
' and SPCom. It then re-reads pickup surfaces, attaches context menus, locks the marker and
' comment columns, and sets EditOpen to 1. A value of 2 does nothing here. Every branch then
' resets InsFlag and DelFlag and the fixed positions and sizes of the operand, variable and
' optimization displays.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Partial Module DEFINI

    '*****  Lens Data SubRoutine of DEFINI.bas  *****************************

    '  光学条件入力(Lens Data, Asphere Coeff, Special Prog, N data Coeff, On-Axis-Ray Tracing,Op-Ax-ParaxialRayTr )

    Public Sub SSopen()
        Dim j, M As Short       'temp integer
        Dim a, S, AH As String  'temp strings
        ' F holds the last row index of the grid and bounds the row-header loop.
        Dim E, F As Short
        '
        Static ar(0 To 8) As String 'Dim of No, r,d, null, G1-G5
        '
        Dim tp As Double
        Dim X As Double
        Dim LLL As String   'リストに表示する数値
        Dim LLs As String
        Dim ImgC As System.Drawing.Graphics
        Dim ih As System.Drawing.Font
        Dim wd As System.Drawing.SizeF
        Dim ColWidth As Integer        'Column幅
        Dim OBJs, STPs, IMGs As String
        Dim i As Short
        Dim ii As Short
        Dim CC As Integer
        Dim ISurfL As Integer   ' 0 is Referenced Surf 
        ' A zero coefficient means that surface has no pickup for the quantity being checked; any
        ' other value triggers a re-read.
        Dim PCoef As Double

        ' Only visibility is changed here; the grid keeps its old rows and values and is simply
        ' hidden.
        If LensOrAsp = 0 Then '非球面の場合（Lens Dataのフォームを中止する場合）
            My.Forms.MIVIRO.Controls("EditLabel").Visible = False
            My.Forms.MIVIRO.Controls("EditCloseLabel").Visible = False
            My.Forms.MIVIRO.Controls("EditClose").Visible = False
            My.Forms.MIVIRO.Controls("EditIns").Visible = False
            My.Forms.MIVIRO.Controls("EditDel").Visible = False
            My.Forms.MIVIRO.Controls("EditCopy").Visible = False
            My.Forms.MIVIRO.Controls("EditCut").Visible = False
            My.Forms.MIVIRO.Controls("EditPaste").Visible = False
            My.Forms.MIVIRO.Controls("Kakunin").Visible = False
            My.Forms.MIVIRO.Controls("LensListButton").Visible = False
            My.Forms.MIVIRO.Controls("EditorComment").Visible = False
            My.Forms.MIVIRO.Controls("AspDataLabel").Visible = False
            My.Forms.MIVIRO.Controls("AspDataName").Visible = False
            My.Forms.MIVIRO.Controls("Lens").Visible = False

            ' EditOpen records whether the grid editor is currently shown; 0 means closed.
            EditOpen = 0

        ElseIf LensOrAsp = 1 Then ' レンズ系（シェプと構造定数）の編集の場合

            ' The lens draw button is available while editing, but the trace button is hidden.
            My.Forms.MIVIRO.Controls("EditLabel").Visible = True
            My.Forms.MIVIRO.Controls("EditCloseLabel").Visible = True
            My.Forms.MIVIRO.Controls("EditClose").Visible = True
            My.Forms.MIVIRO.Controls("EditIns").Visible = True
            My.Forms.MIVIRO.Controls("EditDel").Visible = True
            My.Forms.MIVIRO.Controls("EditCopy").Visible = True
            My.Forms.MIVIRO.Controls("EditCut").Visible = True
            My.Forms.MIVIRO.Controls("EditPaste").Visible = True
            My.Forms.MIVIRO.Controls("Kakunin").Visible = True
            My.Forms.MIVIRO.Controls("LensListButton").Visible = True
            My.Forms.MIVIRO.Controls("EditorComment").Visible = True
            My.Forms.MIVIRO.Controls("LensDrawButton").Visible = True   'レンズ編集画面上で使用可--- 2017/04/02
            My.Forms.MIVIRO.Controls("TraButton").Visible = False


            EnterKeyFlag = 0    'ユーティリティー内でのリターンキー操作-------　2017/02/23
            ' The grid starts 145 pixels below the client top, and its height is the client height
            ' minus 145, so it fills the rest of the form.
            My.Forms.MIVIRO.Lens.Location = New System.Drawing.Point(0, 145)     '表示位置 -------2017/5/15

            '*****   表の大きさを設定する。修正2016/08/23
            My.Forms.MIVIRO.Lens.Height = My.Forms.MIVIRO.ClientRectangle.Height - 145  '---- 2017/5/15
            My.Forms.MIVIRO.Lens.Width = My.Forms.MIVIRO.ClientRectangle.Width

            My.Forms.MIVIRO.Lens.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing    'リサイズ修正　16/08/18
            My.Forms.MIVIRO.Lens.ColumnHeadersHeight = 40                   '--- 2016/10/07
            My.Forms.MIVIRO.Lens.RowHeadersWidth = 140                      '--- 2016/10/07


            ' Columns 0 to 5 are radius, marker, thickness, marker, glass and marker. Then come
            ' Nwave index columns, then aperture, the CA comment and the special comment. With
            ' Nwave=5 there are 14 columns, indexed 0 to 13.
            My.Forms.MIVIRO.Lens.ColumnCount = 6 + Nwave + 3
            ' There is one row per surface, from object row 0 to image row Msurf.
            My.Forms.MIVIRO.Lens.RowCount = Msurf + 1       '  2016/10/07

            'レンズデータのヘッダーの大きさを変更　2016/08/19
            ImgC = System.Drawing.Graphics.FromHwnd(My.Forms.MIVIRO.Lens.Handle)
            ColWidth = 0
            ih = New System.Drawing.Font("ＭＳ ゴシック", 10, System.Drawing.FontStyle.Regular)   'ヘッダーフォント変更
            wd = New System.Drawing.SizeF
            ' Every column width is a fraction of the printed width of this sample string in this
            ' font, so widths scale with the font rather than with fixed pixels.
            wd = ImgC.MeasureString("N012345:-0.000000", ih)  'ヘッダー文字のサイズ
            ' Assigning the Single width to an Integer rounds it, which is allowed because Option
            ' Strict is off.
            ColWidth = wd.Width
            ' The font and Graphics objects are needed only for the measurement and are released
            ' immediately.
            ih.Dispose()
            ImgC.Dispose()

            ' DispRN controls only whether the index columns are visible; their cells are still
            ' filled further down.
            If DispRN = 0 Then
                For j = 1 To Nwave
                    My.Forms.MIVIRO.Lens.Columns(5 + j).Visible = False
                Next
            Else
                For j = 1 To Nwave
                    My.Forms.MIVIRO.Lens.Columns(5 + j).Visible = True
                Next

            End If

            ' The aperture and the two comment columns stay visible whatever DispRN is.
            My.Forms.MIVIRO.Lens.Columns(5 + Nwave + 1).Visible = True
            My.Forms.MIVIRO.Lens.Columns(5 + Nwave + 2).Visible = True
            My.Forms.MIVIRO.Lens.Columns(5 + Nwave + 3).Visible = True

            My.Forms.MIVIRO.Lens.ScrollBars = ScrollBars.Both

            E = My.Forms.MIVIRO.Lens.ColumnCount - 3                     ' 2016/10/07
            ' With Msurf=6 the row count is 7, so F=6, the image row.
            F = My.Forms.MIVIRO.Lens.RowCount - 1                        '-- Num of Column and Row

            ''レンズ面データ表示用 Header assign for Contect --- 11.29--- 16
            My.Forms.MIVIRO.Lens.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


            ar(1) = "曲率半径"
            ar(2) = "面 間 隔"
            ar(3) = "硝 材 名"
            ' Only ar(4) to ar(8) are set, from WaveLen(1) to WaveLen(5). The header loop reads
            ' ar(3+i), so index headers cover Nwave from 1 to 5.
            ar(4) = " N1" + ":" + WaveLen(1).ToString("0.000000")
            ar(5) = " N2" + ":" + WaveLen(2).ToString("0.000000")
            ar(6) = " N3" + ":" + WaveLen(3).ToString("0.000000")
            ar(7) = " N4" + ":" + WaveLen(4).ToString("0.000000")
            ar(8) = " N5" + ":" + WaveLen(5).ToString("0.000000")
            S = "有効半径"
            ' a labels the CA comment column and is the same in both languages.
            a = "  *  "
            AH = "付加データ"
            ' The English labels replace only the first three headers and the aperture and special
            ' headers; the wavelength labels and the CA label stay the same.
            If Language = "ENG" Then
                ar(1) = "Radius"
                ar(2) = "Thickness"
                ar(3) = "Glass"
                S = "Aperture"
                AH = "Special"
            End If

            'レンズデータのヘッダーの大きさを変更　2016/08/19
            My.Forms.MIVIRO.Lens.RowHeadersWidth = ColWidth   ''mod 2017/3/20
            My.Forms.MIVIRO.Lens.Columns(0).Width = ColWidth

            ' The radius, thickness and glass marker columns are each 17/150 of the unit. For
            ' example, a unit of 150 pixels gives 17-pixel marker columns.
            My.Forms.MIVIRO.Lens.Columns(1).Width = ColWidth * 17 / 150
            '面間隔列
            My.Forms.MIVIRO.Lens.Columns(2).Width = ColWidth
            My.Forms.MIVIRO.Lens.Columns(3).Width = ColWidth * 17 / 150

            My.Forms.MIVIRO.Lens.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            My.Forms.MIVIRO.Lens.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight   ''エラー0906
            My.Forms.MIVIRO.Lens.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' The radius, thickness, glass and special-comment columns get a full unit each.
            My.Forms.MIVIRO.Lens.Columns(4).Width = ColWidth     ''Material column
            My.Forms.MIVIRO.Lens.Columns(5).Width = ColWidth * 17 / 150
            For j = 1 To Nwave
                ' Index and aperture columns are 5/6 of the unit, and the CA column is 8/15. A
                ' 150-pixel unit gives 125 and 80 pixels.
                My.Forms.MIVIRO.Lens.Columns(5 + j).Width = ColWidth * 5 / 6
                My.Forms.MIVIRO.Lens.Columns(5 + j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
            ' j is reused here as a column index for the three trailing columns.
            j = 5 + Nwave + 1
            'グレアストップ有効直径列幅の設定
            My.Forms.MIVIRO.Lens.Columns(j).Width = ColWidth * 5 / 6
            My.Forms.MIVIRO.Lens.Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight   ''エラー0908
            j = 5 + Nwave + 2
            My.Forms.MIVIRO.Lens.Columns(j).Width = ColWidth * 8 / 15
            My.Forms.MIVIRO.Lens.Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            'コメント列幅の設定
            j = 5 + Nwave + 3
            My.Forms.MIVIRO.Lens.Columns(j).Width = ColWidth           ''--change 2017/02/10
            My.Forms.MIVIRO.Lens.Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            ' The marker columns get "*" as their header, while data columns get the
            ' language-dependent labels built above.
            My.Forms.MIVIRO.Lens.Columns(0).HeaderText = ar(1)
            My.Forms.MIVIRO.Lens.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter  ''11.30---
            My.Forms.MIVIRO.Lens.Columns(1).HeaderText = "*"
            My.Forms.MIVIRO.Lens.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter  ''11.30---

            My.Forms.MIVIRO.Lens.Columns(2).HeaderText = ar(2)
            My.Forms.MIVIRO.Lens.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter  ''11.30---

            My.Forms.MIVIRO.Lens.Columns(3).HeaderText = "*"
            My.Forms.MIVIRO.Lens.Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter  ''11.30---

            My.Forms.MIVIRO.Lens.Columns(4).HeaderText = ar(3)
            My.Forms.MIVIRO.Lens.Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter  ''11.30---

            My.Forms.MIVIRO.Lens.Columns(5).HeaderText = "*"
            My.Forms.MIVIRO.Lens.Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter  ''11.30---

            For i = 1 To Nwave
                My.Forms.MIVIRO.Lens.Columns(5 + i).HeaderText = ar(3 + i)
                My.Forms.MIVIRO.Lens.Columns(5 + i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter  ''11.30---

            Next
            '**********************************************************
            My.Forms.MIVIRO.Lens.Columns(5 + Nwave + 1).HeaderText = S
            My.Forms.MIVIRO.Lens.Columns(5 + Nwave + 1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter  ''11.30---

            My.Forms.MIVIRO.Lens.Columns(5 + Nwave + 2).HeaderText = a
            My.Forms.MIVIRO.Lens.Columns(5 + Nwave + 2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter  ''11.30---

            My.Forms.MIVIRO.Lens.Columns(5 + Nwave + 3).HeaderText = AH
            My.Forms.MIVIRO.Lens.Columns(5 + Nwave + 3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter      ''11.30---

            ' The top-left cell labels the row-header column, which holds the surface numbers.
            My.Forms.MIVIRO.Lens.TopLeftHeaderCell.Value = "面番号"
            ''******************************
            If Language = "ENG" Then My.Forms.MIVIRO.Lens.TopLeftHeaderCell.Value = "Srf No."
            My.Forms.MIVIRO.Lens.TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter 'Jan.13,2016

            If Language = "ENG" Then
                OBJs = "OBJ"
                STPs = "STP"
                IMGs = "IMG"
            Else
                OBJs = "物体面"
                STPs = "絞り面"
                IMGs = "像　面"
            End If

            ' Each row header is the two-digit surface number. Row 0 gets the object prefix, row
            ' ASTOP the stop prefix and row Msurf the image prefix. Because of the ElseIf order,
            ' ASTOP=0 still shows the object label. With English text and ASTOP=3, row 3 reads
            ' "STP03".
            For ii = 0 To F
                My.Forms.MIVIRO.Lens.Rows(ii).HeaderCell.Value = ii.ToString("00")
                If ii = 0 Then
                    My.Forms.MIVIRO.Lens.Rows(ii).HeaderCell.Value = OBJs + ii.ToString("00")
                ElseIf ii = ASTOP Then
                    My.Forms.MIVIRO.Lens.Rows(ii).HeaderCell.Value = STPs + ii.ToString("00")
                ElseIf ii = Msurf Then
                    My.Forms.MIVIRO.Lens.Rows(ii).HeaderCell.Value = IMGs + ii.ToString("00")
                End If
                ' LrowHeight is a module value, so all rows share one height.
                My.Forms.MIVIRO.Lens.Rows(ii).Height = LrowHeight
                My.Forms.MIVIRO.Lens.Rows(ii).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
            Next

            For ii = 0 To F
                My.Forms.MIVIRO.Lens.Rows(ii).HeaderCell.Value = ii.ToString("00")
                If ii = 0 Then
                    My.Forms.MIVIRO.Lens.Rows(ii).HeaderCell.Value = OBJs + ii.ToString("00")
                ElseIf ii = ASTOP Then
                    My.Forms.MIVIRO.Lens.Rows(ii).HeaderCell.Value = STPs + ii.ToString("00")
                ElseIf ii = Msurf Then
                    My.Forms.MIVIRO.Lens.Rows(ii).HeaderCell.Value = IMGs + ii.ToString("00")
                End If
                My.Forms.MIVIRO.Lens.Rows(ii).Height = LrowHeight
                My.Forms.MIVIRO.Lens.Rows(ii).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
            Next

            ' Each surface writes its radius, thickness, glass name, Nwave indices, aperture and
            ' comments to its row. Numbers are formatted by LenDot6format. Marker cells are first
            ' cleared to "" so that only pickups show "P".
            For j = 0 To Msurf
                tp = Rd(j)
                My.Forms.MIVIRO.Lens.Rows(j).Cells(0).Value = LenDot6format(tp)
                My.Forms.MIVIRO.Lens(1, j).Value = ""
                tp = Th(j)
                My.Forms.MIVIRO.Lens(2, j).Value = LenDot6format(tp)
                My.Forms.MIVIRO.Lens(3, j).Value = ""
                LLL = GLname(j)
                My.Forms.MIVIRO.Lens(4, j).Value = LLL
                My.Forms.MIVIRO.Lens(5, j).Value = ""
                For M = 1 To Nwave
                    tp = Rn(j, M)
                    My.Forms.MIVIRO.Lens(5 + M, j).Value = LenDot6format(tp)
                Next
                tp = Clap(j)
                My.Forms.MIVIRO.Lens(5 + Nwave + 1, j).Value = LenDot6format(tp)
                LLL = CAcom(j)
                ' CA and special comments are shown upper-cased, whatever case the arrays hold.
                My.Forms.MIVIRO.Lens(5 + Nwave + 2, j).Value = UCase(LLL)
                LLL = SPCom(j)
                My.Forms.MIVIRO.Lens(5 + Nwave + 3, j).Value = UCase(LLL)
                ' CC 1, 2 and 3 check the radius, thickness and glass/index pickups in turn. When
                ' PickCoef is nonzero, PickUpReadSet runs first with the reference surface and
                ' coefficient. The cells are then rewritten from Rd, Th, GLname or Rn as they
                ' stand after that call, and the matching marker becomes "P".
                For CC = 1 To 3
                    ISurfL = PickRefSurf(j, CC)
                    PCoef = PickCoef(j, CC)
                    If PCoef <> 0 Then
                        PickUpReadSet(j, CC, ISurfL, PCoef)
                        If CC = 1 Then
                            X = Rd(j)
                            My.Forms.MIVIRO.Lens.Rows(j).Cells(0).Value = LenDot6format(X)
                            My.Forms.MIVIRO.Lens(1, j).Value = "P"
                            ' SetSPcom is called only for radius pickups, after the cell and
                            ' marker are set.
                            SetSPcom(j)
                        ElseIf CC = 2 Then
                            X = Th(j)
                            My.Forms.MIVIRO.Lens.Rows(j).Cells(2).Value = LenDot6format(X)
                            My.Forms.MIVIRO.Lens(3, j).Value = "P"
                        ElseIf CC = 3 Then
                            LLs = GLname(j)
                            My.Forms.MIVIRO.Lens.Rows(j).Cells(4).Value = LLs
                            My.Forms.MIVIRO.Lens(5, j).Value = "P"
                            ' A glass pickup rewrites the name and every index column of the row,
                            ' not just the name.
                            For M = 1 To Nwave
                                X = Rn(j, M)
                                My.Forms.MIVIRO.Lens.Rows(j).Cells(5 + M).Value = LenDot6format(X)
                            Next
                        End If
                    End If
                Next
            Next

            ' CalEditForSolves runs only after every row, including pickup overrides, has been
            ' written.
            CalEditForSolves()

            ' Loops start at row 1 and column 1, so the object row and radius column get no menu.
            ' The image row also gets none, because each branch requires j below Msurf. Row 1
            ' radius and thickness markers get the solve menus; rows 2 to Msurf-1 get the plain
            ' ones. With Msurf=6, the comment menus cover rows 1 to 5.
            For j = 1 To My.Forms.MIVIRO.Lens.RowCount - 1
                For M = 1 To My.Forms.MIVIRO.Lens.ColumnCount - 1
                    If M = 5 + Nwave + 3 And j >= 1 And j < Msurf Then
                        My.Forms.MIVIRO.Lens(M, j).ContextMenuStrip = My.Forms.MIVIRO.MnuSP
                    ElseIf M = 5 + Nwave + 2 And j >= 1 And j < Msurf Then
                        My.Forms.MIVIRO.Lens(M, j).ContextMenuStrip = My.Forms.MIVIRO.MnuCA
                    ElseIf M = 1 And j = 1 Then
                        My.Forms.MIVIRO.Lens(M, j).ContextMenuStrip = My.Forms.MIVIRO.MnuShapeSolve
                    ElseIf M = 1 And j >= 2 And j <= Msurf - 1 Then
                        My.Forms.MIVIRO.Lens(M, j).ContextMenuStrip = My.Forms.MIVIRO.MnuShape
                    ElseIf M = 3 And j = 1 Then
                        My.Forms.MIVIRO.Lens(M, j).ContextMenuStrip = My.Forms.MIVIRO.MnuThicSolve
                    ElseIf M = 3 And j >= 2 And j <= Msurf - 1 Then
                        My.Forms.MIVIRO.Lens(M, j).ContextMenuStrip = My.Forms.MIVIRO.MnuThick
                    ElseIf M = 5 And j >= 2 And j <= Msurf - 1 Then
                        My.Forms.MIVIRO.Lens(M, j).ContextMenuStrip = My.Forms.MIVIRO.MnuIndex
                    End If
                Next
            Next

            ' The label beside the grid shows LensHeadder as the name of the data being edited.
            My.Forms.MIVIRO.Lens.Visible = True
            My.Forms.MIVIRO.AspDataLabel.Visible = True
            My.Forms.MIVIRO.AspDataName.Text = LensHeadder
            My.Forms.MIVIRO.AspDataName.Visible = True
            ' EditOpen=1 marks the editor as open, and NEditLines restarts at zero on each open.
            EditOpen = 1
            NEditLines = 0
            ' The marker and comment columns cannot be typed into. They change only through the
            ' context menus attached above. A lens with another Nwave had them at other columns.
            For M = 0 To My.Forms.MIVIRO.Lens.ColumnCount - 1 : My.Forms.MIVIRO.Lens.Columns(M).ReadOnly = False : Next M
            My.Forms.MIVIRO.Lens.Columns(1).ReadOnly = True
            My.Forms.MIVIRO.Lens.Columns(3).ReadOnly = True
            My.Forms.MIVIRO.Lens.Columns(5).ReadOnly = True
            My.Forms.MIVIRO.Lens.Columns(5 + Nwave + 2).ReadOnly = True
            My.Forms.MIVIRO.Lens.Columns(5 + Nwave + 3).ReadOnly = True
            ' DispPxtMain is called last, after the grid is fully built and its columns are
            ' locked.
            DispPxtMain()

        ElseIf LensOrAsp = 2 Then
            '        
            '      グレアストップの定数入力の設定　Mar. 2004
            '
        End If

        ' These resets run for every LensOrAsp value, including 0 and 2, so insert and delete
        ' modes never survive reopening.
        InsFlag = 0   ''Lens Data Editing  Add  Mar. 2004
        DelFlag = 0   ''Lens Data Editing  Add  Mar. 2004
        '
        OperandTop = 150
        ' The operand, variable and optimization displays all share the origin of top 150 and left
        ' 50, and differ only in size.
        OperandLeft = 50
        OperandWidth = 430
        OperandHeight = 520
        '
        VariabTop = 150
        VariabLeft = 50
        VariabWidth = 500
        VariabHeight = 350
        ''
        OptimHyoujiWidth = 800
        ' This height follows OperandHeight, so it is 520 whenever this routine runs.
        OptimHyoujiHeight = OperandHeight
        OptimTop = 150
        OptimLeft = 50
        OptimWidth = 400
        OptimHeight = 600

    End Sub
End Module
