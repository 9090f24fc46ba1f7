' Samples the wavefront for a point source by tracing a grid of pupil rays through TSKEW, one
' wavelength at a time, and turns the result into PSF or MTF data. PspreadFAplanatic writes each
' ray's OPDval into WaveMap and a 1 into AmpMap for each transmitted ray on an NfftGrid-square
' grid. It mirrors traced cells to cover the pupil, then derives RMS, peak-valley and a Strehl
' estimate from the filled cells. When FFT2flag is 1 it runs Exe_FFT2forPSF, aberration-free first
' and aberrated second. PSF modes are then handed back with RayInterFace 51, and other modes go on
' to PspreadF_MTF. RayInterFace is held at 0 during tracing while tempRayInterFace keeps the
' caller's mode, and NoTransFlag returns 1 when a wavelength transmits no ray.
Partial Friend Class RayEval1
    Inherits System.Windows.Forms.Form


    ' *****************************************************
    ' * Calculation of PSF/MTF
    ' *****************************************************
    Private Sub PspreadFAplanatic(ByRef NoTransFlag As Short)

        ' Peak and valley start at zero, and the map scan after tracing reseeds them from the
        ' first transmitted cell.
        PeakOpd = 0.0#
        ValleyOpd = 0.0#

        ' Modes 51, 61 and 7 request the FFT pass below and modes 5 and 6 skip it; any other code
        ' leaves FFT2flag as it was.
        If RayInterFace = 5 Then FFT2flag = 0
        If RayInterFace = 51 Then FFT2flag = 1
        If RayInterFace = 6 Then FFT2flag = 0
        If RayInterFace = 61 Then FFT2flag = 1
        If RayInterFace = 7 Then FFT2flag = 1

        ' The FFT grid is twice the pupil sampling, so the pupil fills the central half and the
        ' rest stays zero-padded; NfftGrid2 is the centre index. For NpupilDev 64 this gives
        ' NfftGrid 128, NfftGrid2 64 and Nbin2 32.
        NfftGrid = NpupilDev * 2
        NfftGrid2 = NfftGrid / 2

        Dim a As Double
        Dim i As Double, j As Double, Ndu As Integer, Mgrid As Integer, kk As Integer
        Dim ISW As Integer
        Dim Nbin2 As Integer
        Dim Ibin As Short

        Dim DyPitch As Double, DxPitch As Double, NAimg As Double
        Dim XcosUpPitch As Double, XcosLoPitch As Double
        Dim YcosUpPitch As Double, YcosLoPitch As Double

        ' Nbin2 is the number of steps traced outward from the centre on each side.
        Nbin2 = NpupilDev / 2

        ' With NfftGrid 128 these give NimgGrid 127, NimgGrid2 63 and NfftGrid2B 256, the doubled
        ' first dimension of PointTemp.
        NimgGrid = NfftGrid - 1
        NimgGrid2 = (NimgGrid - 1) / 2
        NfftGrid2B = NfftGrid * 2

        NoTransFlag = 0
        Ibin = 0

        ' ReDim discards earlier contents; arrays run from 0 to NfftGrid, but the maps are filled
        ' and scanned from index 1.
        ReDim WorkX(NfftGrid)
        ReDim WorkY(NfftGrid)
        ReDim WaveMap(NfftGrid, NfftGrid)
        ReDim AmpMap(NfftGrid, NfftGrid)
        ReDim PointTemp(NfftGrid2B, NfftGrid)
        ReDim PointSpread(NfftGrid, NfftGrid)
        ReDim FreePointSpread(NfftGrid, NfftGrid)

        ' Pi, used in the Strehl estimate after the RMS is known.
        a = 3.14159265358979

        ' The caller's mode is kept in tempRayInterFace and RayInterFace is held at 0, so TSKEW
        ' traces plain OPD rays; the early-exit paths put the saved mode back.
        tempRayInterFace = RayInterFace
        RayInterFace = 0

        ' ****************************************
        ' * subrooutine TSKEWの中でPSFの各セル毎のOPDを求める時には、どんな値でもよい。
        If Language = "ENG" Then
            ' Only modes 51 and 61 retitle the output label; other modes keep its current text.
            If tempRayInterFace = 51 Then
                RoutG.Text = "Point Spread Function"
            ElseIf tempRayInterFace = 61 Then
                RoutG.Text = "Diffractive MTF"
            End If
        Else
            If tempRayInterFace = 51 Then
                RoutG.Text = "点像強度分布"
            ElseIf tempRayInterFace = 61 Then
                RoutG.Text = "波動光学的MTF"
            End If
        End If

        Cursor.Current = Cursors.WaitCursor

        Dim RayX As Double, RayY As Double, RayZ As Double
        ' The object point, scaled by SCY0, is the ray start passed to every TSKEW call.
        RayY = RayObjYV * SCY0
        RayX = RayObjXV * SCY0
        RayZ = RayObjZV * SCY0

        Nstop = ASTOP
        Dim JF1 As Short = SPDwaveNbr
        Dim JF0 As Short = 0
        Dim ICLAP As Short
        Dim KZBAD As Short = 1
        Dim IERROR As Short = 0

        Dim Rmax As Double
        Dim dd As Double
        ' The pupil radius comes from SAY1 when ASTOP is 0, otherwise from SAY0, scaled by
        ' EntPupilScale. dd is the cell pitch across the diameter, so Rmax 5 and NpupilDev 64 give
        ' dd 0.15625.
        If ASTOP = 0 Then
            Rmax = SAY1 * EntPupilScale
            dd = Rmax * 2 / NpupilDev
        Else
            Rmax = SAY0 * EntPupilScale
            dd = Rmax * 2 / NpupilDev
        End If
        DyPitch = dd
        DxPitch = dd

        ' For aplanatic aiming above object NA 0.1, the grid is laid out in direction cosines
        ' instead, with each pitch spanning the Lo..Up cosine range over NpupilDev cells.
        If AplanaticAiming = 1 And ObjNA > 0.1 Then
            YcosLoPitch = YcosLo
            YcosUpPitch = YcosUp
            XcosLoPitch = XcosLo
            XcosUpPitch = XcosUp
            DyPitch = (YcosUpPitch - YcosLoPitch) / NpupilDev
            DxPitch = (XcosUpPitch - XcosLoPitch) / NpupilDev
        End If
        NAimg = ImgNA

        iWaveCutOff = 1             ' 2012/02/12

        Dim Ik As Short
        Dim Nspdi1 As Integer, Nspd As Integer
        Dim YI As Double, XI As Double, YcosPyramid As Double, XcosPyramid As Double, RY As Double, CutOffFrq1 As Double

        ' With all wavelengths chosen, the cutoff loop covers only wavelength 1, while the trace
        ' loop below runs over all Nwave. CutOffFrqDel is the frequency step for one cell of the
        ' half grid.
        If SPDwaveNbr = 0 Then      ' All sellected wavelength
            iwStart = 1
            iwEnd = Nwave
            CutOffFrq = 0.0#
            For Ik = 1 To 1
                ' Cutoff is 2 * NA / (WaveLen * 0.001). For example, NAimg = 0.25 and WaveLen =
                ' 500 give 1.0, and CutOffFrqDel = 1.0 / 32 for NfftGrid2 = 32.
                CutOffFrq1 = 2 * NAimg / (WaveLen(Ik) * 0.001)
                CutOffFrqiW(Ik) = CutOffFrq1
                If CutOffFrq1 > CutOffFrq Then
                    iWaveCutOff = Ik
                    CutOffFrq = CutOffFrq1
                    CutOffFrqDel = CutOffFrq / (NfftGrid2)
                End If
            Next
        Else                        ' Sellected One wavelength 単色
            ' A single chosen wavelength is read from index 1 of WaveLen, and only that index is
            ' traced.
            iwStart = 1
            iwEnd = 1
            iWaveCutOff = 1
            CutOffFrq = 2 * NAimg / (WaveLen(iWaveCutOff) * 0.001)
            CutOffFrqiW(iWaveCutOff) = CutOffFrq
            CutOffFrqDel = CutOffFrq / (NfftGrid2)
        End If

        TotalWgt = 0.0#

        Dim M1 As Short, M2 As Short
        Dim YCC As Double, XCC As Double
        Dim Ik2 As Short, Jk2 As Short, Ik3 As Short, Jk3 As Short, Ik4 As Short, Jk4 As Short, Ik5 As Short, Jk5 As Short, Ik6 As Short, Ik7 As Short
        Dim R2 As Double

        ' TotalWgt sums the weights of the wavelengths that the loop below will visit.
        For Ik = iwStart To iwEnd
            TotalWgt = TotalWgt + WaveWgt(Ik)
        Next

        ' Both maps are cleared before any wavelength is traced, so cells never reached keep zero
        ' amplitude.
        For M1 = 1 To NfftGrid
            For M2 = 1 To NfftGrid
                AmpMap(M1, M2) = 0.0#
                WaveMap(M1, M2) = 0.0#
            Next M2
        Next M1

        i = 0.0#
        ' YCdata is cleared for NfftGrid squared entries, which is 16384 for a 128 grid.
        Mgrid = NfftGrid
        Mgrid = Mgrid * Mgrid
        For kk = 1 To Mgrid
            YCdata(kk) = 0.0#
        Next


        ' 2015/9/1 Ugoki to MTFseikei.Show no tame zengo koko ga hattatsu
        ' ----------------------------------------------
        For iFrq = 1 To MTFstepNbr
            ' Row 0 of both MTF tables starts at zero for each frequency step before any
            ' wavelength adds to them.
            MtfRS(0, iFrq) = 0.0#
            MtfRM(0, iFrq) = 0.0#
        Next
        ' ----------------------------------------------

        For Ik = iwStart To iwEnd

            ' Per-wavelength statistics are reset first, so a skipped wavelength reports zeros.
            DyMax(Ik) = 0.0#
            DxMax(Ik) = 0.0#

            PeakOpdCheck(Ik) = 0.0#
            ValleyOpdCheck(Ik) = 0.0#
            PVopdCheck(Ik) = 0.0#

            ' A zero-weight wavelength gets no trace, no FFT and no MTF.
            If WaveWgt(Ik) = 0.0 Then GoTo LOOP_17 ' 面間光線追跡実施チェック


            ' =======================
            ' Loop by Ik
            ' =======================

            ' Define initial YCC & Xcc 
            j = 0.0#
            ' The grid origin sits half a pitch below and left of the object point (telecentric
            ' input) or of the axis.
            If IncidentTelecen = 1 Then YCC = RayY - dd * 0.5 Else YCC = 0 - dd * 0.5
            If IncidentTelecen = 1 Then XCC = RayX - dd * 0.5 Else XCC = 0 - dd * 0.5

            Nspdi1 = 0
            Nspd = 0

            ' The first pass traces rows NfftGrid2-M1 and columns NfftGrid2-M2, stepping Y and X
            ' down from the origin. Each result is copied to column NfftGrid2+M2, treating the
            ' wavefront as mirror-symmetric across the column axis.
            For M1 = 0 To Nbin2
                If AplanaticAiming = 0 Or ObjNA <= 0.1 Then YI = YCC - M1 * dd Else YcosPyramid = YcosCen - M1 * DyPitch
                For M2 = 0 To Nbin2
                    If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                        XI = XCC - M2 * dd
                    Else
                        XcosPyramid = XcosCen - M2 * DxPitch

                        ' ************************************************************
                        ' revision 35a vectorial ray tracing
                        ' --------------------------------------------------
                        ' Set up OSAY1 * REP scale onto reference sphere
                        ' --------------------------------------------------
                        R2 = 1 - (YcosPyramid ^ 2 + XcosPyramid ^ 2)
                        ' A cosine pair whose squares sum above 1 has no real Z component, so the
                        ' cell stays empty.
                        If R2 < 0 Then GoTo LOOP_90

                        ' R2 becomes the Z cosine, signed like the distance Th(0)+EntPupil so that
                        ' the projection lands on the matching side.
                        R2 = Math.Sqrt(R2)
                        If Th(0) + EntPupil < 0.0# Then
                            R2 = -R2
                        End If
                        ' Projects the direction onto the plane at that distance: distance 100
                        ' with Ycos 0.1 and Z cosine 0.995 puts YI about 10.05 from RayY.
                        YI = (Th(0) + EntPupil) * YcosPyramid / R2 + RayY
                        XI = (Th(0) + EntPupil) * XcosPyramid / R2 + RayX
                        ' ************************************************************
                    End If

                    ' 計算された座標をソート
                    RY = Math.Sqrt((XI - XCC) ^ 2 + (YI - YCC) ^ 2)
                    ' Target cells are cleared first, so a ray cut by the aperture or failing in
                    ' TSKEW leaves them dark.
                    Ik2 = NfftGrid2 - M1
                    Jk2 = NfftGrid2 - M2

                    WaveMap(Ik2, Jk2) = 0.0#
                    AmpMap(Ik2, Jk2) = 0.0#

                    If M2 > 0 Then
                        Ik3 = NfftGrid2 - M1
                        Jk3 = NfftGrid2 + M2
                        WaveMap(Ik3, Jk3) = 0.0#
                        AmpMap(Ik3, Jk3) = 0.0#
                    End If

                    ' Cells farther than Rmax from the origin lie outside the pupil. Nspdi1 counts
                    ' two per accepted cell before tracing, even if the ray later fails.
                    If RY > Rmax Then GoTo LOOP_90
                    If M2 = 0 Then
                        Nspdi1 = Nspdi1 + 2
                    ElseIf M2 > 0 Then
                        Nspdi1 = Nspdi1 + 2               ' stehl_ration2
                    End If

                    ' TSKEW runs with RayInterFace 0 and OPDcalFlag 1; afterwards RayInterFace
                    ' gets back the value it held before the call.
                    JF0 = 1
                    ICLAP = 0
                    OPDcalFlag = 1
                    ISW = RayInterFace
                    RayInterFace = 0
                    TSKEW(Ik, JF0, RayY, RayX, RayZ, YI, XI, KZBAD, IERROR)
                    RayInterFace = tempRayInterFace
                    RayInterFace = ISW

                    ' A nonzero ImageOpdError ends the whole routine at once, while a ray error in
                    ' IERRAY(1) only drops this cell.
                    If ImageOpdError <> 0 Then Exit Sub
                    If IERRAY(1) <> 0 Then GoTo LOOP_90 ' if ray error

                    ' 070310 ここからPSF 波面 OPD各セル毎に記録
                    Nspd = Nspd + 1
                    ' Each transmitted ray stores its pupil point, its image offset from the chief
                    ' ray, its OPD and its direction at surface Msurf. DyMax and DxMax keep the
                    ' largest offsets per wavelength.
                    SpdMemory(Nspd, 0) = 0.0#
                    SpdMemory(Nspd, 1) = YI
                    SpdMemory(Nspd, 2) = XI
                    SpdMemory(Nspd, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
                    SpdMemory(Nspd, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
                    SpdMemory(Nspd, 5) = OPDval
                    SpdMemory(Nspd, 6) = DataMemory(Msurf, 10)         ' Nor xa
                    SpdMemory(Nspd, 7) = DataMemory(Msurf, 11)         ' Nor ya
                    SpdMemory(Nspd, 8) = DataMemory(Msurf, 12)         ' Nor za

                    If Math.Abs(SpdMemory(Nspd, 3)) > DyMax(Ik) Then
                        DyMax(Ik) = Math.Abs(SpdMemory(Nspd, 3))
                    End If
                    If Math.Abs(SpdMemory(Nspd, 4)) > DxMax(Ik) Then
                        DxMax(Ik) = Math.Abs(SpdMemory(Nspd, 4))
                    End If

                    ' OpdMemory keeps the ray data at Msurf and at the surface before it.
                    OpdMemory(Nspd, 0) = DataMemory(Msurf, 0)
                    OpdMemory(Nspd, 1) = DataMemory(Msurf - 1, 1)       ' xd
                    OpdMemory(Nspd, 2) = DataMemory(Msurf - 1, 2)       ' yd
                    OpdMemory(Nspd, 3) = DataMemory(Msurf - 1, 3)       ' zd
                    OpdMemory(Nspd, 4) = DataMemory(Msurf - 1, 10)      ' nxa
                    OpdMemory(Nspd, 5) = DataMemory(Msurf - 1, 11)      ' nya
                    OpdMemory(Nspd, 6) = DataMemory(Msurf - 1, 12)      ' nza
                    OpdMemory(Nspd, 7) = DataMemory(Msurf, 1)           ' xc
                    OpdMemory(Nspd, 8) = DataMemory(Msurf, 2)           ' yc
                    OpdMemory(Nspd, 9) = DataMemory(Msurf, 3)           ' zc
                    OpdMemory(Nspd, 10) = DataMemory(Msurf - 1, 6)      ' path length
                    OpdMemory(Nspd, 11) = DataMemory(Msurf, 6)          ' path length

                    ' AmpMap set to 1 is what later marks a cell as part of the pupil in the RMS
                    ' scan.
                    WaveMap(Ik2, Jk2) = OPDval
                    AmpMap(Ik2, Jk2) = 1.0#
                    ' 記録終了

                    If M2 > 0 Then
                        ' The mirrored cell is counted in Nspd, although no SpdMemory row is
                        ' written for it.
                        Nspd = Nspd + 1
                        WaveMap(Ik3, Jk3) = OPDval
                        AmpMap(Ik3, Jk3) = 1.0#
                    End If

LOOP_90:
                Next M2

            Next M1

            ' M1 & M2の枠の中は計算するが、一時的な変数（Ik2, Jk2, Ik3, Jk3, rayInterface, Ibin）を戻さない。波長は１個づつなので、このままでよい

            If TADexist = 0# And RayY = 0 And RayX = 0 Then
                ' An on-axis object without TAD data is taken as symmetric top to bottom. Counts
                ' are doubled, and rows NfftGrid2+M1 are copied from rows NfftGrid2+1-M1 (row
                ' NfftGrid2+1 takes row NfftGrid2) instead of being traced.
                Nspdi1 = Nspdi1 * 2
                Nspd = Nspd * 2
                For M1 = 1 To Nbin2
                    For M2 = 1 To Nbin2
                        Ik4 = NfftGrid2 + M1
                        Jk4 = NfftGrid2 + 1 - M2
                        WaveMap(Ik4, Jk4) = WaveMap(NfftGrid2 + 1 - M1, NfftGrid2 + 1 - M2)
                        AmpMap(Ik4, Jk4) = AmpMap(NfftGrid2 + 1 - M1, NfftGrid2 + 1 - M2)
                    Next M2
                Next M1
                ' The second copy fills the right-hand columns NfftGrid2+M2 of the same lower
                ' rows.
                For M1 = 1 To Nbin2
                    For M2 = 1 To Nbin2
                        Ik5 = NfftGrid2 + M1
                        Jk5 = NfftGrid2 + M2
                        WaveMap(Ik5, Jk5) = WaveMap(NfftGrid2 + 1 - M1, NfftGrid2 + M2)
                        AmpMap(Ik5, Jk5) = AmpMap(NfftGrid2 + 1 - M1, NfftGrid2 + M2)
                    Next M2
                Next M1
            Else
                ' Otherwise the lower half is traced: Y steps upward into rows NfftGrid2+M1, and X
                ' starts one pitch right and steps into columns NfftGrid2+1-M2. Each cell is
                ' mirrored to column NfftGrid2+M2.
                For M1 = 1 To Nbin2
                    If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                        YI = YCC + M1 * dd
                    Else
                        ' In cosine space the row and column centres here are shifted by half a
                        ' pitch.
                        YcosPyramid = YcosCen - 0.5 * DyPitch + M1 * DyPitch
                    End If
                    For M2 = 1 To Nbin2
                        If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                            XI = XCC + dd - M2 * dd
                        Else
                            XcosPyramid = XcosCen + 0.5 * DxPitch - M2 * DxPitch

                            ' **************************************
                            ' revision 35
                            ' ----------------------------------------
                            ' Set up OSAY1 * REP scale onto reference sphere
                            ' ----------------------------------------
                            R2 = 1 - (YcosPyramid ^ 2 + XcosPyramid ^ 2)
                            If R2 < 0 Then GoTo LOOP_188

                            R2 = Math.Sqrt(R2)
                            If Th(0) + EntPupil < 0.0# Then
                                R2 = -R2
                            End If
                            YI = (Th(0) + EntPupil) * YcosPyramid / R2 + RayY
                            XI = (Th(0) + EntPupil) * XcosPyramid / R2 + RayX

                            ' 計算された座標をソート
                        End If
                        RY = Math.Sqrt((XI - XCC) ^ 2 + (YI - YCC) ^ 2)
                        Ik6 = NfftGrid2 + M1
                        Jk2 = NfftGrid2 + 1 - M2
                        WaveMap(Ik6, Jk2) = 0.0#
                        AmpMap(Ik6, Jk2) = 0.0#

                        ' M2 starts at 1 in this pass, so the mirror cell is always written.
                        If M2 > 0 Then
                            Ik7 = NfftGrid2 + M1
                            Jk3 = NfftGrid2 + M2
                            WaveMap(Ik7, Jk3) = 0.0#
                            AmpMap(Ik7, Jk3) = 0.0#
                        End If

                        If RY > Rmax Then GoTo LOOP_188
                        If M2 = 0 Then
                            Nspdi1 = Nspdi1 + 2
                        ElseIf M2 > 0 Then
                            Nspdi1 = Nspdi1 + 2               ' stehl_ration2
                        End If

                        JF0 = 1
                        ICLAP = 0
                        OPDcalFlag = 1
                        ISW = RayInterFace
                        RayInterFace = 0
                        TSKEW(Ik, JF0, RayY, RayX, RayZ, YI, XI, KZBAD, IERROR)
                        RayInterFace = ISW

                        If ImageOpdError <> 0 Then Exit Sub
                        If IERRAY(1) <> 0 Then GoTo LOOP_188 ' if ray error
                        ' 070310 ここからPSF 波面 OPD各セル毎に記録
                        Nspd = Nspd + 1
                        SpdMemory(Nspd, 0) = 0.0#
                        SpdMemory(Nspd, 1) = YI
                        SpdMemory(Nspd, 2) = XI
                        SpdMemory(Nspd, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
                        SpdMemory(Nspd, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
                        SpdMemory(Nspd, 5) = OPDval
                        SpdMemory(Nspd, 6) = DataMemory(Msurf, 10)         ' Nor xa
                        SpdMemory(Nspd, 7) = DataMemory(Msurf, 11)         ' Nor ya
                        SpdMemory(Nspd, 8) = DataMemory(Msurf, 12)         ' Nor za

                        If Math.Abs(SpdMemory(Nspd, 3)) > DyMax(Ik) Then
                            DyMax(Ik) = Math.Abs(SpdMemory(Nspd, 3))
                        End If
                        If Math.Abs(SpdMemory(Nspd, 4)) > DxMax(Ik) Then
                            DxMax(Ik) = Math.Abs(SpdMemory(Nspd, 4))
                        End If

                        OpdMemory(Nspd, 0) = DataMemory(Msurf, 0)
                        OpdMemory(Nspd, 1) = DataMemory(Msurf - 1, 1)       ' xd
                        OpdMemory(Nspd, 2) = DataMemory(Msurf - 1, 2)       ' yd
                        OpdMemory(Nspd, 3) = DataMemory(Msurf - 1, 3)       ' zd
                        OpdMemory(Nspd, 4) = DataMemory(Msurf - 1, 10)      ' nxa
                        OpdMemory(Nspd, 5) = DataMemory(Msurf - 1, 11)      ' nya
                        OpdMemory(Nspd, 6) = DataMemory(Msurf - 1, 12)      ' nza
                        OpdMemory(Nspd, 7) = DataMemory(Msurf, 1)           ' xc
                        OpdMemory(Nspd, 8) = DataMemory(Msurf, 2)           ' yc
                        OpdMemory(Nspd, 9) = DataMemory(Msurf, 3)           ' zc
                        OpdMemory(Nspd, 10) = DataMemory(Msurf - 1, 6)      ' path length
                        OpdMemory(Nspd, 11) = DataMemory(Msurf, 6)          ' path length

                        WaveMap(Ik6, Jk2) = OPDval
                        ' 055 追加分---- Peak & Valley値を求める。
                        If Ik = 1 Then
                            ' Peak and valley tracked here for wavelength 1 are replaced by the
                            ' full-map scan below.
                            If PeakOpd < OPDval Then PeakOpd = OPDval
                            If ValleyOpd > OPDval Then ValleyOpd = OPDval
                        End If
                        ' ------- ここまで 描画には用いない --------
                        AmpMap(Ik6, Jk2) = 1.0#
                        ' 記録終了

                        If M2 > 0 Then
                            Nspd = Nspd + 1
                            WaveMap(Ik7, Jk3) = OPDval
                            AmpMap(Ik7, Jk3) = 1.0#
                        End If

LOOP_188:
                    Next M2

                Next M1
            End If

            ' Nspdi1 counts accepted pupil cells and Nspd counts transmitted map cells, both
            ' stored per wavelength.
            Nspdi(Ik) = Nspdi1
            Nspdii(Ik) = Nspd

            ' ------------------
            ' Loop by Ik
            ' ------------------

            Ndu = Nspd * Nspd

            ' No rayが0本でも次のIk (Loop by Ik)に移ると編集できるReduced dataがなくなる。
            ' Nspdが0のRecordを記録する。
            If Nspd <= 0 Then
                ' With no transmitted ray, the routine flags the caller, names the wavelength,
                ' restores the cursor and the saved mode, and stops without processing later
                ' wavelengths.
                NoTransFlag = 1
                If Language = "ENG" Then
                    MsgBox("No ray trnamitted(wavelength " & CInt(Ik) & ")(pspreadfaplanatic1).", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("透過光線がありません(波長" & CInt(Ik) & ")(pspreadfaplanatic1)。", MsgBoxStyle.OkOnly, AppName)
                End If
                Cursor.Current = System.Windows.Forms.Cursors.Default

                ' 恒に，最後に保存しおきたRayInterFaceの値をセット
                RayInterFace = tempRayInterFace
                Exit Sub
            End If

            Dim M5 As Integer
            Dim Deltk As Double
            WvfRms = 0.0#
            M5 = 0
            ' RMS, peak and valley are taken over every cell with nonzero amplitude, measured
            ' about zero rather than about the mean OPD.
            For M1 = 1 To NfftGrid
                For M2 = 1 To NfftGrid
                    If AmpMap(M1, M2) <> 0.0# Then
                        M5 = M5 + 1
                        Deltk = WaveMap(M1, M2)
                        WvfRms = WvfRms + Deltk * Deltk
                        OPDval = Deltk
                        ' The first lit cell seeds peak and valley, so negative-only or
                        ' positive-only maps are handled.
                        If M5 = 1 Then
                            PeakOpd = OPDval
                            ValleyOpd = OPDval
                        Else
                            If PeakOpd < OPDval Then PeakOpd = OPDval
                            If ValleyOpd > OPDval Then ValleyOpd = OPDval
                        End If
                    End If
                Next M2
            Next M1

            ' The same exit applies when no cell in the map is lit.
            If M5 <= 0 Then
                NoTransFlag = 1
                If Language = "ENG" Then
                    MsgBox("No ray trnamitted(wavelength " & CInt(Ik) & ")(pspreadfaplanatic1).", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("透過光線がありません(波長" & CInt(Ik) & ")(pspreadfaplanatic1)。", MsgBoxStyle.OkOnly, AppName)
                End If
                Cursor.Current = System.Windows.Forms.Cursors.Default
                RayInterFace = tempRayInterFace
                Exit Sub
            End If

            WvfRms = WvfRms / M5
            WvfRms = Math.Sqrt(WvfRms)
            ' A WvfRms of 0.05 gives (2·pi·0.05)² ≈ 0.099 and a Strehl estimate of about 0.90; a
            ' large RMS drives it below zero.
            StrehlDefini = 1.0# - (2 * a * WvfRms) ^ 2
            PeakOpdCheck(Ik) = PeakOpd
            ValleyOpdCheck(Ik) = ValleyOpd
            PVopdCheck(Ik) = PeakOpd - ValleyOpd

            ' ***********************************************
            ' revision 30 obt aberration free PSF
            ' -------------------------------------------------
            If FFT2flag = 1 Then
                ' AberrationFree is 1 for the first FFT and 0 for the second, so the
                ' aberration-free PSF is computed from the same maps before the aberrated one.
                AberrationFree = 1
                Call Exe_FFT2forPSF(Ik)
                AberrationFree = 0
                Call Exe_FFT2forPSF(Ik)
            End If

            ' 054 追加 既にPSFが求められていて 055の時にはPSF->MTF計算（PsfMtfオペランドもここで行なう）
            If tempRayInterFace = 5 Or tempRayInterFace = 51 Then       ' 5 -> PSF  51 -> PSF
                ' PSF modes 5 and 51 set RayInterFace to 51, which enables the block after the
                ' loop; every other mode goes on to the MTF for this wavelength.
                RayInterFace = 51
            Else
                Call PspreadF_MTF(Ik)
            End If

LOOP_17:
        Next Ik

        ' 054 追加分
        ' ============
        If RayInterFace = 51 Then     ' LSFの数値解析 IRのみ  TIRより決定される
            ' Copies NOBS entries of YCdata into Ydata and finds the largest value and its index.
            ' Because Lav starts at 0, data with no positive value leaves MaxX at 0.
            Dim Lav As Double
            Dim MaxX As Integer
            Lav = 0.0#
            MaxX = 0
            For kk = 1 To NOBS
                Ydata(kk) = YCdata(kk)
                If Ydata(kk) > Lav Then
                    Lav = Ydata(kk)
                    MaxX = kk
                End If
            Next
        End If

    End Sub

End Class
