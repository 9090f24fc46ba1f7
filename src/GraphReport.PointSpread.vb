' Traces a square grid of rays over the entrance pupil for one field point on the y axis and
' builds, per wavelength, an OPD map (WaveMap), an amplitude mask (AmpMap) and exit-pupil
' coordinates (ExitY, ExitX). Each map is centred in an FFT grid twice the pupil sampling. The
' maps then go to Exe_FFT2forPSF or Exe_DirectPSF, and to PspreadF_MTF for the MTF interfaces.
' ComAnalysis and DEFINI carry the shared state: RayInterFace is saved in tempRayInterFace and
' held at 0 during tracing, and the per-ray results fill SpdMemory, OpdMemory and SpdWV1 for later
' routines. Tracing covers one x half of the pupil and mirrors it, and also mirrors in y when the
' point is on axis and DEFINI.TADexist is 0.
Imports System.IO.StreamWriter
Imports System.IO.StreamReader

Partial Friend Class GraphReport
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' NoTransFlag is set to 0 at the start and to 1 when some wavelength passes no ray; the method
    ''' then stops without processing the later wavelengths.
    ''' </summary>
    Private Sub PspreadF354(ByRef NoTransFlag As Short)
        Dim i, PIC, Ypupil0, YmaxPuV As Double
        Dim ij, i2 As Integer
        Dim YcosMin1, XcosMin1, ImgNA As Double
        Dim ki As Short 'JUDGE
        Dim RayObjXV, RayObjYV, RayObjZV As Double
        Dim wvNbr As Short 'wavelength no.
        Dim SpdAmpl, iv, ispd, RayNbr As Short
        Dim RLcenter, PIYiDEL As Double
        Dim YcosLow1, YcosMax1, XcosLow1, XcosMax1 As Double
        Dim SPDwaveNbrW1 As Short
        Dim ii, IYY As Integer
        Dim YPL, XPL, YcosPi, XcosPi, Px2y2, CutOffFrq4 As Double
        Dim iy, ix As Integer
        Dim YCdMax, XCdmax As Double
        Dim iy1, ix1, iy2, ix2, iy3, ix3, iy4, ix4 As Integer
        Dim EXE As Double
        Dim RayInterFaceSave As Integer
        Dim YD2, YDA2, YimgSize As Double
        Dim RayPassNbr As Integer
        Dim YcosObji, XcosObji As Double
        Dim ExlentMaxY As Double
        Dim JMAX As Integer
        Dim XpupilCen, YpupilCen As Double
        Dim RayMissFlag, RayMissFlag2 As Short

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Peak and valley are reset here and seeded again from the first transmitted cell of each
        ' wavelength further down.
        ComAnalysis.PeakOpd = 0 : ComAnalysis.ValleyOpd = 0
        ' Only interfaces 5, 6 and 61 set FFT2flag; for 51, 7 and any other value it keeps
        ' whatever it held before the call.
        If ComAnalysis.RayInterFace = 5 Then           '### FFT-MTF ###
            ComAnalysis.FFT2flag = 0
        ElseIf ComAnalysis.RayInterFace = 51 Then      '### FFT-PSF ###
        ElseIf ComAnalysis.RayInterFace = 6 Then       '### DirectMTF-RM(FOURIER) ###
            ComAnalysis.FFT2flag = 0
        ElseIf ComAnalysis.RayInterFace = 61 Then      '### DirectMTF-RM(wavefront) ###
            ComAnalysis.FFT2flag = 1
        ElseIf ComAnalysis.RayInterFace = 7 Then       '### (FFT)point image distribution 2 ###
        End If

        ' Both branches give the same sizes. With NpupilDev = 64: NfftGrid 128, NfftGrid2 64,
        ' NfftGrid3 96, NfftGrid4 32, NimgGrid 127, NimgGrid2 63, NfftGrid2B 256, Nhalf 32, so the
        ' pupil fills the central half of the grid.
        If ComAnalysis.FFT2flag <> 0 Or ComAnalysis.FftDirectFlag = 0 Then
            ComAnalysis.NfftGrid = ComAnalysis.NpupilDev * 2
            ComAnalysis.NfftGrid2 = ComAnalysis.NfftGrid / 2.0
        Else
            ComAnalysis.NfftGrid = ComAnalysis.NpupilDev * 2
            ComAnalysis.NfftGrid2 = ComAnalysis.NfftGrid / 2.0
        End If
        ' The conversion to Integer rounds half to even, so an odd NpupilDev such as 65 gives
        ' Nhalf = 32.
        Dim Nhalf As Integer = ComAnalysis.NpupilDev / 2.0
        ComAnalysis.NfftGrid3 = ComAnalysis.NfftGrid * 3 / 4
        ComAnalysis.NfftGrid4 = ComAnalysis.NfftGrid / 4
        ComAnalysis.NimgGrid = ComAnalysis.NfftGrid - 1
        ComAnalysis.NimgGrid2 = (ComAnalysis.NimgGrid - 1) / 2.0
        ComAnalysis.NfftGrid2B = ComAnalysis.NfftGrid * 2
        NoTransFlag = 0
        ki = 0
        ' Arrays are redimensioned from 0 to NfftGrid, but the loops below use indices 1 to
        ' NfftGrid. PointTemp gets twice as many rows as columns.
        ReDim WorkX(ComAnalysis.NfftGrid)
        ReDim WorkY(ComAnalysis.NfftGrid)
        ReDim WaveMap(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim AmpMap(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ComAnalysis.PointTemp(ComAnalysis.NfftGrid2B, ComAnalysis.NfftGrid)
        ReDim ComAnalysis.PointSpread(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ComAnalysis.FreePointSpread(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ExitY(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ExitX(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        PIC = 3.14159265358979
        ' The requested interface is kept in tempRayInterFace, and RayInterFace stays 0 while rays
        ' are traced. The no-ray exits restore it from tempRayInterFace.
        ComAnalysis.tempRayInterFace = ComAnalysis.RayInterFace
        ComAnalysis.RayInterFace = 0
        If ComAnalysis.Language = "ENG" Then
            If ComAnalysis.tempRayInterFace = 51 Then
                My.Forms.RoutG.Text = "Point Spread Function"
            ElseIf ComAnalysis.tempRayInterFace = 61 Then
                My.Forms.RoutG.Text = "Difractive MTF"
            End If
        Else
            If ComAnalysis.tempRayInterFace = 51 Then
                My.Forms.RoutG.Text = "点像強度分布"
            ElseIf ComAnalysis.tempRayInterFace = 61 Then
                My.Forms.RoutG.Text = "波動光学的MTF"
            End If
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Object coordinates are scaled by SCY0. Lines below force X and Z to zero, so the field
        ' point always lies on the y axis, and only Y can differ from zero.
        RayObjYV = DEFINI.RayObjYV * ComAnalysis.SCY0
        RayObjXV = DEFINI.RayObjXV * ComAnalysis.SCY0
        RayObjZV = DEFINI.RayObjZV * ComAnalysis.SCY0
        ' With ray aiming and an object distance of at least 1e8 in magnitude, the object height
        ' comes from TempObjHtRate instead of DEFINI.RayObjYV.
        If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 100000000.0 Then
            RayObjYV = ComAnalysis.TempObjHtRate * ComAnalysis.SCY0
        End If
        RayObjXV = 0.0 * ComAnalysis.SCY0
        RayObjZV = 0.0 * ComAnalysis.SCY0

        '----STOP set
        DEFINI.Nstop = ComAnalysis.ASTOP

        wvNbr = ComAnalysis.SPDwaveNbr
        SpdAmpl = 0
        ispd = 1
        RayNbr = 0
        ' RLcenter is the pupil radius and PIYiDEL the grid step across the diameter. RLcenter = 5
        ' and NpupilDev = 64 give PIYiDEL = 10/64 = 0.15625.
        If ComAnalysis.RayAiming = 1 Then
            RLcenter = DEFINI.Clap(ComAnalysis.ASTOP)
            PIYiDEL = RLcenter * 2.0 / ComAnalysis.NpupilDev
        ElseIf ComAnalysis.ASTOP = 0 Then
            RLcenter = ComAnalysis.SAY1 * ComAnalysis.EntPupilScale
            PIYiDEL = RLcenter * 2.0 / ComAnalysis.NpupilDev
        Else
            RLcenter = ComAnalysis.SAY0 * ComAnalysis.EntPupilScale
            PIYiDEL = RLcenter * 2.0 / ComAnalysis.NpupilDev
        End If
        ' By default the cosine steps equal the spatial step. Aplanatic aiming with ObjNA above
        ' 0.1 replaces them.
        YcosMin1 = PIYiDEL
        XcosMin1 = PIYiDEL
        If ComAnalysis.RayAiming = 1 Then
            '###not availebel for Supermodel refer to SPOTGE
        ElseIf ComAnalysis.AplanaticAiming = 1 And ComAnalysis.ObjNA > 0.1 Then
            YcosLow1 = ComAnalysis.YcosLo
            YcosMax1 = ComAnalysis.YcosUp
            XcosLow1 = ComAnalysis.XcosLo
            XcosMax1 = ComAnalysis.XcosUp
            ' The cosine range is split into NpupilDev steps. YcosLo = -0.2 and YcosUp = 0.2 with
            ' NpupilDev = 64 give a step of 0.00625.
            YcosMin1 = (YcosMax1 - YcosLow1) / ComAnalysis.NpupilDev
            XcosMin1 = (XcosMax1 - XcosLow1) / ComAnalysis.NpupilDev
        End If
        ' RealNAFlag = 1 takes the measured NA; otherwise the nominal image NA sets the cutoff
        ' frequency.
        If ComAnalysis.RealNAFlag = 1 Then
            ImgNA = ComAnalysis.RealNA
        Else
            ImgNA = ComAnalysis.ImgNA
        End If

        ComAnalysis.iWaveCutOff = 1
        ' SPDwaveNbr = 0 traces every wavelength from 1 to Nwave.
        If ComAnalysis.SPDwaveNbr = 0 Then
            iwStart = 1
            iwEnd = DEFINI.Nwave
            ComAnalysis.CutOffFrq = 0.0
            ' Only wavelength 1 sets the cutoff, even when all wavelengths are traced. CutOffFrq =
            ' 2·ImgNA/(WaveLen·0.001): ImgNA = 0.1 and WaveLen = 0.5 give 400, and with NfftGrid2
            ' = 64 CutOffFrqDel is 400/64 = 6.25.
            For SPDwaveNbrW1 = 1 To 1
                CutOffFrq4 = 2.0 * ImgNA / (ComAnalysis.WaveLen(SPDwaveNbrW1) * 0.001)
                ComAnalysis.CutOffFrqiW(SPDwaveNbrW1) = CutOffFrq4
                If CutOffFrq4 > ComAnalysis.CutOffFrq Then
                    ComAnalysis.iWaveCutOff = SPDwaveNbrW1
                    ComAnalysis.CutOffFrq = CutOffFrq4
                    ComAnalysis.CutOffFrqDel = ComAnalysis.CutOffFrq / (ComAnalysis.NfftGrid2)
                End If
            Next SPDwaveNbrW1
        Else
            ' Any nonzero SPDwaveNbr traces wavelength 1 alone, and that wavelength also sets the
            ' cutoff.
            iwStart = 1
            iwEnd = 1
            ComAnalysis.iWaveCutOff = 1
            ComAnalysis.CutOffFrq = 2.0 * ImgNA / (ComAnalysis.WaveLen(ComAnalysis.iWaveCutOff) * 0.001)
            ComAnalysis.CutOffFrqiW(ComAnalysis.iWaveCutOff) = ComAnalysis.CutOffFrq
            ComAnalysis.CutOffFrqDel = ComAnalysis.CutOffFrq / (ComAnalysis.NfftGrid2)
        End If

        ' TotalWgt also counts wavelengths whose weight is zero, even though the loop below skips
        ' them.
        TotalWgt = 0
        For SPDwaveNbrW1 = iwStart To iwEnd
            TotalWgt = TotalWgt + ComAnalysis.WaveWgt(SPDwaveNbrW1)
        Next
        For iy = 1 To ComAnalysis.NfftGrid
            For ix = 1 To ComAnalysis.NfftGrid
                AmpMap(iy, ix) = 0 : WaveMap(iy, ix) = 0
            Next ix
        Next iy

        i = 0.0
        ComAnalysis.SPDYcent(0) = 0.0
        ComAnalysis.SPDXcent(0) = 0.0
        ' YCdata is cleared over NfftGrid² entries from index 1. This method never writes to it,
        ' but it copies it into Ydata at the end.
        ij = ComAnalysis.NfftGrid
        ij = ij * ij
        For i2 = 1 To ij
            DEFINI.YCdata(i2) = 0
        Next
        For iy = 1 To ComAnalysis.NfftGrid
            For ix = 1 To ComAnalysis.NfftGrid
                ComAnalysis.PointSpread(iy, ix) = 0
            Next
        Next
        ' Only row 0 of MtfRS and MtfRM is cleared, for steps 1 to MTFstepNbr.
        For iFrq = 1 To ComAnalysis.MTFstepNbr
            MtfRS(0, iFrq) = 0 : MtfRM(0, iFrq) = 0
        Next

        YcosObji = 0
        XcosObji = 0
        ' The reference chief ray is always traced at wavelength 1, whatever SPDwaveNbr asked for.
        ' Each pupil ray's image offset is taken relative to DEFINI.ChiefMemory.
        wvNbr = 1
        ComAnalysis.ChiefTrace(RayObjYV, RayObjXV, RayObjZV, wvNbr, 0.0, 0.0, RayNbr)
        RSw = 0 : RS = 0 : RMC = 0 : RMS = 0 : RM = 0

        ' Each pass handles one wavelength and ends by passing its maps to the PSF routine, and to
        ' the MTF routine when one is needed.
        For SPDwaveNbrW1 = iwStart To iwEnd
            ComAnalysis.DyMax(SPDwaveNbrW1) = 0 : ComAnalysis.DxMax(SPDwaveNbrW1) = 0
            ComAnalysis.PeakOpdCheck(SPDwaveNbrW1) = 0 : ComAnalysis.ValleyOpdCheck(SPDwaveNbrW1) = 0 : ComAnalysis.PVopdCheck(SPDwaveNbrW1) = 0
            ' The statistics are reset before this skip, so a zero-weight wavelength reports
            ' zeros. Its Nspdi and Nspdii entries are not written.
            If ComAnalysis.WaveWgt(SPDwaveNbrW1) = 0 Then Continue For
            ' The maps are cleared per wavelength, so cells never traced, or skipped by the cosine
            ' test, stay dark and zero.
            For iy = 1 To ComAnalysis.NfftGrid
                For ix = 1 To ComAnalysis.NfftGrid
                    AmpMap(iy, ix) = 0 : WaveMap(iy, ix) = 0
                Next ix
            Next iy
            '-----IS aiming=1 than RayObjXV and RayObjYV recalculate
            If ComAnalysis.RayAiming = 1 Then
                YcosObji = 0
                XcosObji = 0
                ' With ray aiming the chief ray is traced again at the current wavelength before
                ' its pupil grid is built.
                ComAnalysis.ChiefTraceWV(RayObjYV, RayObjXV, RayObjZV, SPDwaveNbrW1, YcosObji, XcosObji, RayNbr)
            End If

            Ypupil0 = 0
            If ComAnalysis.RayAiming = 1 Then
                ' The grid starts half a step off the axis, and the radius test is taken half a
                ' step back from there. With incident telecentricity both follow the object height.
                YCdMax = -PIYiDEL * 0.5
            ElseIf ComAnalysis.IncidentTelecen = 1 Then
                YCdMax = RayObjYV - PIYiDEL * 0.5
            Else
                YCdMax = -PIYiDEL * 0.5
            End If
            If ComAnalysis.RayAiming = 1 Then
                XCdmax = -PIYiDEL * 0.5
            ElseIf ComAnalysis.IncidentTelecen = 1 Then
                XCdmax = RayObjXV - PIYiDEL * 0.5
            Else
                XCdmax = -PIYiDEL * 0.5
            End If
            ' ii counts in-pupil cells two at a time, the traced cell and its x mirror, and is
            ' also the row of SpdWV1. IYY counts rows of SpdMemory and OpdMemory.
            ii = 0 : IYY = 0
            ' This first half covers negative y. With YCdMax = -PIYiDEL/2, iy = 1 gives YPL = -0.5
            ' step and iy = Nhalf gives -(Nhalf - 0.5) steps.
            For iy = 1 To Nhalf
                If ComAnalysis.RayAiming = 1 Then
                    YPL = YCdMax + PIYiDEL - iy * PIYiDEL
                ElseIf ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                    YPL = YCdMax + PIYiDEL - iy * PIYiDEL
                Else
                    ' In the aplanatic branch the grid is laid out in direction cosines: iy = 1
                    ' gives YcosCen - 0.5·YcosMin1.
                    YcosPi = ComAnalysis.YcosCen + 0.5 * YcosMin1 - iy * YcosMin1
                End If
                For ix = 1 To Nhalf
                    If ComAnalysis.RayAiming = 1 Then
                        ' Only negative x is traced. The positive-x column is filled by mirroring
                        ' below.
                        XPL = XCdmax + PIYiDEL - ix * PIYiDEL
                    ElseIf ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                        XPL = XCdmax + PIYiDEL - ix * PIYiDEL
                    Else
                        XcosPi = ComAnalysis.XcosCen + 0.5 * XcosMin1 - ix * XcosMin1
                        ' EXE is the remaining z cosine. Cosine pairs outside the unit circle are
                        ' skipped before their cells are touched.
                        EXE = 1.0 - (YcosPi ^ 2 + XcosPi ^ 2)
                        If EXE < 0 Then
                            Continue For
                        End If
                        EXE = Math.Sqrt(EXE)
                        ' The sign flip makes the pupil offset follow the sign of the cosine
                        ' whatever the sign of the distance. A distance of -50 with Ycos 0.1 and
                        ' Xcos 0 gives EXE ≈ -0.995 and an offset of +5.03 added to RayObjYV.
                        If DEFINI.Th(0) + ComAnalysis.EntPupil < 0 Then EXE = -EXE
                        YPL = (DEFINI.Th(0) + ComAnalysis.EntPupil) * YcosPi / EXE + RayObjYV
                        XPL = (DEFINI.Th(0) + ComAnalysis.EntPupil) * XcosPi / EXE + RayObjXV
                    End If
                    Px2y2 = Math.Sqrt((XPL - XCdmax - PIYiDEL / 2) ^ 2 + (YPL - YCdMax - PIYiDEL / 2) ^ 2)

                    '### for rectangular matrix ###
                    iy1 = ComAnalysis.NfftGrid2 + 1 - iy
                    ' Cell (iy, ix) maps to row NfftGrid2+1-iy. Its mirror maps to column
                    ' NfftGrid2+ix. With NfftGrid2 = 64, iy = 1 and ix = 1 give (64, 64) and (64,
                    ' 65), and Nhalf = 32 reaches row 33.
                    ix1 = ComAnalysis.NfftGrid2 + 1 - ix
                    ' Both cells are zeroed before the trace, so a ray outside the pupil or a
                    ' rejected ray leaves them dark.
                    WaveMap(iy1, ix1) = 0.0
                    AmpMap(iy1, ix1) = 0.0
                    iy2 = ComAnalysis.NfftGrid2 + 1 - iy
                    ix2 = ComAnalysis.NfftGrid2 + ix
                    WaveMap(iy2, ix2) = 0.0
                    AmpMap(iy2, ix2) = 0.0

                    ' In the rectangular branches the distance of the cell centre from the pupil centre is
                    ' PIYiDEL*Sqrt((iy - 0.5)² + (ix - 0.5)²). With Nhalf = 32, cell (20, 26) gives
                    ' Sqrt(1030.5) ≈ 32.10 steps and falls outside RLcenter.
                    If Px2y2 <= RLcenter Then
                        ' ix starts at 1 here, so ii grows by 2 for each in-pupil cell.
                        If ix = 0 Then
                            ii = ii + 2
                        ElseIf ix > 0 Then
                            ii = ii + 2
                        End If
                        If ComAnalysis.RayAiming = 1 Then
                            RayMissFlag = 0
                            XpupilCen = YPL : YpupilCen = XPL
                            ' RayAimingEasy picks the aiming routine. The pupil position, the
                            ' returned coordinates and the IERRAY codes are stored in row ii of
                            ' SpdWV1.
                            If ComAnalysis.RayAimingEasy = 0 Then ComAnalysis.RayStopEasy(XpupilCen, YpupilCen, YPL, XPL, RayMissFlag) Else ComAnalysis.RayStopEP(XpupilCen, YpupilCen, YPL, XPL, RayMissFlag)
                            ComAnalysis.SpdWV1(ii, 1) = YPL : ComAnalysis.SpdWV1(ii, 2) = XPL
                            ComAnalysis.SpdWV1(ii, 3) = XpupilCen : ComAnalysis.SpdWV1(ii, 4) = YpupilCen
                            ComAnalysis.SpdWV1(ii, 5) = ComAnalysis.IERRAY(1) : ComAnalysis.SpdWV1(ii, 6) = ComAnalysis.IERRAY(2)
                        End If
                        SpdAmpl = 1 : iv = 0
                        ' OPDcalFlag is set and RayInterFace is held at 0 around each TSKEW call.
                        ' The saved value is restored right after.
                        ComAnalysis.OPDcalFlag = 1 : RayInterFaceSave = ComAnalysis.RayInterFace : ComAnalysis.RayInterFace = 0
                        If ComAnalysis.RayAiming = 1 Then
                            If RayMissFlag = 0 Then
                                Call ComAnalysis.TSKEW(SPDwaveNbrW1, SpdAmpl, RayObjYV, RayObjXV, RayObjZV, YPL, XPL, ispd, RayNbr)
                            End If
                            ' With aiming, the coordinates recorded for the ray are the aimed
                            ' pupil values instead of the grid position.
                            YPL = XpupilCen : XPL = YpupilCen
                        ElseIf ComAnalysis.RayAiming = 1 And SPDwaveNbrW1 <> 1 Then
                            If ComAnalysis.SpdWV1(ii, 5) = 13 And ComAnalysis.SpdWV1(ii, 6) = 1 Then
                                ComAnalysis.IERRAY(1) = ComAnalysis.SpdWV1(ii, 5) : ComAnalysis.IERRAY(2) = ComAnalysis.SpdWV1(ii, 6)
                            Else
                                YPL = ComAnalysis.SpdWV1(ii, 1) : XPL = ComAnalysis.SpdWV1(ii, 2)
                                Call ComAnalysis.TSKEW(SPDwaveNbrW1, SpdAmpl, RayObjYV, RayObjXV, RayObjZV, YPL, XPL, ispd, RayNbr)
                                YPL = ComAnalysis.SpdWV1(ii, 3) : XPL = ComAnalysis.SpdWV1(ii, 4)
                            End If
                        Else
                            ' Without aiming, TSKEW traces directly from the object point through
                            ' grid position (YPL, XPL).
                            Call ComAnalysis.TSKEW(SPDwaveNbrW1, SpdAmpl, RayObjYV, RayObjXV, RayObjZV, YPL, XPL, ispd, RayNbr)
                        End If
                        ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace
                        ComAnalysis.RayInterFace = RayInterFaceSave
                        ' This exit happens after RayInterFace has been restored from its saved
                        ' value, but it leaves NoTransFlag at 0 and the wait cursor set.
                        If ComAnalysis.ImageOpdError <> 0 Then Exit Sub
                        ' Only rays with IERRAY(1) = 0 are recorded. A failed ray leaves both
                        ' cells zero and uses no SpdMemory row.
                        If ComAnalysis.IERRAY(1) = 0 Then         'eradicate any error ray
                            IYY = IYY + 1
                            ' An SpdMemory row holds pupil y and x (1, 2), image y and x relative
                            ' to the chief ray (3, 4), the OPD (5), and columns 10 to 12 of the
                            ' last surface's DataMemory (6 to 8).
                            ComAnalysis.SpdMemory(IYY, 0) = 0
                            ComAnalysis.SpdMemory(IYY, 1) = YPL : ComAnalysis.SpdMemory(IYY, 2) = XPL
                            ComAnalysis.SpdMemory(IYY, 3) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                            ComAnalysis.SpdMemory(IYY, 4) = DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
                            ComAnalysis.SpdMemory(IYY, 5) = ComAnalysis.OPDval
                            ComAnalysis.SpdMemory(IYY, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                            ComAnalysis.SpdMemory(IYY, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                            ComAnalysis.SpdMemory(IYY, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)
                            ' DyMax and DxMax keep the largest absolute image offset from the
                            ' chief ray for this wavelength.
                            If Math.Abs(ComAnalysis.SpdMemory(IYY, 3)) > ComAnalysis.DyMax(SPDwaveNbrW1) Then
                                ComAnalysis.DyMax(SPDwaveNbrW1) = Math.Abs(ComAnalysis.SpdMemory(IYY, 3))
                            End If
                            If Math.Abs(ComAnalysis.SpdMemory(IYY, 4)) > ComAnalysis.DxMax(SPDwaveNbrW1) Then
                                ComAnalysis.DxMax(SPDwaveNbrW1) = Math.Abs(ComAnalysis.SpdMemory(IYY, 4))
                            End If
                            ' store for Distance2
                            ComAnalysis.OpdMemory(IYY, 0) = DEFINI.DataMemory(DEFINI.Msurf, 0)         'Z-object distance
                            ' OpdMemory keeps the last two surfaces of the trace. Columns 1 to 6
                            ' take positions 1 to 3 and columns 10 to 12 of surface Msurf-1.
                            ' Columns 7 to 9 take positions 1 to 3 of Msurf. Columns 10 and 11
                            ' take column 6 of both surfaces.
                            ComAnalysis.OpdMemory(IYY, 1) = DEFINI.DataMemory(DEFINI.Msurf - 1, 1)
                            ComAnalysis.OpdMemory(IYY, 2) = DEFINI.DataMemory(DEFINI.Msurf - 1, 2)
                            ComAnalysis.OpdMemory(IYY, 3) = DEFINI.DataMemory(DEFINI.Msurf - 1, 3)
                            ComAnalysis.OpdMemory(IYY, 4) = DEFINI.DataMemory(DEFINI.Msurf - 1, 10)
                            ComAnalysis.OpdMemory(IYY, 5) = DEFINI.DataMemory(DEFINI.Msurf - 1, 11)
                            ComAnalysis.OpdMemory(IYY, 6) = DEFINI.DataMemory(DEFINI.Msurf - 1, 12)
                            ComAnalysis.OpdMemory(IYY, 7) = DEFINI.DataMemory(DEFINI.Msurf, 1)
                            ComAnalysis.OpdMemory(IYY, 8) = DEFINI.DataMemory(DEFINI.Msurf, 2)
                            ComAnalysis.OpdMemory(IYY, 9) = DEFINI.DataMemory(DEFINI.Msurf, 3)
                            ComAnalysis.OpdMemory(IYY, 10) = DEFINI.DataMemory(DEFINI.Msurf - 1, 6)
                            ComAnalysis.OpdMemory(IYY, 11) = DEFINI.DataMemory(DEFINI.Msurf, 6)
                            ' YD2 is a ratio along the segment between the last two surfaces. With
                            ' y = 2 on Msurf-1, y = 1.5 on Msurf and YD2 = 0.5, column 12 becomes
                            ' 2 - 0.5·(-0.5) = 2.25, and the mirror row's +YD2 form gives 1.75.
                            YDA2 = -DEFINI.Th(DEFINI.Msurf - 1) + DEFINI.DataMemory(DEFINI.Msurf - 1, 3)
                            YD2 = (-ComAnalysis.SphereImR * DEFINI.DataMemory(DEFINI.Msurf - 1, 12) - YDA2) / YDA2
                            ComAnalysis.OpdMemory(IYY, 12) = DEFINI.DataMemory(DEFINI.Msurf - 1, 1) - YD2 * (DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.DataMemory(DEFINI.Msurf - 1, 1))
                            ComAnalysis.OpdMemory(IYY, 13) = DEFINI.DataMemory(DEFINI.Msurf - 1, 2) - YD2 * (DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.DataMemory(DEFINI.Msurf - 1, 2))

                            ' The traced cell and its x mirror get the same OPD and full
                            ' amplitude. The mirror gets the same ExitY and a negated ExitX.
                            WaveMap(iy1, ix1) = ComAnalysis.OPDval
                            AmpMap(iy1, ix1) = 1.0
                            ExitY(iy1, ix1) = ComAnalysis.OpdMemory(IYY, 12)
                            ExitX(iy1, ix1) = ComAnalysis.OpdMemory(IYY, 13)
                            AmpMap(iy1, ix1) = 1.0
                            ' The extra IYY step reserves a row for the mirror ray, but only its
                            ' OpdMemory columns 12 and 13 are filled.
                            IYY = IYY + 1
                            WaveMap(iy2, ix2) = ComAnalysis.OPDval
                            AmpMap(iy2, ix2) = 1.0
                            ExitY(iy2, ix2) = ExitY(iy1, ix1)
                            ExitX(iy2, ix2) = -ExitX(iy1, ix1)
                            ComAnalysis.OpdMemory(IYY, 12) = DEFINI.DataMemory(DEFINI.Msurf - 1, 1) + YD2 * (DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.DataMemory(DEFINI.Msurf - 1, 1))
                            ComAnalysis.OpdMemory(IYY, 13) = DEFINI.DataMemory(DEFINI.Msurf - 1, 2) + YD2 * (DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.DataMemory(DEFINI.Msurf - 1, 2))
                        Else
                            ' Ray Error
                        End If
                    End If
                Next ix
            Next iy
            ' With no TADexist and the point on axis, the lower half is copied from the upper half
            ' instead of traced. The counts are doubled, but the SpdMemory rows are not copied.
            If DEFINI.TADexist = 0 And RayObjYV = 0.0 And RayObjXV = 0.0 Then
                ii = ii * 2
                IYY = IYY * 2
                For iy = 1 To Nhalf
                    For ix = 1 To Nhalf
                        ' Row NfftGrid2+iy takes the row NfftGrid2+1-iy. With NfftGrid2 = 64, row
                        ' 65 copies row 64 and row 96 copies row 33, and ExitY changes sign.
                        iy3 = ComAnalysis.NfftGrid2 + iy
                        ix3 = ComAnalysis.NfftGrid2 + 1 - ix
                        WaveMap(iy3, ix3) = WaveMap(ComAnalysis.NfftGrid2 + 1 - iy, ComAnalysis.NfftGrid2 + 1 - ix)
                        AmpMap(iy3, ix3) = AmpMap(ComAnalysis.NfftGrid2 + 1 - iy, ComAnalysis.NfftGrid2 + 1 - ix)
                        ExitY(iy3, ix3) = -ExitY(ComAnalysis.NfftGrid2 + 1 - iy, ComAnalysis.NfftGrid2 + 1 - ix)
                        ExitX(iy3, ix3) = ExitX(ComAnalysis.NfftGrid2 + 1 - iy, ComAnalysis.NfftGrid2 + 1 - ix)
                    Next
                Next
                ' The same y mirror is applied to the positive-x columns filled by the x mirroring
                ' above.
                For iy = 1 To Nhalf
                    For ix = 1 To Nhalf
                        iy4 = ComAnalysis.NfftGrid2 + iy
                        ix4 = ComAnalysis.NfftGrid2 + ix
                        WaveMap(iy4, ix4) = WaveMap(ComAnalysis.NfftGrid2 + 1 - iy, ComAnalysis.NfftGrid2 + ix)
                        AmpMap(iy4, ix4) = AmpMap(ComAnalysis.NfftGrid2 + 1 - iy, ComAnalysis.NfftGrid2 + ix)
                        ExitY(iy4, ix4) = -ExitY(ComAnalysis.NfftGrid2 + 1 - iy, ComAnalysis.NfftGrid2 + ix)
                        ExitX(iy4, ix4) = ExitX(ComAnalysis.NfftGrid2 + 1 - iy, ComAnalysis.NfftGrid2 + ix)
                    Next
                Next
            Else
                '-----PUPIL
                For iy = 1 To Nhalf
                    ' The lower half covers positive y. With YCdMax = -PIYiDEL/2, iy = 1 gives
                    ' +0.5 step, and the pupil centre test is the same as above.
                    If ComAnalysis.RayAiming = 1 Then
                        YPL = YCdMax + iy * PIYiDEL
                    ElseIf ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                        YPL = YCdMax + iy * PIYiDEL
                    Else
                        ' Cosine rows now start half a step above YcosCen and grow with iy.
                        YcosPi = ComAnalysis.YcosCen - 0.5 * YcosMin1 + iy * YcosMin1
                    End If
                    For ix = 1 To Nhalf
                        If ComAnalysis.RayAiming = 1 Then
                            XPL = XCdmax + PIYiDEL - ix * PIYiDEL
                        ElseIf ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                            XPL = XCdmax + PIYiDEL - ix * PIYiDEL
                        Else
                            XcosPi = ComAnalysis.XcosCen + 0.5 * XcosMin1 - ix * XcosMin1
                            EXE = 1.0 - (YcosPi ^ 2 + XcosPi ^ 2)
                            If EXE < 0 Then
                                Continue For
                            End If
                            EXE = Math.Sqrt(EXE)
                            If DEFINI.Th(0) + ComAnalysis.EntPupil < 0 Then EXE = -EXE
                            YPL = (DEFINI.Th(0) + ComAnalysis.EntPupil) * YcosPi / EXE + RayObjYV
                            XPL = (DEFINI.Th(0) + ComAnalysis.EntPupil) * XcosPi / EXE + RayObjXV
                        End If

                        ' The radius test uses the same centre and step as the upper half, so the
                        ' two halves form one circle of radius RLcenter.
                        Px2y2 = Math.Sqrt((XPL - XCdmax - PIYiDEL / 2) ^ 2 + (YPL - YCdMax - PIYiDEL / 2) ^ 2)

                        '### for rectangular matrix ###
                        iy3 = ComAnalysis.NfftGrid2 + iy
                        ' With NfftGrid2 = 64, rows 65 to 96 are filled, and column 64 and column
                        ' 65 hold the mirrored pair for ix = 1.
                        ix3 = ComAnalysis.NfftGrid2 + 1 - ix
                        WaveMap(iy3, ix3) = 0.0
                        AmpMap(iy3, ix3) = 0.0
                        iy4 = ComAnalysis.NfftGrid2 + iy
                        ix4 = ComAnalysis.NfftGrid2 + ix
                        WaveMap(iy4, ix4) = 0.0
                        AmpMap(iy4, ix4) = 0.0

                        If Px2y2 <= RLcenter Then
                            If ix = 0 Then
                                ii = ii + 2
                            ElseIf ix > 0 Then
                                ii = ii + 2
                            End If
                            If ComAnalysis.RayAiming = 1 Then
                                ' RayMissFlag2 is a separate miss flag for this half. TSKEW is
                                ' skipped when aiming reports a miss.
                                RayMissFlag2 = 0
                                XpupilCen = YPL : YpupilCen = XPL
                                If ComAnalysis.RayAimingEasy = 0 Then ComAnalysis.RayStopEasy(XpupilCen, YpupilCen, YPL, XPL, RayMissFlag2) Else ComAnalysis.RayStopEP(XpupilCen, YpupilCen, YPL, XPL, RayMissFlag2)
                                ComAnalysis.SpdWV1(ii, 1) = YPL : ComAnalysis.SpdWV1(ii, 2) = XPL
                                ComAnalysis.SpdWV1(ii, 3) = XpupilCen : ComAnalysis.SpdWV1(ii, 4) = YpupilCen
                                ComAnalysis.SpdWV1(ii, 5) = ComAnalysis.IERRAY(1) : ComAnalysis.SpdWV1(ii, 6) = ComAnalysis.IERRAY(2)
                            End If
                            SpdAmpl = 1 : iv = 0
                            ComAnalysis.OPDcalFlag = 1 : RayInterFaceSave = ComAnalysis.RayInterFace : ComAnalysis.RayInterFace = 0
                            If ComAnalysis.RayAiming = 1 Then
                                If RayMissFlag2 = 0 Then
                                    Call ComAnalysis.TSKEW(SPDwaveNbrW1, SpdAmpl, RayObjYV, RayObjXV, RayObjZV, YPL, XPL, ispd, RayNbr)
                                End If
                                YPL = XpupilCen : XPL = YpupilCen
                            ElseIf ComAnalysis.RayAiming = 1 And SPDwaveNbrW1 <> 1 Then
                                If ComAnalysis.SpdWV1(ii, 5) = 13 And ComAnalysis.SpdWV1(ii, 6) = 1 Then
                                    ComAnalysis.IERRAY(1) = ComAnalysis.SpdWV1(ii, 5) : ComAnalysis.IERRAY(2) = ComAnalysis.SpdWV1(ii, 6)
                                Else
                                    YPL = ComAnalysis.SpdWV1(ii, 1) : XPL = ComAnalysis.SpdWV1(ii, 2)
                                    Call ComAnalysis.TSKEW(SPDwaveNbrW1, SpdAmpl, RayObjYV, RayObjXV, RayObjZV, YPL, XPL, ispd, RayNbr)
                                    YPL = ComAnalysis.SpdWV1(ii, 3) : XPL = ComAnalysis.SpdWV1(ii, 4)
                                End If
                            Else
                                Call ComAnalysis.TSKEW(SPDwaveNbrW1, SpdAmpl, RayObjYV, RayObjXV, RayObjZV, YPL, XPL, ispd, RayNbr)
                            End If
                            ComAnalysis.RayInterFace = RayInterFaceSave
                            ' Same early exit as in the upper half.
                            If ComAnalysis.ImageOpdError <> 0 Then Exit Sub
                            ' The record layout matches the upper half. Unlike there, the mirror
                            ' row reserved by the second IYY step gets no OpdMemory columns 12 and
                            ' 13.
                            If ComAnalysis.IERRAY(1) = 0 Then         'eradicate any error ray

                                IYY = IYY + 1
                                ComAnalysis.SpdMemory(IYY, 0) = 0
                                ComAnalysis.SpdMemory(IYY, 1) = YPL : ComAnalysis.SpdMemory(IYY, 2) = XPL
                                ComAnalysis.SpdMemory(IYY, 3) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                                ComAnalysis.SpdMemory(IYY, 4) = DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
                                ComAnalysis.SpdMemory(IYY, 5) = ComAnalysis.OPDval
                                ComAnalysis.SpdMemory(IYY, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                                ComAnalysis.SpdMemory(IYY, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                                ComAnalysis.SpdMemory(IYY, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)
                                If Math.Abs(ComAnalysis.SpdMemory(IYY, 3)) > ComAnalysis.DyMax(SPDwaveNbrW1) Then
                                    ComAnalysis.DyMax(SPDwaveNbrW1) = Math.Abs(ComAnalysis.SpdMemory(IYY, 3))
                                End If
                                If Math.Abs(ComAnalysis.SpdMemory(IYY, 4)) > ComAnalysis.DxMax(SPDwaveNbrW1) Then
                                    ComAnalysis.DxMax(SPDwaveNbrW1) = Math.Abs(ComAnalysis.SpdMemory(IYY, 4))
                                End If
                                ' store for Distance2
                                ComAnalysis.OpdMemory(IYY, 0) = DEFINI.DataMemory(DEFINI.Msurf, 0)         'Z-object distance
                                ComAnalysis.OpdMemory(IYY, 1) = DEFINI.DataMemory(DEFINI.Msurf - 1, 1)
                                ComAnalysis.OpdMemory(IYY, 2) = DEFINI.DataMemory(DEFINI.Msurf - 1, 2)
                                ComAnalysis.OpdMemory(IYY, 3) = DEFINI.DataMemory(DEFINI.Msurf - 1, 3)
                                ComAnalysis.OpdMemory(IYY, 4) = DEFINI.DataMemory(DEFINI.Msurf - 1, 10)
                                ComAnalysis.OpdMemory(IYY, 5) = DEFINI.DataMemory(DEFINI.Msurf - 1, 11)
                                ComAnalysis.OpdMemory(IYY, 6) = DEFINI.DataMemory(DEFINI.Msurf - 1, 12)
                                ComAnalysis.OpdMemory(IYY, 7) = DEFINI.DataMemory(DEFINI.Msurf, 1)
                                ComAnalysis.OpdMemory(IYY, 8) = DEFINI.DataMemory(DEFINI.Msurf, 2)
                                ComAnalysis.OpdMemory(IYY, 9) = DEFINI.DataMemory(DEFINI.Msurf, 3)
                                ComAnalysis.OpdMemory(IYY, 10) = DEFINI.DataMemory(DEFINI.Msurf - 1, 6)
                                ComAnalysis.OpdMemory(IYY, 11) = DEFINI.DataMemory(DEFINI.Msurf, 6)
                                ' Same extrapolation ratio as in the upper half.
                                YDA2 = -DEFINI.Th(DEFINI.Msurf - 1) + DEFINI.DataMemory(DEFINI.Msurf - 1, 3)
                                YD2 = (-ComAnalysis.SphereImR * DEFINI.DataMemory(DEFINI.Msurf - 1, 12) - YDA2) / YDA2
                                ComAnalysis.OpdMemory(IYY, 12) = DEFINI.DataMemory(DEFINI.Msurf - 1, 1) - YD2 * (DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.DataMemory(DEFINI.Msurf - 1, 1))
                                ComAnalysis.OpdMemory(IYY, 13) = DEFINI.DataMemory(DEFINI.Msurf - 1, 2) - YD2 * (DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.DataMemory(DEFINI.Msurf - 1, 2))

                                ' The traced cell (iy3, ix3) and its x mirror (iy4, ix4) get the
                                ' same OPD. The mirror's ExitX is negated.
                                WaveMap(iy3, ix3) = ComAnalysis.OPDval
                                AmpMap(iy3, ix3) = 1.0
                                ExitY(iy3, ix3) = ComAnalysis.OpdMemory(IYY, 12)
                                ExitX(iy3, ix3) = ComAnalysis.OpdMemory(IYY, 13)
                                AmpMap(iy3, ix3) = 1.0
                                IYY = IYY + 1
                                WaveMap(iy4, ix4) = ComAnalysis.OPDval
                                AmpMap(iy4, ix4) = 1.0
                                ExitY(iy4, ix4) = ExitY(iy3, ix3)
                                ExitX(iy4, ix4) = -ExitX(iy3, ix3)
                            Else
                                ' Ray Error
                            End If
                        End If
                    Next ix
                Next iy
            End If

            ' The pupil-cell and ray-row counts are kept per wavelength, after any doubling in the
            ' symmetric case.
            ComAnalysis.Nspdi(SPDwaveNbrW1) = ii : ComAnalysis.Nspdii(SPDwaveNbrW1) = IYY

            YmaxPuV = IYY * IYY
            ' A wavelength with no recorded ray ends the whole method. It restores the cursor and
            ' RayInterFace before leaving.
            If IYY <= 0 Then
                NoTransFlag = 1
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("No ray trnamitted(wavelength " & SPDwaveNbrW1 & ")(pspreadfwide).", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("透過光線がありません(波長" & SPDwaveNbrW1 & ")(pspreadfwide)。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace
                Exit Sub
            End If

            ' #### Step 3.1 RMSOPD RMS-OPD for FFT MTF  ############
            ComAnalysis.WvfRms = 0.0
            ' The RMS is taken about zero, not about the mean. OPDs 0.1, -0.1 and 0.3 give a mean
            ' square of 0.11/3 ≈ 0.0367 and an RMS of about 0.19. OPDval is left holding the last
            ' cell visited.
            RayPassNbr = 0
            For iy = 1 To ComAnalysis.NfftGrid
                For ix = 1 To ComAnalysis.NfftGrid
                    If AmpMap(iy, ix) <> 0.0 Then
                        RayPassNbr = RayPassNbr + 1
                        YimgSize = WaveMap(iy, ix)
                        ComAnalysis.WvfRms = ComAnalysis.WvfRms + YimgSize * YimgSize
                        ComAnalysis.OPDval = YimgSize
                        ' The first transmitted cell seeds both peak and valley, so an
                        ' all-positive map does not report a valley of 0.
                        If RayPassNbr = 1 Then
                            ComAnalysis.PeakOpd = ComAnalysis.OPDval : ComAnalysis.ValleyOpd = ComAnalysis.OPDval
                        Else
                            If ComAnalysis.PeakOpd < ComAnalysis.OPDval Then ComAnalysis.PeakOpd = ComAnalysis.OPDval
                            If ComAnalysis.ValleyOpd > ComAnalysis.OPDval Then ComAnalysis.ValleyOpd = ComAnalysis.OPDval
                        End If
                    End If
                Next ix
            Next iy

            ' This second count also guards the division below against a map with no lit cell.
            If RayPassNbr <= 0 Then
                NoTransFlag = 1
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("No ray trnamitted(wavelength " & SPDwaveNbrW1 & ")(pspreadfwide).", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("透過光線がありません(波長" & SPDwaveNbrW1 & ")(pspreadfwide)。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace
                Exit Sub
            End If
            ComAnalysis.WvfRms = ComAnalysis.WvfRms / RayPassNbr
            ComAnalysis.WvfRms = Math.Sqrt(ComAnalysis.WvfRms)
            ' With WvfRms = 0.05 the value is 1 - (0.314)² ≈ 0.901. Nothing clamps it, so a WvfRms
            ' above 1/(2π) ≈ 0.159 gives a negative value.
            ComAnalysis.StrehlDefini = 1.0 - (2.0 * PIC * ComAnalysis.WvfRms) ^ 2
            ComAnalysis.PeakOpdCheck(SPDwaveNbrW1) = ComAnalysis.PeakOpd : ComAnalysis.ValleyOpdCheck(SPDwaveNbrW1) = ComAnalysis.ValleyOpd   ' ( 1/1000mm)

            ComAnalysis.PVopdCheck(SPDwaveNbrW1) = ComAnalysis.PeakOpd - ComAnalysis.ValleyOpd   ' ( 1/1000mm)

            ' In the FFT path the aberration-free PSF is built first and the aberrated one second.
            ' AberrationFree is shared state and is left at 0 on either path.
            If ComAnalysis.FFT2flag = 1 Or ComAnalysis.FftDirectFlag = 0 Then
                ComAnalysis.AberrationFree = 1
                Call Exe_FFT2forPSF(SPDwaveNbrW1)
                ComAnalysis.AberrationFree = 0
                Call Exe_FFT2forPSF(SPDwaveNbrW1)
            Else
                ComAnalysis.AberrationFree = 0
                Call Exe_DirectPSF(SPDwaveNbrW1)
            End If

            ' PSF requests switch RayInterFace to 51 for the rest of the method. Every other
            ' interface runs the MTF step for this wavelength.
            If ComAnalysis.tempRayInterFace = 5 Or ComAnalysis.tempRayInterFace = 51 Then
                ComAnalysis.RayInterFace = 51
            Else
                Call PspreadF_MTF(SPDwaveNbrW1)
            End If

        Next

        ' For the PSF result, the first NOBS entries of YCdata are copied to Ydata. JMAX records
        ' the first index of the strict maximum, and stays 0 when no entry is above 0.
        If ComAnalysis.RayInterFace = 51 Then
            ExlentMaxY = 0.0
            JMAX = 0
            For i2 = 1 To DEFINI.NOBS
                DEFINI.Ydata(i2) = DEFINI.YCdata(i2)
                If DEFINI.Ydata(i2) > ExlentMaxY Then
                    ExlentMaxY = DEFINI.Ydata(i2)
                    JMAX = i2
                End If
            Next
        End If
    End Sub
End Class
