' Module routines for a lens-design program that work on shared surface data (radii, curvatures,
' thicknesses, glass names, per-wavelength indices, apertures and notes, indexed 0 to Msurf). The
' data is redrawn into the MIVIRO.Lens grid with headers, variable markers and per-cell menus, and
' one ray is traced across a single spherical surface with refraction. Other routines read defocus
' steps from a text file into Dstep, turn a paraxial magnification into object and back distances
' from the focal data Gauss returns, and format numbers as right-aligned strings for printing.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module DEFINI

    ''' <summary>
    ''' Rebuilds the whole Lens grid from the module arrays. NwaveOld is accepted but not read; the
    ''' wavelength count comes from Nwave.
    ''' </summary>
    Public Sub ReWriteLensSS(ByRef NwaveOld)                        'Lens-Data表示(レイアウト再作成)

        ' Header texts for indices 1 to 8. Slots 4 to 8 hold wavelengths 1 to 5, so the
        ' per-wavelength headers assume Nwave is at most 5.
        Dim ssTe(8)
        Dim i, j As Short
        Dim Ri As Double, Thi As Double, GLnamei As String
        Dim ii As Short, Xm, Ym As Short

        With MIVIRO.Lens
            ' The table is hidden while it is rebuilt. Visible is restored at the very end,
            ' or before the early return when ConfirmE reports an Nerror1.
            .Visible = False
            ' Column layout: 0 radius, 1 star, 2 thickness, 3 star, 4 glass, 5 star, 6 to 5+Nwave
            ' one index per wavelength, then aperture, CAcom and SPCom. With Nwave = 3 that gives
            ' 12 columns, the last at index 11 = 5+Nwave+3.
            .ColumnCount = 6 + Nwave + 3
            .RowCount = Msurf + 1
            .ScrollBars = ScrollBars.Both
            Xm = .ColumnCount - 3
            ' Rows run 0 to Msurf, so Ym equals Msurf: row 0 is the object and row Msurf is the
            ' image.
            Ym = .RowCount - 1

            .Columns.Item(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ssTe(1) = "曲率半径"            'Radius
            ssTe(2) = "面 間 隔"            'Thickness"
            ssTe(3) = "硝 材 名"    'Glass
            ssTe(4) = " N1:" + WaveLen(1).ToString("0.000000")
            ssTe(5) = " N2:" + WaveLen(2).ToString("0.000000")
            ssTe(6) = " N3:" + WaveLen(3).ToString("0.000000")
            ssTe(7) = " N4:" + WaveLen(4).ToString("0.000000")
            ssTe(8) = " N5:" + WaveLen(5).ToString("0.000000")

            Dim rd_o As String, th_N As String, sp_N As String

            rd_o = "有効半径"    'Aperture
            th_N = "  *  "      'Thick note.
            sp_N = "付加データ"  'Special

            If ComAnalysis.Language = "ENG" Then
                ssTe(1) = "Radius"            'Radius
                ssTe(2) = "Thickness"         'Thickness"
                ssTe(3) = "Glass"             'Glass
                rd_o = "Aperture"    'Aperture
                sp_N = "Special"  'Special
            End If

            .Columns.Item(0).Width = 80
            .Columns.Item(0).Width = 150
            .Columns.Item(1).Width = 17
            .Columns.Item(2).Width = 150
            .Columns.Item(3).Width = 17
            .Columns.Item(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Item(4).Width = 150
            .Columns.Item(5).Width = 17

            For j = 1 To Nwave
                .Columns.Item(5 + j).Width = 125
                .Columns.Item(5 + j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next

            ' The three trailing columns sit after the last wavelength column at 5+Nwave+1, +2 and
            ' +3. Every later reference uses the same offsets.
            j = 5 + Nwave + 1
            .Columns.Item(j).Width = 125
            .Columns.Item(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            j = 5 + Nwave + 2
            .Columns.Item(j).Width = 80
            .Columns.Item(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            j = 5 + Nwave + 3
            .Columns.Item(j).Width = 150
            .Columns.Item(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            .Columns.Item(0).HeaderText = ssTe(1)
            .Columns.Item(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
            .Columns.Item(1).HeaderText = "*"
            .Columns.Item(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
            .Columns.Item(2).HeaderText = ssTe(2)
            .Columns.Item(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
            .Columns.Item(3).HeaderText = "*"
            .Columns.Item(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
            .Columns.Item(4).HeaderText = ssTe(3)
            .Columns.Item(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
            .Columns.Item(5).HeaderText = "*"
            .Columns.Item(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
            For j = 1 To Nwave
                .Columns.Item(5 + j).HeaderText = ssTe(3 + j)
                .Columns.Item(5 + j).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
            Next

            .Columns.Item(5 + Nwave + 1).HeaderText = rd_o
            .Columns.Item(5 + Nwave + 1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
            .Columns.Item(5 + Nwave + 2).HeaderText = th_N
            .Columns.Item(5 + Nwave + 2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
            .Columns.Item(5 + Nwave + 3).HeaderText = sp_N
            .Columns.Item(5 + Nwave + 3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

            If ComAnalysis.Language = "ENG" Then
                .TopLeftHeaderCell.Value = "Srf No."
            Else
                .TopLeftHeaderCell.Value = "面番号"
            End If
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

            Dim ss0 As String, ssA As String, ss1 As String

            If ComAnalysis.Language = "ENG" Then
                ss0 = "OBJ"
                ssA = "STP"
                ss1 = "IMG"
            Else
                ss0 = "物体面"
                ssA = "絞り面"
                ss1 = "像　面"
            End If
            ' Special surfaces get a prefix before the two-digit number, for example "STP03" when
            ' ASTOP is 3. The ElseIf order decides overlaps: row 0 is always labelled OBJ, and if
            ' ASTOP equals Msurf that row shows STP rather than IMG.
            For i = 0 To Ym
                .Rows.Item(i).HeaderCell.Value = i.ToString("00")
                If i = 0 Then
                    .Rows.Item(i).HeaderCell.Value = ss0 + i.ToString("00")
                ElseIf i = ComAnalysis.ASTOP Then
                    .Rows.Item(i).HeaderCell.Value = ssA + i.ToString("00")
                ElseIf i = Msurf Then
                    .Rows.Item(i).HeaderCell.Value = ss1 + i.ToString("00")
                End If
                .Rows.Item(i).Height = LrowHeight
                .Rows.Item(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
            Next

            ' Each star column is first set to an empty string. This clears markers left from an
            ' earlier redraw, so only the current variables get a "V" further down.
            For j = 0 To Msurf
                Ri = Rd(j)
                .Rows.Item(j).Cells(0).Value = LenDot6format(Ri)
                .Item(1, j).Value = "" 'star
                Thi = Th(j)
                .Item(2, j).Value = LenDot6format(Thi)
                .Item(3, j).Value = "" 'star
                GLnamei = GLname(j)
                .Item(4, j).Value = GLnamei
                .Item(5, j).Value = "" 'star
                For ii = 1 To Nwave
                    Ri = Rn(j, ii)
                    .Item(5 + ii, j).Value = LenDot6format(Ri)
                Next
                Ri = Clap(j)
                .Item(5 + Nwave + 1, j).Value = LenDot6format(Ri)
                GLnamei = CAcom(j)
                ' The CAcom and SPCom notes are shown upper-cased regardless of how they are
                ' stored.
                .Item(5 + Nwave + 2, j).Value = VB.UCase(GLnamei)
                GLnamei = SPCom(j)
                .Item(5 + Nwave + 3, j).Value = VB.UCase(GLnamei)

            Next j

            ' Menus go only to rows 1 to Msurf-1, never to the object or image row. Row 1 gets the
            ' solve variants for the radius and thickness stars. The glass star (column 5) and the
            ' two note columns follow their own row ranges. Column 0 is never given a menu because
            ' ii starts at 1.
            For j = 1 To .RowCount - 1
                For ii = 1 To .ColumnCount - 1
                    '2013/04/26 5列目(NV/TH)に、操作メニューを設置　追加
                    If ii = 5 + Nwave + 3 And j >= 1 And j < Msurf Then      '2013/05/02  記載場所のミス修正（SPCOM)
                        .Item(ii, j).ContextMenuStrip = MIVIRO.MnuSP
                    ElseIf ii = 5 + Nwave + 2 And j >= 1 And j < Msurf Then      '2013/05/02  記載場所のミス修正（CACOM)
                        .Item(ii, j).ContextMenuStrip = MIVIRO.MnuCA
                    ElseIf ii = 1 And j = 1 Then
                        .Item(ii, j).ContextMenuStrip = MIVIRO.MnuShapeSolve        'No.0
                    ElseIf ii = 1 And j >= 2 And j <= Msurf - 1 Then
                        .Item(ii, j).ContextMenuStrip = MIVIRO.MnuShape             'No.1~
                    ElseIf ii = 3 And j = 1 Then
                        .Item(ii, j).ContextMenuStrip = MIVIRO.MnuThicSolve         'No.0
                    ElseIf ii = 3 And j >= 2 And j <= Msurf - 1 Then
                        .Item(ii, j).ContextMenuStrip = MIVIRO.MnuThick             'No.1~
                    ElseIf ii = 5 And j >= 2 And j <= Msurf - 1 Then      'No.1~(ＧＬＡＳＳON時には不可)
                        .Item(ii, j).ContextMenuStrip = MIVIRO.MnuIndex
                    End If
                Next
            Next

            Dim jv As Short, Vt As String

            ' Marks variable parameters by code. CV, CC and AD to AG flag the radius star, TH the
            ' thickness star, and N1 or NV the glass star, all on row jVariab(ii). Unknown codes
            ' leave the grid unchanged.
            If Nvariab > 0 Then
                For ii = 0 To Nvariab
                    jv = jVariab(ii)
                    Vt = VariabType(ii)
                    If Vt = "CV" Then
                        .Item(1, jv).Value = "V"
                    ElseIf Vt = "CC" Then
                        .Item(1, jv).Value = "V"
                    ElseIf Vt = "AD" Then
                        .Item(1, jv).Value = "V"
                    ElseIf Vt = "AE" Then
                        .Item(1, jv).Value = "V"
                    ElseIf Vt = "AF" Then
                        .Item(1, jv).Value = "V"
                    ElseIf Vt = "AG" Then
                        .Item(1, jv).Value = "V"
                    ElseIf Vt = "TH" Then
                        .Item(3, jv).Value = "V"
                    ElseIf Vt = "N1" Then
                        .Item(5, jv).Value = "V"
                    ElseIf Vt = "NV" Then
                        .Item(5, jv).Value = "V"
                    End If
                Next
            End If

            Dim Nerror1 As Short
            Dim Nerror2 As Short
            'データチェック
            ConfirmE(Nerror2, Nerror1)

            ' On an Nerror1 from ConfirmE, the grid is shown at once. The wavelength and trailing
            ' columns then keep whatever visibility they had before this call.
            If Nerror1 <> 0 Then
                .Visible = True
                Return
            End If

            ' DispRN = 0 hides all per-wavelength index columns; any other value shows them.
            If DispRN = 0 Then
                For j = 1 To Nwave
                    .Columns.Item(5 + j).Visible = False
                Next
            Else
                For j = 1 To Nwave
                    .Columns.Item(5 + j).Visible = True
                Next
            End If

            .Columns.Item(5 + Nwave + 1).Visible = True
            .Columns.Item(5 + Nwave + 2).Visible = True
            .Columns.Item(5 + Nwave + 3).Visible = True
            .Visible = True
        End With

    End Sub
    ''' <summary>
    ''' Traces one ray from the vertex frame of surface j to surface j+1 and refracts it there. X is
    ''' the axial coordinate and xcos its direction cosine. Outputs are in the new surface's vertex
    ''' frame. ErrFlag is set to 8 on a miss or total internal reflection.
    ''' </summary>
    Public Sub RayTrace(ByRef j, ByRef kwav, ByRef Z, ByRef Y, ByRef X,
                        ByRef zcos, ByRef ycos, ByRef xcos, ByRef Z1, ByRef Y1,
                     ByRef X1, ByRef zcos1, ByRef ycos1, ByRef xcos1, ByRef ErrFlag)

        Dim UU As Double
        Dim GG As Double
        Dim ff As Double
        Dim aa As Double
        Dim MM As Double, HH As Double, GM As Double

        Dim Ci As Double, Cp As Double
        Dim CT As Double, Ti As Double, Ni As Double, Np As Double

        ' j = 0 is object space: the ray travels EntPos to surface 1, and both indices are 1.
        If j > 0 Then
            CT = cv(j)
            Ti = Th(j)
            Ni = Rn(j - 1, kwav)
            Cp = cv(j + 1)
            Np = Rn(j, kwav)
        Else
            CT = 0
            Ti = EntPos
            Ni = 1
            Cp = cv(1)
            Np = 1
        End If

        ' UU is the distance along the ray to the foot of the perpendicular dropped from the next
        ' vertex, which lies at X = Ti. GG is that foot's axial offset from the next vertex. aa is
        ' the squared distance from the vertex to the ray.
        UU = Ti * xcos - (X * xcos + Y * ycos + Z * zcos)
        GG = X + UU * xcos - Ti
        aa = X ^ 2 + Y ^ 2 + Z ^ 2 - UU ^ 2 + Ti ^ 2 - 2 * Ti * X

        ' HH is the squared cosine of the incidence angle on the sphere of curvature Cp. A flat
        ' surface (Cp = 0) gives HH = xcos^2.
        HH = xcos ^ 2 - Cp * (Cp * aa - 2 * GG)
        ' A negative value means the ray misses the next surface, so ErrFlag = 8 and the outputs
        ' are left untouched. ErrFlag is only ever set in this routine and never cleared, so the caller must
        ' clear it.
        If HH < 0 Then
            ErrFlag = 8
            Return
        End If

        MM = Math.Sqrt(HH)

        ' GM is the full path length to the intersection. This form avoids subtracting nearly
        ' equal numbers. Example: Cp = 0, ray on axis at X = 0 with xcos = 1, Ti = 10. Then UU =
        ' 10, GG = 0, aa = 0, MM = 1 and GM = 10, so X1 = Y1 = Z1 = 0.
        GM = UU + (Cp * aa - 2 * GG) / (xcos + MM)
        X1 = X + GM * xcos - Ti
        Y1 = Y + GM * ycos
        Z1 = Z + GM * zcos

        ' A negative argument here means total internal reflection; ErrFlag = 8 as for a miss,
        ' and the output direction cosines are left untouched.
        ff = 1 - (Ni / Np) ^ 2 * (1 - MM ^ 2)
        If ff < 0 Then
            ErrFlag = 8
            Return
        End If
        ff = Math.Sqrt(ff)
        ' Ci scales the surface normal (1 - Cp*X1, -Cp*Y1, -Cp*Z1) in the vector form of Snell's
        ' law. In the axial example ff = 1 and Ci = 1 - Ni/Np, so xcos1 = Ni/Np + 1 - Ni/Np = 1
        ' and the ray stays on axis.
        Ci = ff - (Ni / Np) * MM
        xcos1 = (Ni / Np) * xcos - (Ci * Cp) * X1 + Ci

        ycos1 = (Ni / Np) * ycos - Ci * Cp * Y1
        zcos1 = (Ni / Np) * zcos - Ci * Cp * Z1

    End Sub
    ''' <summary>
    ''' Loads the group-defocus table from Defocus.txt in the current directory on file number 5.
    ''' The file must be closed by this routine before number 5 is reused.
    ''' </summary>
    Public Sub SetDefocus()                 'Group Defocus Default set

        Dim Sline As String
        Dim CH As String
        Dim iColmns As Short
        Dim index As Short, Step1 As Single, Step0 As Single

        FileOpen(5, "Defocus.txt", OpenMode.Input)

        Dim Nrow As Short
        ' The first value read is replaced. The table length comes from the first field of the
        ' next line.
        Input(5, Nrow)                         '87
        Sline = ""
        Sline = LineInput(5)
        nextString(Sline, CH)            '　MaxGroupDefocus,
        Nrow = Val(CH)
        ' Reads Nrow+11 data lines, covering Dstep(-5) to Dstep(Nrow+5); with Nrow = 87 that is 99
        ' lines. Of the three fields on each line, only the third is stored.
        For iColmns = -5 To Nrow + 5                    'Colmns  0 to 87 -5~0 Set Zero
            Sline = LineInput(5)
            nextString(Sline, CH)            ',   0/87
            index = Val(CH)

            nextString(Sline, CH)            ',
            Step1 = Val(CH)       'Step

            nextString(Sline, CH)            ',
            Step0 = Val(CH)       'Step
            'UPGRADE_WARNING: Couldn't resolve default property of object Dstep(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Dstep(iColmns) = Step0   'Actual data
        Next iColmns

        FileClose(5)

    End Sub
    ''' <summary>
    ''' Turns magnification Bmag for surfaces i to j into object distance Obj and back distance
    ''' Back, using the Gauss results. Ercheck = 991 means dx was zero, and Obj and Back are then
    ''' left unchanged.
    ''' </summary>
    Public Sub SetMag(ByRef Bmag As Double, ByRef i As Short, ByRef j As Short, ByRef Obj As Double, ByRef Back As Double, ByRef Ercheck As Short)
        Dim fg2 As Double
        Dim dx, cp1xx, cp2xx As Double, csgn1 As Double
        Dim EnteH As Double
        Dim ExitH As Double

        Ercheck = 0
        Gauss(i, j, ExitH, EnteH, dx, csgn1)              'Gauss01
        If dx = 0 Then
            Ercheck = 991
            Return
        End If
        ' With dx as the power, EnteH becomes the focal length -1/dx. fg2 and ExitH are rescaled
        ' into lengths by the same division.
        EnteH = -1 / dx
        fg2 = (csgn1 - 1) / dx         'dist between f-point
        ExitH = (1 - ExitH) / dx
        '*******************2. Object and Image distance define.
        If Bmag = 0 Then
            ' Zero magnification is treated as an object at 1e15, effectively infinity, so Back
            ' ends as EnteH + ExitH.
            Obj = 1000000000000000.0#
            Back = 0#
            cp1xx = EnteH + Obj
            cp2xx = EnteH + Back
            Obj = cp1xx - fg2
            Back = cp2xx + ExitH
        Else
            ' Obj times Back equals EnteH squared. Example: EnteH = -50 and Bmag = -0.5 give Obj =
            ' -100 and Back = 2500/-100 = -25. Both are then shifted by EnteH, and finally by fg2
            ' and ExitH.
            Obj = -EnteH / Bmag
            Back = EnteH * EnteH / Obj
            cp1xx = EnteH + Obj
            cp2xx = EnteH + Back
            Obj = cp1xx - fg2
            Back = cp2xx + ExitH
        End If
    End Sub
    Public Sub Spline(ByRef n As Object, ByRef EnterX As Object, ByRef F As Object)

    End Sub
    ''' <summary>
    ''' Formats Suuchi for printed output, right-aligned with spaces to 16 characters when MojiNbr
    ''' is 16 and to 13 otherwise.
    ''' </summary>
    Public Function MojiForPri(ByRef Suuchi, ByRef MojiNbr) As Object

        Dim Str As Object
        Dim BigFlag As Object
        'UPGRADE_WARNING: Couldn't resolve default property of object Suuchi. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Str = VB6.Format(Suuchi, "0.00000")       'Delete-mark;
        ' Zero keeps the fixed "0.00000" form. Nonzero values at or above 1e5, or below 1e-5 in
        ' magnitude, switch to scientific notation. For example, 123456.7 becomes "1.234567E+05",
        ' which is padded with one leading space to 13 characters.
        If Suuchi = 0.0# Then

        Else
            'UPGRADE_WARNING: Couldn't resolve default property of object Suuchi. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            BigFlag = (System.Math.Abs(Suuchi) >= 100000.0#)
            'UPGRADE_WARNING: Couldn't resolve default property of object Suuchi. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If BigFlag Or System.Math.Abs(Suuchi) < 0.00001 Then           '2013/09/04  if Then 1行に収まるように変更
                'UPGRADE_WARNING: Couldn't resolve default property of object Str. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Str = VB6.Format(Suuchi, "0.000000E+00")       'Delete-mark;
            End If
        End If
        If MojiNbr = 13 Then
            'UPGRADE_WARNING: Couldn't resolve default property of object Str. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Str = VB6.Format(Str, "@@@@@@@@@@@@@")
        ElseIf MojiNbr = 16 Then
            'UPGRADE_WARNING: Couldn't resolve default property of object Str. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Str = VB6.Format(Str, "@@@@@@@@@@@@@@@@")
        Else
            'UPGRADE_WARNING: Couldn't resolve default property of object Str. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Str = VB6.Format(Str, "@@@@@@@@@@@@@")
        End If
        MojiForPri = Str

    End Function
End Module
