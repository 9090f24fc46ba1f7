' Inserts or deletes a run of lens surfaces, both in the per-surface arrays and in the rows of
' MIVIRO's Lens grid, and only when LensOrAsp is 1. An insert opens InsDelNbrV blank surfaces at
' InsDelStartV and shifts the later surfaces down. A delete removes surfaces InsDelStartV through
' InsDelNbrV and pulls the later surfaces up. In both cases, surface numbers stored elsewhere (the
' aperture stop, pickup references, variable and operand indices) are renumbered by the same
' offset. Limit checks run before anything is changed, and every path that is not cancelled ends
' in ConfirmE.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module DEFINI
    ''' <summary>
    ''' InsDelTemp picks the action: 1 inserts, -1 deletes, and any other value goes straight to
    ''' ConfirmE. InDeError comes back 999 when an insert would pass a surface limit, -999 when a
    ''' delete would go below the minimum, and 0 otherwise.
    ''' </summary>
    Sub InsDel(ByRef InsDelTemp As Short, ByRef InDeError As Short)
        ' Hold the text of grid columns 0 to 4 for the row being moved, so every cell of the
        ' source row is read before the target row is written.
        Dim CurCeOPE, CurCeTILT, CurCeDeCe, CurCeAsp, CurCeOBD As String

        CurCeOPE = "" : CurCeTILT = "" : CurCeDeCe = ""
        CurCeAsp = "" : CurCeOBD = ""


        ' On the insert path, buff1 to buff3 carry wavelength columns 7 to 9 and buff0 carries
        ' column 5+Nwave+1.
        Dim buff0 As String 'For insert
        Dim buff1 As String 'For insert
        Dim buff2 As String ' For insert

        Dim buff3 As String ' For insert

        ' Both branches use these for grid columns 5 and 6 of the row being moved.
        Dim col10 As String 'nd
        Dim col11 As String 'vd


        ' On the delete path, s2 to s4 carry columns 7 to 9 and thStr carries column 5+Nwave+1. In
        ' both branches, s5 and s6 carry the last two columns and s7 carries column 10.
        Dim s2, s3, thStr, s4, s5, s6, s7 As String ' For insert waves

        s2 = "" : s3 = "" : thStr = ""
        s4 = "" : s5 = "" : s6 = "" : s7 = ""

        ' Cleared first so the caller sees 0 unless a limit check below sets an error code.
        InDeError = 0
        Dim I As Short, II As Short, J As Short, K As Short, L As Short, LL As Short
        Dim M As Short, N As Short, MSuu As Short

        ' Any other LensOrAsp value skips all table and grid changes and only runs ConfirmE.
        If LensOrAsp = 1 Then
            If InsDelTemp = 1 Then 'Insert
                ' For an insert, InsDelNbrV is a count of surfaces; the delete branch reads it as
                ' the last index of the range instead.
                II = InsDelNbrV
                ' This check runs before any array, grid or stop change, so a cancel leaves
                ' everything as it was.
                If DemoFlag <> 0 And (Msurf - 1 + II) > DemoLimLensNbr2 Then
                    Dim Msg As String
                    If Language = "ENG" Then
                        Msg = "Number of surfaces will be larger than Max number (" & CStr(DemoLimLensNbr2)
                        Msg = Msg & " for Lite Edition)."
                        Msg = Msg & " 'Insert' request canceled."
                    Else
                        Msg = "Lite版の面数制限(" & CStr(DemoLimLensNbr2) & ")を超えるので処理を行いません"
                    End If
                    MsgBox(Msg, MsgBoxStyle.OkOnly, AppName)
                    InDeError = 999
                    Exit Sub
                End If

                ' M counts the surfaces from InsDelStartV through Msurf that must slide down. The
                ' first branch gives the same value as the general formula; for example, Msurf 10
                ' with start 4 gives M = 7.
                If (InsDelStartV - 1) = 0 Then
                    M = Msurf
                ElseIf InsDelStartV - 1 >= Msurf Then
                    M = 0
                    If Language = "ENG" Then
                        MsgBox("'Insert' surfaces just before object surface is not permitted.", MsgBoxStyle.OkOnly, AppName)
                    Else
                        MsgBox("第0面より前に面を挿入することはできません。", MsgBoxStyle.OkOnly, AppName)
                    End If
                    My.Forms.MIVIRO.Lens.Focus()
                    Exit Sub
                Else
                    M = Msurf - (InsDelStartV - 1)
                End If
                ' MSuu keeps the old Msurf so the copy loop can still address the source rows
                ' after Msurf has grown.
                MSuu = Msurf
                ' Like the Lite check, this runs before any state changes.
                If (Msurf - 1 + II) > LensUpLimNbr Then
                    If Language = "ENG" Then
                        MsgBox("Number of surfaces will be larger Max number (" & CStr(LensUpLimNbr) & "). Request canceled.", MsgBoxStyle.OkOnly, AppName)
                    Else
                        MsgBox("面数制限(" & CStr(LensUpLimNbr) & ")を超えるので処理を行いません", MsgBoxStyle.OkOnly, AppName)
                    End If
                    InDeError = 999
                    Exit Sub
                End If

                ' A stop at or after the insertion point moves down with its surface, and
                ' IASTOP(2) mirrors the new value. For example, stop 5 with 2 surfaces inserted at
                ' 4 becomes 7.
                If ASTOP >= InsDelStartV Then
                    ASTOP = ASTOP + II
                    IASTOP(1) = IASTOP(1)
                    IASTOP(2) = ASTOP
                End If

                ' The grid grows first so that rows up to the new Msurf exist when the shifted
                ' rows are written into them.
                My.Forms.MIVIRO.Lens.RowCount = My.Forms.MIVIRO.Lens.RowCount + II

                ' Msurf must be updated before the loop because the destination index L is
                ' computed from the new value.
                Msurf = Msurf + II

                ' Header prefixes for the object, stop and image rows, in the UI language.
                Dim OBJ, STP, IMG As String
                If Language = "ENG" Then
                    OBJ = "OBJ"
                    STP = "STP"
                    IMG = "IMG"
                Else
                    OBJ = "物体面"
                    STP = "絞り面"
                    IMG = "像　面"
                End If

                If M > 0 Then
                    ' Copies from the last surface backwards because source and destination
                    ' overlap. Going top-down reads each source before it is overwritten. For
                    ' Msurf 10 to 12 with start 4, N=1 copies 10 to 12 and N=7 copies 4 to 6.
                    For N = 1 To M
                        L = Msurf - N + 1
                        LL = MSuu - N + 1
                        Rd(L) = Rd(LL) : cv(L) = cv(LL) : Th(L) = Th(LL)
                        GLname(L) = GLname(LL) : GTP(L) = GTP(LL) : IREFL(L) = IREFL(LL)
                        For J = 0 To 5
                            Rn(L, J) = Rn(LL, J)
                        Next J
                        Clap(L) = Clap(LL) : COBS(L) = COBS(LL) : IClap(L) = IClap(LL) : Uclap(L) = Uclap(LL)
                        IobsV(L) = IobsV(LL) : ObsXV(L) = ObsXV(LL) : ObsYV(L) = ObsYV(LL)
                        CAcom(L) = CAcom(LL) : SPCom(L) = SPCom(LL) : IASPV(L) = IASPV(LL)
                        For J = 0 To 4
                            ASPV(L, J) = ASPV(LL, J)
                        Next J
                        Conic(L) = Conic(LL) : ITILT(L) = ITILT(LL)
                        For J = 0 To 3
                            TILT(L, J) = TILT(LL, J)
                        Next J
                        For J = 0 To 2
                            DEC(L, J) = DEC(LL, J)
                        Next J

                        ' Pickup references below the insertion point keep their number, and all
                        ' others gain II so they still name the same surface. With start 4 and II
                        ' 2, reference 3 stays 3 and reference 5 becomes 7.
                        For J = 1 To 3
                            PickCoef(L, J) = PickCoef(LL, J)
                            If PickRefSurf(LL, J) < InsDelStartV Then
                                PickRefSurf(L, J) = PickRefSurf(LL, J)
                            Else
                                PickRefSurf(L, J) = PickRefSurf(LL, J) + II
                            End If
                        Next J

                        iSolvCv(L) = iSolvCv(LL) : iSolvTh(L) = iSolvTh(LL)
                        CvSolV(L) = CvSolV(LL) : ThSolV(L) = ThSolV(LL)

                        ' All cells of source row LL are captured before row L is written; the two
                        ' rows differ by II.
                        CurCeOPE = My.Forms.MIVIRO.Lens.Item(0, LL).Value
                        CurCeTILT = My.Forms.MIVIRO.Lens.Item(1, LL).Value
                        CurCeDeCe = My.Forms.MIVIRO.Lens.Item(2, LL).Value
                        CurCeAsp = My.Forms.MIVIRO.Lens.Item(3, LL).Value
                        CurCeOBD = My.Forms.MIVIRO.Lens.Item(4, LL).Value
                        col10 = My.Forms.MIVIRO.Lens.Item(5, LL).Value
                        col11 = My.Forms.MIVIRO.Lens.Item(6, LL).Value
                        ' Column 6 is always present and columns 7 to 10 exist only up to Nwave,
                        ' so the three trailing columns start at 5+Nwave+1. With Nwave=3, columns
                        ' 6 to 8 are wavelengths and 9 to 11 are trailing.
                        If Nwave >= 2 Then buff1 = My.Forms.MIVIRO.Lens.Item(7, LL).Value
                        If Nwave >= 3 Then buff2 = My.Forms.MIVIRO.Lens.Item(8, LL).Value
                        If Nwave >= 4 Then buff3 = My.Forms.MIVIRO.Lens.Item(9, LL).Value
                        If Nwave = 5 Then s7 = My.Forms.MIVIRO.Lens.Item(10, LL).Value
                        buff0 = My.Forms.MIVIRO.Lens.Item(5 + Nwave + 1, LL).Value
                        s5 = My.Forms.MIVIRO.Lens.Item(5 + Nwave + 2, LL).Value
                        s6 = My.Forms.MIVIRO.Lens.Item(5 + Nwave + 3, LL).Value

                        ' Each moved row is renumbered: OBJ at 0, STP where it matches
                        ' ComAnalysis.ASTOP, IMG at the new Msurf, and a plain two-digit number
                        ' otherwise.
                        My.Forms.MIVIRO.Lens.Rows.Item(L).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
                        My.Forms.MIVIRO.Lens.Rows.Item(L).HeaderCell.Value = L.ToString("00")
                        If L = 0 Then
                            My.Forms.MIVIRO.Lens.Rows.Item(L).HeaderCell.Value = OBJ & (L.ToString("00"))
                        ElseIf L = ComAnalysis.ASTOP Then
                            My.Forms.MIVIRO.Lens.Rows.Item(L).HeaderCell.Value = STP & (L.ToString("00"))
                        ElseIf L = Msurf Then
                            My.Forms.MIVIRO.Lens.Rows.Item(L).HeaderCell.Value = IMG & (L.ToString("00"))
                        End If

                        My.Forms.MIVIRO.Lens.Item(0, L).Value = CurCeOPE
                        My.Forms.MIVIRO.Lens.Item(1, L).Value = CurCeTILT
                        My.Forms.MIVIRO.Lens.Item(2, L).Value = CurCeDeCe
                        My.Forms.MIVIRO.Lens.Item(3, L).Value = CurCeAsp
                        My.Forms.MIVIRO.Lens.Item(4, L).Value = CurCeOBD
                        My.Forms.MIVIRO.Lens.Item(5, L).Value = col10  'nd
                        My.Forms.MIVIRO.Lens.Item(6, L).Value = col11  'cvd

                        If Nwave >= 2 Then My.Forms.MIVIRO.Lens.Item(7, L).Value = buff1
                        If Nwave >= 3 Then My.Forms.MIVIRO.Lens.Item(8, L).Value = buff2
                        If Nwave >= 4 Then My.Forms.MIVIRO.Lens.Item(9, L).Value = buff3
                        ' When Nwave is 5, Nwave+5 is column 10, the same column read into s7
                        ' above.
                        If Nwave = 5 Then My.Forms.MIVIRO.Lens.Item(Nwave + 5, L).Value = s7

                        My.Forms.MIVIRO.Lens.Item(5 + Nwave + 1, L).Value = buff0
                        My.Forms.MIVIRO.Lens.Item(5 + Nwave + 2, L).Value = s5
                        My.Forms.MIVIRO.Lens.Item(5 + Nwave + 3, L).Value = s6

                    Next N
                End If

                ' The new blank surfaces fill the indices vacated by the shift, InsDelStartV to
                ' InsDelStartV+II-1. With start 4 and II 2, these are 4 and 5.
                For N = 1 To II
                    L = InsDelStartV - 1 + N
                    Rd(L) = 0.0# : cv(L) = 0.0#
                    If Rd(L) <> 0.0# Then cv(L) = 1.0# / Rd(L)
                    ' Each new surface is air with all six Rn entries at 1.0, with aperture,
                    ' obscuration, asphere, conic, tilt, decenter, pickup and solve data all
                    ' zeroed.
                    Th(L) = 0.0# : GLname(L) = "AIR" : GTP(L) = "" : IREFL(L) = 0
                    For J = 0 To 5
                        Rn(L, J) = 1.0#
                    Next J
                    Clap(L) = 0.0# : COBS(L) = 0.0# : IClap(L) = 0 : Uclap(L) = 0.0#
                    IobsV(L) = 0 : ObsXV(L) = 0.0# : ObsYV(L) = 0.0#
                    CAcom(L) = "     " : SPCom(L) = "     " : IASPV(L) = 0
                    For J = 0 To 4
                        ASPV(L, J) = 0.0#
                    Next J
                    Conic(L) = 0.0# : ITILT(L) = 0
                    For J = 0 To 3
                        TILT(L, J) = 0.0#
                    Next J
                    For J = 0 To 2
                        DEC(L, J) = 0.0#
                    Next J

                    For J = 1 To 3
                        PickCoef(L, J) = 0.0#
                        PickRefSurf(L, J) = 0
                    Next J

                    iSolvCv(L) = 0 : iSolvTh(L) = 0
                    CvSolV(L) = 0.0# : ThSolV(L) = 0.0#

                    My.Forms.MIVIRO.Lens.Rows.Item(L).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
                    My.Forms.MIVIRO.Lens.Rows.Item(L).HeaderCell.Value = L.ToString("00")
                    If L = 0 Then
                        My.Forms.MIVIRO.Lens.Rows.Item(L).HeaderCell.Value = OBJ & (L.ToString("00"))
                    ElseIf L = ComAnalysis.ASTOP Then
                        My.Forms.MIVIRO.Lens.Rows.Item(L).HeaderCell.Value = STP & (L.ToString("00"))
                    ElseIf L = Msurf Then
                        My.Forms.MIVIRO.Lens.Rows.Item(L).HeaderCell.Value = IMG & (L.ToString("00"))
                    End If

                    ' The grid text mirrors those defaults: AIR in column 4, 1.000000 in each
                    ' wavelength column, and 0.000000 in columns 0 and 5+Nwave+1.
                    My.Forms.MIVIRO.Lens.Item(0, L).Value = "0.000000"
                    My.Forms.MIVIRO.Lens.Item(1, L).Value = " "
                    My.Forms.MIVIRO.Lens.Item(2, L).Value = "0.000000"
                    My.Forms.MIVIRO.Lens.Item(3, L).Value = " "
                    My.Forms.MIVIRO.Lens.Item(4, L).Value = "AIR"
                    My.Forms.MIVIRO.Lens.Item(5, L).Value = " " 'nd
                    My.Forms.MIVIRO.Lens.Item(6, L).Value = "1.000000" 'cvd
                    If Nwave >= 2 Then My.Forms.MIVIRO.Lens.Item(7, L).Value = "1.000000"
                    If Nwave >= 3 Then My.Forms.MIVIRO.Lens.Item(8, L).Value = "1.000000"
                    If Nwave >= 4 Then My.Forms.MIVIRO.Lens.Item(9, L).Value = "1.000000"
                    ' With five wavelengths, column 10 is also set to the 1.000000 default.
                    If Nwave = 5 Then My.Forms.MIVIRO.Lens.Item(Nwave + 5, L).Value = "1.000000"
                    My.Forms.MIVIRO.Lens.Item(5 + Nwave + 1, L).Value = "0.000000"
                    My.Forms.MIVIRO.Lens.Item(5 + Nwave + 2, L).Value = ""
                    My.Forms.MIVIRO.Lens.Item(5 + Nwave + 3, L).Value = ""
                Next N

                '......................Variable-----------------
                If Nvariab > 0 Then
                    ' Variables on surfaces at or after InsDelStartV shift by II, using the same
                    ' rule as the pickup references.
                    For J = 1 To Nvariab
                        If (InsDelStartV - 1) < jVariab(J) Then
                            jVariab(J) = jVariab(J) + II
                        End If
                    Next J
                End If


                '..................Operand
                If Noperand > 0 Then
                    For J = 1 To Noperand
                        ' Operands of the listed types keep jsOpe and jeOpe unchanged. The
                        ' comparison is exact, so the type text must match including trailing
                        ' blanks. For all other operands, the start and end indices are shifted
                        ' independently.
                        If OpeType(J) <> "SPDRAD " And OpeType(J) <> "YFANDY " And OpeType(J) <> "XFANDX " _
                            And OpeType(J) <> "YFANMAX" And OpeType(J) <> "XFANMAX" And OpeType(J) <> "ROBUST" _
                            And OpeType(J) <> "YFANDYA" And OpeType(J) <> "XFANDXA" Then
                            If (InsDelStartV - 1) < jsOpe(J) Then jsOpe(J) = jsOpe(J) + II
                            If (InsDelStartV - 1) < jeOpe(J) Then jeOpe(J) = jeOpe(J) + II
                        End If
                    Next J
                End If
            ElseIf InsDelTemp = -1 Then 'Delete
                ' Here II is the number of deleted surfaces and M is the new Msurf. Deleting 3 to
                ' 5 from Msurf 10 gives II = 3 and M = 7.
                II = InsDelNbrV - InsDelStartV + 1
                K = InsDelStartV
                M = Msurf - II

                ' Checked before anything is changed; a refusal returns -999 and skips ConfirmE.
                If M < LensLoLimNbr Then
                    If Language = "ENG" Then
                        MsgBox("Updated number of surfaces will be smaller than minimum number " & CStr(LensLoLimNbr) & ". Request canceled.", MsgBoxStyle.OkOnly, AppName)

                    Else
                        MsgBox("面数が" & CStr(LensLoLimNbr) & "より小さくなるので削除は行いません", MsgBoxStyle.OkOnly, AppName)
                    End If
                    InDeError = -999
                    Exit Sub
                End If

                ' A stop after the range moves up by II. A stop inside the range becomes
                ' InsDelStartV, the index its successor slides into. Deleting 3 to 5 turns stop 7
                ' into 4 and stop 4 into 3.
                If ASTOP >= InsDelStartV Then
                    If ASTOP > InsDelNbrV Then
                        ASTOP = ASTOP - II
                    ElseIf ASTOP < InsDelStartV Then
                        ASTOP = ASTOP
                    Else
                        ASTOP = InsDelStartV
                    End If
                    IASTOP(1) = IASTOP(1)
                    IASTOP(2) = ASTOP
                End If

                ' Copying forwards is safe because the source N+II is always ahead of the
                ' destination. For Msurf 10 deleting 3 to 5, N runs 3 to 7 and takes surfaces 6 to
                ' 10.
                For N = K To M
                    Rd(N) = Rd(N + II) : cv(N) = cv(N + II) : Th(N) = Th(N + II)
                    GLname(N) = GLname(N + II) : GTP(N) = GTP(N + II) : IREFL(N) = IREFL(N + II)
                    For J = 0 To 5
                        Rn(N, J) = Rn(N + II, J)
                    Next J
                    Clap(N) = Clap(N + II) : COBS(N) = COBS(N + II) : IClap(N) = IClap(N + II) : Uclap(N) = Uclap(N + II)
                    IobsV(N) = IobsV(N + II) : ObsXV(N) = ObsXV(N + II) : ObsYV(N) = ObsYV(N + II)
                    CAcom(N) = CAcom(N + II) : SPCom(N) = SPCom(N + II) : IASPV(N) = IASPV(N + II)
                    For J = 0 To 4
                        ASPV(N, J) = ASPV(N + II, J)
                    Next J
                    Conic(N) = Conic(N + II) : ITILT(N) = ITILT(N + II)
                    For J = 0 To 3
                        TILT(N, J) = TILT(N + II, J)
                    Next J
                    For J = 0 To 2
                        DEC(N, J) = DEC(N + II, J)
                    Next J

                    ' References up to InsDelNbrV are kept as they are, and those beyond it drop
                    ' by II. Deleting 3 to 5 turns reference 8 into 5 and leaves reference 2
                    ' alone.
                    For J = 1 To 3
                        PickCoef(N, J) = PickCoef(N + II, J)
                        If PickRefSurf(N + II, J) <= InsDelNbrV Then
                            PickRefSurf(N, J) = PickRefSurf(N + II, J)
                        Else
                            PickRefSurf(N, J) = PickRefSurf(N + II, J) - II
                        End If

                    Next J
                    iSolvCv(N) = iSolvCv(N + II) : iSolvTh(N) = iSolvTh(N + II)
                    CvSolV(N) = CvSolV(N + II) : ThSolV(N) = ThSolV(N + II)

                    ' N-1+II+1 is simply N+II, the same source row the array copy above used.
                    CurCeOPE = My.Forms.MIVIRO.Lens.Item(0, N - 1 + II + 1).Value
                    CurCeTILT = My.Forms.MIVIRO.Lens.Item(1, N - 1 + II + 1).Value
                    CurCeDeCe = My.Forms.MIVIRO.Lens.Item(2, N - 1 + II + 1).Value
                    CurCeAsp = My.Forms.MIVIRO.Lens.Item(3, N - 1 + II + 1).Value
                    CurCeOBD = My.Forms.MIVIRO.Lens.Item(4, N - 1 + II + 1).Value
                    col10 = My.Forms.MIVIRO.Lens.Item(5, N - 1 + II + 1).Value
                    col11 = My.Forms.MIVIRO.Lens.Item(6, N - 1 + II + 1).Value
                    If Nwave >= 2 Then s2 = My.Forms.MIVIRO.Lens.Item(7, N - 1 + II + 1).Value
                    If Nwave >= 3 Then s3 = My.Forms.MIVIRO.Lens.Item(8, N - 1 + II + 1).Value
                    If Nwave >= 4 Then s4 = My.Forms.MIVIRO.Lens.Item(9, N - 1 + II + 1).Value
                    If Nwave = 5 Then s7 = My.Forms.MIVIRO.Lens.Item(10, N - 1 + II + 1).Value
                    thStr = My.Forms.MIVIRO.Lens.Item(5 + Nwave + 1, N - 1 + II + 1).Value
                    s5 = My.Forms.MIVIRO.Lens.Item(5 + Nwave + 2, N - 1 + II + 1).Value
                    s6 = My.Forms.MIVIRO.Lens.Item(5 + Nwave + 3, N - 1 + II + 1).Value

                    ' Moved rows get plain numbers here; the STP and IMG labels are reapplied
                    ' after the loop.
                    My.Forms.MIVIRO.Lens.Rows.Item(N).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
                    My.Forms.MIVIRO.Lens.Rows.Item(N).HeaderCell.Value = N.ToString("00")

                    My.Forms.MIVIRO.Lens.Item(0, N).Value = CurCeOPE
                    My.Forms.MIVIRO.Lens.Item(1, N).Value = CurCeTILT
                    My.Forms.MIVIRO.Lens.Item(2, N).Value = CurCeDeCe
                    My.Forms.MIVIRO.Lens.Item(3, N).Value = CurCeAsp
                    My.Forms.MIVIRO.Lens.Item(4, N).Value = CurCeOBD
                    My.Forms.MIVIRO.Lens.Item(5, N).Value = col10  'nd
                    My.Forms.MIVIRO.Lens.Item(6, N).Value = col11  'cvd

                    If Nwave >= 2 Then My.Forms.MIVIRO.Lens.Item(7, N).Value = s2
                    If Nwave >= 3 Then My.Forms.MIVIRO.Lens.Item(8, N).Value = s3
                    If Nwave >= 4 Then My.Forms.MIVIRO.Lens.Item(9, N).Value = s4
                    If Nwave = 5 Then My.Forms.MIVIRO.Lens.Item(Nwave + 5, N).Value = s7

                    My.Forms.MIVIRO.Lens.Item(5 + Nwave + 1, N).Value = thStr
                    My.Forms.MIVIRO.Lens.Item(5 + Nwave + 2, N).Value = s5
                    My.Forms.MIVIRO.Lens.Item(5 + Nwave + 3, N).Value = s6

                Next N
                ' Trimming removes the last II rows, whose contents have already been copied up.
                My.Forms.MIVIRO.Lens.RowCount = My.Forms.MIVIRO.Lens.RowCount - II
                I = Msurf
                ' Msurf is reduced before labelling so IMG lands on the new last row.
                Msurf = Msurf - II
                My.Forms.MIVIRO.Lens.Rows.Item(L).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
                If Language = "ENG" Then
                    ' The stop label uses ComAnalysis.ASTOP, overwriting the plain number the loop
                    ' may have given that row.
                    My.Forms.MIVIRO.Lens.Rows.Item(ComAnalysis.ASTOP).HeaderCell.Value = "STP" & ComAnalysis.ASTOP.ToString("00")
                    My.Forms.MIVIRO.Lens.Rows.Item(Msurf).HeaderCell.Value = "IMG" & Msurf.ToString("00")
                Else
                    My.Forms.MIVIRO.Lens.Rows.Item(ComAnalysis.ASTOP).HeaderCell.Value = "絞り面" & ComAnalysis.ASTOP.ToString("00")
                    My.Forms.MIVIRO.Lens.Rows.Item(Msurf).HeaderCell.Value = "像  面" & Msurf.ToString("00")
                End If

                '......................Variable-----------------
                If Nvariab > 0 Then
                    ' K-1+II equals InsDelNbrV, so only variables beyond the deleted range move up
                    ' by II; those inside the range keep their index.
                    For J = 1 To Nvariab
                        If (K - 1 + II) < jVariab(J) Then
                            jVariab(J) = jVariab(J) - II
                        End If
                    Next J
                End If
                '..................Operand
                If Noperand > 0 Then
                    For J = 1 To Noperand
                        ' The same operand types are exempt as on insert; for the rest, start and
                        ' end indices beyond the range drop by II.
                        If OpeType(J) <> "SPDRAD " And OpeType(J) <> "YFANDY " And OpeType(J) <> "XFANDX " _
                        And OpeType(J) <> "YFANMAX" And OpeType(J) <> "XFANMAX" And OpeType(J) <> "ROBUST" _
                            And OpeType(J) <> "YFANDYA" And OpeType(J) <> "XFANDXA" Then
                            If (K - 1 + II) < jsOpe(J) Then jsOpe(J) = jsOpe(J) - II
                            If (K - 1 + II) < jeOpe(J) Then jeOpe(J) = jeOpe(J) - II
                        End If
                    Next J
                End If
            End If
        End If

        Dim j1, js As Short
        j1 = 0 : js = 0

        ' Reached after any completed insert or delete, or when no action applied. A nonzero j1
        ' afterwards re-enables the Lens grid.
        ConfirmE(js, j1)
        If j1 <> 0 Then
            My.Forms.MIVIRO.Lens.Enabled = True
        Else
            If LensOrAsp = 2 Then
            End If
        End If
    End Sub
End Module
