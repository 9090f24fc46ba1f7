' Samples the wavefront over the pupil for one field point by tracing a grid of rays, then turns
' it into a point spread function and, for MTF codes, an MTF, once per weighted wavelength. For
' each wavelength, one half of the pupil in y is traced on the -x side and mirrored into +x. The
' other half in y is either copied (TADexist 0 and an on-axis object) or traced the same way. The
' WaveMap, AmpMap, ExitY and ExitX grids feed Exe_FFT2forPSF or Exe_DirectPSF and then
' PspreadF_MTF, while counts, OPD statistics and ray records go into shared ComAnalysis and DEFINI
' fields. ChiefTrace runs before any pupil ray, and RayInterFace is parked in tempRayInterFace and
' held at 0 while rays are traced.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Partial Friend Class RayEval1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' NoTransFlag is the only result returned through the argument list. It is set to 0 at the
    ''' start and to 1 when a weighted wavelength yields no usable ray, which ends the procedure
    ''' before later wavelengths. Everything else is written into ComAnalysis, DEFINI and the
    ''' form-level arrays.
    ''' </summary>
    Private Sub PspreadF354(ByRef NoTransFlag As Short)

        Dim YSTOP, XSTOP As Double
        ' yp and xp start as entrance-plane coordinates of the current grid cell; under ray aiming
        ' they are replaced by the stop coordinates after the trace, and those are what get
        ' stored.
        Dim yp, xp As Double
        ' Ycos and Xcos are direction cosines, set only on the aplanatic path where the grid is
        ' laid out in angle rather than height.
        Dim Ycos, Xcos As Double
        Dim IerStop, IerStop2 As Short

        Dim pi As Double
        Dim I0Point As Double
        Dim SumD As Double
        Dim NGRIDSQ As Integer
        Dim NgridAll As Integer
        Dim iData As Integer
        Dim DyCos, DxCos As Double
        Dim dNA As Double
        Dim Idum As Short
        Dim NpupHalf As Integer

        Dim Yobj, Xobj, Zobj As Double
        Dim iwChief As Short
        Dim IorK As Short
        Dim IorC As Short
        Dim iDraw As Short
        Dim IerX As Short

        Dim Rp As Double
        Dim Dgrid As Double
        Dim AngleLoX, AngleLoY As Double
        Dim AngleUpX, AngleUpY As Double

        Dim iw As Short
        Dim nRay, nRayOK As Integer
        Dim CutFrq As Double
        Dim rho As Double
        Dim ii, jj As Integer
        Dim Ystart, Xstart As Double
        ' ip/jp pairs are FFT-grid row and column indices: 1 and 2 for the first traced half in y,
        ' 3 and 4 for the second.
        Dim ip1, jp1, ip2, jp2 As Integer
        Dim ip3, jp3, ip4, jp4 As Integer
        Dim CosZ As Double
        Dim SaveInterFace As Integer
        ' ExitDist and ExitScale are recomputed for every accepted ray to extrapolate its
        ' exit-side point; see the use below.
        Dim ExitScale, ExitDist As Double
        Dim OPDtemp As Double
        Dim Ncount As Integer
        Dim Ydum, Xdum As Double
        Dim MaxY As Double
        Dim iMax As Integer

        Cursor.Current = Cursors.WaitCursor
        ' Peak and valley start at 0 so they read 0 if the procedure stops before any cell is
        ' counted; each wavelength reseeds them from its first lit cell.
        ComAnalysis.PeakOpd = 0
        ComAnalysis.ValleyOpd = 0
        ' FFT2flag follows the incoming interface code: 5 and 6 clear it, 61 sets it, and any
        ' other code keeps the previous value. It later chooses, together with FftDirectFlag,
        ' between FFT and direct PSF evaluation.
        Select Case ComAnalysis.RayInterFace
            Case 5
                ComAnalysis.FFT2flag = 0
            Case 6
                ComAnalysis.FFT2flag = 0
            Case 61
                ComAnalysis.FFT2flag = 1
        End Select

        ' Either way the grid is twice the pupil sampling, so the pupil fills only the central
        ' half of each axis and the rest is zero padding; NpupilDev 64 gives NfftGrid 128 and
        ' NfftGrid2 64.
        If ComAnalysis.FFT2flag <> 0 Or ComAnalysis.FftDirectFlag = 0 Then
            ComAnalysis.NfftGrid = ComAnalysis.NpupilDev * 2
            ComAnalysis.NfftGrid2 = ComAnalysis.NfftGrid / 2
        Else
            ComAnalysis.NfftGrid = ComAnalysis.NpupilDev * 2
            ComAnalysis.NfftGrid2 = ComAnalysis.NfftGrid / 2
        End If

        ' NpupHalf cells are traced along each half-axis. It is an Integer, so an odd NpupilDev is
        ' rounded by VB's conversion (5/2 = 2.5 becomes 2), while even values split exactly, 64
        ' giving 32.
        NpupHalf = ComAnalysis.NpupilDev / 2
        ' With NfftGrid 128 these give NfftGrid3 96, NfftGrid4 32, NimgGrid 127, NimgGrid2 63 and
        ' NfftGrid2B 256; the traced pupil lands in rows and columns NfftGrid4+1 to NfftGrid3,
        ' that is 33 to 96.
        ComAnalysis.NfftGrid3 = ComAnalysis.NfftGrid * 3 / 4
        ComAnalysis.NfftGrid4 = ComAnalysis.NfftGrid / 4
        ComAnalysis.NimgGrid = ComAnalysis.NfftGrid - 1
        ComAnalysis.NimgGrid2 = (ComAnalysis.NimgGrid - 1) / 2
        ComAnalysis.NfftGrid2B = ComAnalysis.NfftGrid * 2
        NoTransFlag = 0
        Idum = 0

        ' ReDim re-creates and zeroes every array on each call. Indices start at 0 but the loops
        ' fill 1 to NfftGrid; PointTemp has twice as many rows as columns.
        ReDim WorkX(ComAnalysis.NfftGrid)
        ReDim WorkY(ComAnalysis.NfftGrid)
        ReDim WaveMap(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim AmpMap(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ComAnalysis.PointTemp(ComAnalysis.NfftGrid2B, ComAnalysis.NfftGrid)
        ReDim ComAnalysis.PointSpread(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ComAnalysis.FreePointSpread(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ExitY(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ExitX(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)

        pi = 3.14159265358979
        ' The caller's interface code is kept in tempRayInterFace while RayInterFace is held at 0.
        ' The no-ray exits put it back, and point-spread codes set it to 51 at the end of each
        ' wavelength.
        ComAnalysis.tempRayInterFace = ComAnalysis.RayInterFace
        ComAnalysis.RayInterFace = 0

        ' Only codes 51 and 61 retitle the RoutG form, in English or Japanese by Language; other
        ' codes leave the title as it was.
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

        Cursor.Current = Cursors.WaitCursor

        ' The object point is scaled by SCY0. With ray aiming and |Th(0)| of 1e8 or more, the Y
        ' height comes from TempObjHtRate instead. X and Z are then forced to 0, so the field
        ' point always lies in the Y-Z plane, which the x-mirroring of rays below relies on.
        Yobj = DEFINI.RayObjYV * ComAnalysis.SCY0
        Xobj = DEFINI.RayObjXV * ComAnalysis.SCY0
        Zobj = DEFINI.RayObjZV * ComAnalysis.SCY0
        If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 100000000.0# Then
            Yobj = ComAnalysis.TempObjHtRate * ComAnalysis.SCY0
        End If
        Xobj = 0 * ComAnalysis.SCY0
        Zobj = 0 * ComAnalysis.SCY0

        ' Nstop must hold the stop index before ChiefTrace and the pupil rays run.
        DEFINI.Nstop = ComAnalysis.ASTOP
        iwChief = ComAnalysis.SPDwaveNbr
        IorK = 0
        iDraw = 1
        IerX = 0

        ' Rp is the radius the ray grid must cover and Dgrid the cell pitch, so NpupilDev cells
        ' span the diameter. Under ray aiming it is the stop's clear aperture; otherwise it is an
        ' entrance-pupil size scaled by EntPupilScale, from SAY1 when ASTOP is 0 and SAY0
        ' otherwise. Rp 5 with NpupilDev 64 gives Dgrid 0.15625.
        If ComAnalysis.RayAiming = 1 Then
            Rp = DEFINI.Clap(ComAnalysis.ASTOP)
            Dgrid = Rp * 2 / ComAnalysis.NpupilDev
        ElseIf ComAnalysis.ASTOP = 0 Then
            Rp = ComAnalysis.SAY1 * ComAnalysis.EntPupilScale
            Dgrid = Rp * 2 / ComAnalysis.NpupilDev
        Else
            Rp = ComAnalysis.SAY0 * ComAnalysis.EntPupilScale
            Dgrid = Rp * 2 / ComAnalysis.NpupilDev
        End If
        ' DyCos and DxCos default to the height pitch and only change on the aplanatic path below.
        DyCos = Dgrid
        DxCos = Dgrid

        ' With aplanatic aiming above ObjNA 0.1, the grid steps through direction cosines: the
        ' range YcosLo..YcosUp is cut into NpupilDev steps, e.g. -0.5 to 0.5 over 64 giving
        ' 0.015625. Ray aiming skips this and keeps height steps.
        If ComAnalysis.RayAiming = 1 Then
        ElseIf ComAnalysis.AplanaticAiming = 1 And ComAnalysis.ObjNA > 0.1 Then
            AngleLoY = ComAnalysis.YcosLo
            AngleUpY = ComAnalysis.YcosUp
            AngleLoX = ComAnalysis.XcosLo
            AngleUpX = ComAnalysis.XcosUp
            DyCos = (AngleUpY - AngleLoY) / ComAnalysis.NpupilDev
            DxCos = (AngleUpX - AngleLoX) / ComAnalysis.NpupilDev
        End If

        ' The cutoff uses the real NA when RealNAFlag is 1, otherwise ImgNA.
        If ComAnalysis.RealNAFlag = 1 Then
            dNA = ComAnalysis.RealNA
        Else
            dNA = ComAnalysis.ImgNA
        End If

        ComAnalysis.iWaveCutOff = 1
        If ComAnalysis.SPDwaveNbr = 0 Then
            ComAnalysis.iwStart = 1
            ComAnalysis.iwEnd = DEFINI.Nwave
            ' CutOffFrq starts at 0 so the first computed cutoff always replaces it and sets
            ' CutOffFrqDel.
            ComAnalysis.CutOffFrq = 0
            ' The cutoff is taken from wavelength 1 alone, so iWaveCutOff stays 1 even when all
            ' wavelengths are summed. dNA 0.1 with WaveLen 0.5 gives 2*0.1/0.0005 = 400, and with
            ' NfftGrid2 at 64 the step CutOffFrqDel is 400/64 = 6.25.
            For iw = 1 To 1
                CutFrq = 2 * dNA / (ComAnalysis.WaveLen(iw) * 0.001)
                ComAnalysis.CutOffFrqiW(iw) = CutFrq
                If CutFrq > ComAnalysis.CutOffFrq Then
                    ComAnalysis.iWaveCutOff = iw
                    ComAnalysis.CutOffFrq = CutFrq
                    ComAnalysis.CutOffFrqDel = ComAnalysis.CutOffFrq / (ComAnalysis.NfftGrid2)
                End If
            Next iw
        Else
            ' A nonzero SPDwaveNbr limits the run to wavelength index 1, with its cutoff and step
            ' computed by the same formula as above.
            ComAnalysis.iwStart = 1
            ComAnalysis.iwEnd = 1
            ComAnalysis.iWaveCutOff = 1
            ComAnalysis.CutOffFrq = 2 * dNA / (ComAnalysis.WaveLen(ComAnalysis.iWaveCutOff) * 0.001)
            ComAnalysis.CutOffFrqiW(ComAnalysis.iWaveCutOff) = ComAnalysis.CutOffFrq
            ComAnalysis.CutOffFrqDel = ComAnalysis.CutOffFrq / (ComAnalysis.NfftGrid2)
        End If

        ' TotalWgt covers only the wavelengths in iwStart..iwEnd, including any with weight 0.
        TotalWgt = 0
        For iw = ComAnalysis.iwStart To ComAnalysis.iwEnd
            TotalWgt += ComAnalysis.WaveWgt(iw)
        Next iw

        ' Cleared here once and again per wavelength inside the loop.
        For ii = 1 To ComAnalysis.NfftGrid
            For jj = 1 To ComAnalysis.NfftGrid
                AmpMap(ii, jj) = 0
                WaveMap(ii, jj) = 0
            Next jj
        Next ii

        I0Point = 0
        ComAnalysis.SPDYcent(0) = 0
        ComAnalysis.SPDXcent(0) = 0

        ' YCdata holds NfftGrid squared entries, 16384 for a 128 grid, and is cleared once before
        ' the wavelength loop; at the end its first NOBS entries are copied into Ydata.
        NgridAll = ComAnalysis.NfftGrid
        NgridAll = NgridAll * NgridAll
        For iData = 1 To NgridAll
            DEFINI.YCdata(iData) = 0
        Next iData

        For ii = 1 To ComAnalysis.NfftGrid
            For jj = 1 To ComAnalysis.NfftGrid
                ComAnalysis.PointSpread(ii, jj) = 0
            Next jj
        Next ii

        ' Only row 0 of MtfRS and MtfRM is cleared, across the MTFstepNbr frequency steps.
        For iFrq = 1 To ComAnalysis.MTFstepNbr
            MtfRS(0, iFrq) = 0
            MtfRM(0, iFrq) = 0
        Next iFrq

        Ydum = 0
        Xdum = 0
        ' The chief ray is traced once at wavelength 1 through pupil point (0, 0) before any pupil
        ' ray; each accepted ray's image displacement below is measured from DEFINI.ChiefMemory.
        ' This overwrites the iwChief value set earlier.
        iwChief = 1
        ComAnalysis.ChiefTrace(Yobj, Xobj, Zobj, iwChief, 0.0#, 0.0#, IerX)

        RSw = 0
        RS = 0
        RMC = 0
        RMS = 0
        RM = 0

        ' Per-wavelength statistics are reset before the weight test, so a zero-weight wavelength
        ' reports zeros. Such a wavelength is skipped whole: no rays, no PSF or MTF, and its Nspdi
        ' and Nspdii entries are not written.
        For iw = ComAnalysis.iwStart To ComAnalysis.iwEnd
            ComAnalysis.DyMax(iw) = 0
            ComAnalysis.DxMax(iw) = 0
            ComAnalysis.PeakOpdCheck(iw) = 0
            ComAnalysis.ValleyOpdCheck(iw) = 0
            ComAnalysis.PVopdCheck(iw) = 0
            If ComAnalysis.WaveWgt(iw) = 0 Then
                Continue For
            End If

            ' Clearing per wavelength keeps a cell this wavelength cannot fill (outside the disc,
            ' vignetted or beyond the direction-cosine sphere) dark rather than holding the
            ' previous wavelength's value.
            For ii = 1 To ComAnalysis.NfftGrid
                For jj = 1 To ComAnalysis.NfftGrid
                    AmpMap(ii, jj) = 0
                    WaveMap(ii, jj) = 0
                Next jj
            Next ii

            ' Under ray aiming the chief ray is aimed again for each wavelength, with zero pupil
            ' offsets.
            If ComAnalysis.RayAiming = 1 Then
                Ydum = 0
                Xdum = 0
                ComAnalysis.ChiefTraceWV(Yobj, Xobj, Zobj, iw, Ydum, Xdum, IerX)
            End If

            SumD = 0
            ' The starts sit half a pitch below the pupil centre: 0 normally, or the object point
            ' with telecentric incidence. With Ystart = -0.5*Dgrid, row ii is centred at -(ii -
            ' 0.5)*Dgrid.
            If ComAnalysis.RayAiming = 1 Then
                Ystart = 0 - Dgrid * 0.5
            ElseIf ComAnalysis.IncidentTelecen = 1 Then
                Ystart = Yobj - Dgrid * 0.5
            Else
                Ystart = 0 - Dgrid * 0.5
            End If
            If ComAnalysis.RayAiming = 1 Then
                Xstart = 0 - Dgrid * 0.5
            ElseIf ComAnalysis.IncidentTelecen = 1 Then
                Xstart = Xobj - Dgrid * 0.5
            Else
                Xstart = 0 - Dgrid * 0.5
            End If

            nRay = 0
            nRayOK = 0
            ' First pass over the -y half; each cell is traced on the -x side and mirrored into
            ' +x. With Dgrid 0.15625, ii = jj = 1 gives yp = xp = -0.078125.
            For ii = 1 To NpupHalf
                If ComAnalysis.RayAiming = 1 Then
                    yp = Ystart + Dgrid - ii * Dgrid
                ElseIf ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                    yp = Ystart + Dgrid - ii * Dgrid
                Else
                    ' On the aplanatic path Ycos steps down from YcosCen by DyCos, centred half a
                    ' step below it for ii = 1.
                    Ycos = ComAnalysis.YcosCen + 0.5 * DyCos - ii * DyCos
                End If
                For jj = 1 To NpupHalf
                    If ComAnalysis.RayAiming = 1 Then
                        xp = Xstart + Dgrid - jj * Dgrid
                    ElseIf ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                        xp = Xstart + Dgrid - jj * Dgrid
                    Else
                        Xcos = ComAnalysis.XcosCen + 0.5 * DxCos - jj * DxCos
                        ' CosZ is the remaining axial direction cosine. When Ycos² + Xcos² exceeds
                        ' 1 no real ray exists and the cell is left dark. Otherwise yp and xp are
                        ' where the ray from the object point meets the plane at distance
                        ' Th(0)+EntPupil. Distance 100 with Ycos 0.6 and Xcos 0 gives CosZ 0.8 and
                        ' yp = 75 + Yobj.
                        CosZ = 1 - (Ycos ^ 2 + Xcos ^ 2)
                        If CosZ < 0 Then
                            Continue For
                        End If
                        CosZ = Math.Sqrt(CosZ)
                        ' Flipping CosZ with a negative distance makes the offset follow the sign
                        ' of Ycos and Xcos whichever side the plane lies on.
                        If DEFINI.Th(0) + ComAnalysis.EntPupil < 0 Then CosZ = -CosZ
                        yp = (DEFINI.Th(0) + ComAnalysis.EntPupil) * Ycos / CosZ + Yobj
                        xp = (DEFINI.Th(0) + ComAnalysis.EntPupil) * Xcos / CosZ + Xobj
                    End If
                    ' rho is the offset from the pupil centre, half a cell above (Xstart, Ystart).
                    ' Only cells whose centres lie within Rp of it are traced, which cuts the square
                    ' grid to a disc.
                    rho = Math.Sqrt((xp - Xstart - Dgrid / 2) ^ 2 + (yp - Ystart - Dgrid / 2) ^ 2)

                    ' For this ray, (ip1, jp1) is the -x cell and (ip2, jp2) its mirror in x. With
                    ' NfftGrid2 64, ii = jj = 1 gives row 64 with columns 64 and 65, and ii = jj =
                    ' 32 gives row 33 with columns 33 and 96. Both are zeroed first so a rejected
                    ' ray leaves them dark.
                    ip1 = ComAnalysis.NfftGrid2 + 1 - ii
                    jp1 = ComAnalysis.NfftGrid2 + 1 - jj
                    WaveMap(ip1, jp1) = 0
                    AmpMap(ip1, jp1) = 0
                    ip2 = ComAnalysis.NfftGrid2 + 1 - ii
                    jp2 = ComAnalysis.NfftGrid2 + jj
                    WaveMap(ip2, jp2) = 0
                    AmpMap(ip2, jp2) = 0

                    ' Only cells within Rp are traced; ii = jj = 1 lies at 0.707*Dgrid. nRay adds
                    ' 2 per candidate (ray plus mirror) whether or not the ray gets through, and
                    ' it indexes the SpdWV1 row.
                    If rho <= Rp Then
                        If jj = 0 Then
                            nRay = nRay + 2
                        ElseIf jj > 0 Then
                            nRay = nRay + 2
                        End If
                        ' Under aiming, RayStopEasy or RayStopEP (chosen by RayAimingEasy) is
                        ' handed the stop target and adjusts yp and xp. The entry point, stop
                        ' point and both IERRAY values go into SpdWV1 row nRay.
                        If ComAnalysis.RayAiming = 1 Then
                            IerStop = 0
                            YSTOP = yp
                            XSTOP = xp
                            If ComAnalysis.RayAimingEasy = 0 Then
                                ComAnalysis.RayStopEasy(YSTOP, XSTOP, yp, xp, IerStop)
                            Else
                                ComAnalysis.RayStopEP(YSTOP, XSTOP, yp, xp, IerStop)
                            End If
                            ComAnalysis.SpdWV1(nRay, 1) = yp
                            ComAnalysis.SpdWV1(nRay, 2) = xp
                            ComAnalysis.SpdWV1(nRay, 3) = YSTOP
                            ComAnalysis.SpdWV1(nRay, 4) = XSTOP
                            ComAnalysis.SpdWV1(nRay, 5) = ComAnalysis.IERRAY(1)
                            ComAnalysis.SpdWV1(nRay, 6) = ComAnalysis.IERRAY(2)
                        End If
                        ' IorK 1 is passed to TSKEW, and OPDcalFlag is raised before the trace
                        ' that OPDval is read from. RayInterFace is held at 0 during the trace and
                        ' set back to SaveInterFace after it.
                        IorK = 1
                        IorC = 0
                        ComAnalysis.OPDcalFlag = 1
                        SaveInterFace = ComAnalysis.RayInterFace
                        ComAnalysis.RayInterFace = 0
                        ' Under aiming, TSKEW runs only when IerStop is 0, and the coordinates
                        ' then recorded for the ray are the stop point, not the entrance-plane
                        ' point.
                        If ComAnalysis.RayAiming = 1 Then
                            If IerStop = 0 Then
                                ComAnalysis.TSKEW(iw, IorK, Yobj, Xobj, Zobj, yp, xp, iDraw, IerX)
                            End If
                            yp = YSTOP
                            xp = XSTOP
                        ElseIf ComAnalysis.RayAiming = 1 And Not (iw = 1) Then
                            If ComAnalysis.SpdWV1(nRay, 5) = 13 And ComAnalysis.SpdWV1(nRay, 6) = 1 Then
                                ComAnalysis.IERRAY(1) = ComAnalysis.SpdWV1(nRay, 5)
                                ComAnalysis.IERRAY(2) = ComAnalysis.SpdWV1(nRay, 6)
                            Else
                                yp = ComAnalysis.SpdWV1(nRay, 1)
                                xp = ComAnalysis.SpdWV1(nRay, 2)
                                ComAnalysis.TSKEW(iw, IorK, Yobj, Xobj, Zobj, yp, xp, iDraw, IerX)
                                yp = ComAnalysis.SpdWV1(nRay, 3)
                                xp = ComAnalysis.SpdWV1(nRay, 4)
                            End If
                        Else
                            ComAnalysis.TSKEW(iw, IorK, Yobj, Xobj, Zobj, yp, xp, iDraw, IerX)
                        End If
                        ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace
                        ComAnalysis.RayInterFace = SaveInterFace
                        ' A nonzero ImageOpdError ends the whole procedure at once, for every
                        ' remaining ray and wavelength, with NoTransFlag left at 0.
                        If ComAnalysis.ImageOpdError <> 0 Then Exit Sub

                        ' IERRAY(1) = 0 accepts the ray. SpdMemory row nRayOK keeps the pupil
                        ' point, the displacement from the chief ray at surface Msurf, OPDval, and
                        ' DataMemory columns 10 to 12 at Msurf. DyMax and DxMax track the largest
                        ' absolute displacement for this wavelength.
                        If ComAnalysis.IERRAY(1) = 0 Then
                            nRayOK = nRayOK + 1
                            ComAnalysis.SpdMemory(nRayOK, 0) = 0
                            ComAnalysis.SpdMemory(nRayOK, 1) = yp
                            ComAnalysis.SpdMemory(nRayOK, 2) = xp
                            ComAnalysis.SpdMemory(nRayOK, 3) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                            ComAnalysis.SpdMemory(nRayOK, 4) = DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
                            ComAnalysis.SpdMemory(nRayOK, 5) = ComAnalysis.OPDval
                            ComAnalysis.SpdMemory(nRayOK, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                            ComAnalysis.SpdMemory(nRayOK, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                            ComAnalysis.SpdMemory(nRayOK, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)
                            If Math.Abs(ComAnalysis.SpdMemory(nRayOK, 3)) > ComAnalysis.DyMax(iw) Then ComAnalysis.DyMax(iw) = Math.Abs(ComAnalysis.SpdMemory(nRayOK, 3))
                            If Math.Abs(ComAnalysis.SpdMemory(nRayOK, 4)) > ComAnalysis.DxMax(iw) Then ComAnalysis.DxMax(iw) = Math.Abs(ComAnalysis.SpdMemory(nRayOK, 4))
                            ' OpdMemory keeps raw DataMemory values from surfaces Msurf-1 and
                            ' Msurf for this ray; columns 12 and 13 hold the extrapolated exit
                            ' point.
                            ComAnalysis.OpdMemory(nRayOK, 0) = DEFINI.DataMemory(DEFINI.Msurf, 0)
                            ComAnalysis.OpdMemory(nRayOK, 1) = DEFINI.DataMemory(DEFINI.Msurf - 1, 1)
                            ComAnalysis.OpdMemory(nRayOK, 2) = DEFINI.DataMemory(DEFINI.Msurf - 1, 2)
                            ComAnalysis.OpdMemory(nRayOK, 3) = DEFINI.DataMemory(DEFINI.Msurf - 1, 3)
                            ComAnalysis.OpdMemory(nRayOK, 4) = DEFINI.DataMemory(DEFINI.Msurf - 1, 10)
                            ComAnalysis.OpdMemory(nRayOK, 5) = DEFINI.DataMemory(DEFINI.Msurf - 1, 11)
                            ComAnalysis.OpdMemory(nRayOK, 6) = DEFINI.DataMemory(DEFINI.Msurf - 1, 12)
                            ComAnalysis.OpdMemory(nRayOK, 7) = DEFINI.DataMemory(DEFINI.Msurf, 1)
                            ComAnalysis.OpdMemory(nRayOK, 8) = DEFINI.DataMemory(DEFINI.Msurf, 2)
                            ComAnalysis.OpdMemory(nRayOK, 9) = DEFINI.DataMemory(DEFINI.Msurf, 3)
                            ComAnalysis.OpdMemory(nRayOK, 10) = DEFINI.DataMemory(DEFINI.Msurf - 1, 6)
                            ComAnalysis.OpdMemory(nRayOK, 11) = DEFINI.DataMemory(DEFINI.Msurf, 6)
                            ' ExitScale sets how far to extrapolate backwards along the final
                            ' segment: point = P(Msurf-1) - ExitScale*(P(Msurf) - P(Msurf-1)).
                            ' With y 1.0 at Msurf-1, 1.5 at Msurf and ExitScale 2, the result is
                            ' 1.0 - 2*0.5 = 0. A zero ExitDist gives an infinite or NaN scale, not
                            ' an error.
                            ExitDist = -DEFINI.Th(DEFINI.Msurf - 1) + DEFINI.DataMemory(DEFINI.Msurf - 1, 3)
                            ExitScale = (-ComAnalysis.SphereImR * DEFINI.DataMemory(DEFINI.Msurf - 1, 12) - ExitDist) / ExitDist
                            ComAnalysis.OpdMemory(nRayOK, 12) = DEFINI.DataMemory(DEFINI.Msurf - 1, 1) - ExitScale * (DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.DataMemory(DEFINI.Msurf - 1, 1))
                            ComAnalysis.OpdMemory(nRayOK, 13) = DEFINI.DataMemory(DEFINI.Msurf - 1, 2) - ExitScale * (DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.DataMemory(DEFINI.Msurf - 1, 2))
                            ' The traced cell gets the OPD with amplitude 1. nRayOK then advances
                            ' for the mirror cell, which takes the same OPD and ExitY with ExitX
                            ' negated; this relies on symmetry about the y-z plane, which holds
                            ' because Xobj is 0.
                            WaveMap(ip1, jp1) = ComAnalysis.OPDval
                            AmpMap(ip1, jp1) = 1
                            ExitY(ip1, jp1) = ComAnalysis.OpdMemory(nRayOK, 12)
                            ExitX(ip1, jp1) = ComAnalysis.OpdMemory(nRayOK, 13)
                            AmpMap(ip1, jp1) = 1
                            nRayOK = nRayOK + 1
                            WaveMap(ip2, jp2) = ComAnalysis.OPDval
                            AmpMap(ip2, jp2) = 1
                            ExitY(ip2, jp2) = ExitY(ip1, jp1)
                            ExitX(ip2, jp2) = -ExitX(ip1, jp1)
                            ComAnalysis.OpdMemory(nRayOK, 12) = DEFINI.DataMemory(DEFINI.Msurf - 1, 1) + ExitScale * (DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.DataMemory(DEFINI.Msurf - 1, 1))
                            ComAnalysis.OpdMemory(nRayOK, 13) = DEFINI.DataMemory(DEFINI.Msurf - 1, 2) + ExitScale * (DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.DataMemory(DEFINI.Msurf - 1, 2))
                        End If
                    End If
                Next jj
            Next ii

            ' With TADexist 0 and an on-axis object, the +y half is copied from the -y half by
            ' reflection in y instead of being traced. Row NfftGrid2+ii takes row NfftGrid2+1-ii
            ' (65 from 64, 96 from 33) with ExitY negated, and both counts double. No SpdMemory or
            ' OpdMemory rows are added for the copies.
            If DEFINI.TADexist = 0 And Yobj = 0 And Xobj = 0 Then
                nRay = nRay * 2
                nRayOK = nRayOK * 2
                For ii = 1 To NpupHalf
                    For jj = 1 To NpupHalf
                        ip3 = ComAnalysis.NfftGrid2 + ii
                        jp3 = ComAnalysis.NfftGrid2 + 1 - jj
                        WaveMap(ip3, jp3) = WaveMap(ComAnalysis.NfftGrid2 + 1 - ii, ComAnalysis.NfftGrid2 + 1 - jj)
                        AmpMap(ip3, jp3) = AmpMap(ComAnalysis.NfftGrid2 + 1 - ii, ComAnalysis.NfftGrid2 + 1 - jj)
                        ExitY(ip3, jp3) = -ExitY(ComAnalysis.NfftGrid2 + 1 - ii, ComAnalysis.NfftGrid2 + 1 - jj)
                        ExitX(ip3, jp3) = ExitX(ComAnalysis.NfftGrid2 + 1 - ii, ComAnalysis.NfftGrid2 + 1 - jj)
                    Next jj
                Next ii
                For ii = 1 To NpupHalf
                    For jj = 1 To NpupHalf
                        ip4 = ComAnalysis.NfftGrid2 + ii
                        jp4 = ComAnalysis.NfftGrid2 + jj
                        WaveMap(ip4, jp4) = WaveMap(ComAnalysis.NfftGrid2 + 1 - ii, ComAnalysis.NfftGrid2 + jj)
                        AmpMap(ip4, jp4) = AmpMap(ComAnalysis.NfftGrid2 + 1 - ii, ComAnalysis.NfftGrid2 + jj)
                        ExitY(ip4, jp4) = -ExitY(ComAnalysis.NfftGrid2 + 1 - ii, ComAnalysis.NfftGrid2 + jj)
                        ExitX(ip4, jp4) = ExitX(ComAnalysis.NfftGrid2 + 1 - ii, ComAnalysis.NfftGrid2 + jj)
                    Next jj
                Next ii
            Else
                ' Otherwise the +y half is traced the same way. Here yp = Ystart + ii*Dgrid, so ii
                ' = 1 is centred at +0.5*Dgrid and fills row NfftGrid2+1.
                For ii = 1 To NpupHalf
                    If ComAnalysis.RayAiming = 1 Then
                        yp = Ystart + ii * Dgrid
                    ElseIf ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                        yp = Ystart + ii * Dgrid
                    Else
                        ' On the aplanatic path Ycos now steps up from YcosCen, mirroring the
                        ' first pass.
                        Ycos = ComAnalysis.YcosCen - 0.5 * DyCos + ii * DyCos
                    End If
                    For jj = 1 To NpupHalf
                        If ComAnalysis.RayAiming = 1 Then
                            xp = Xstart + Dgrid - jj * Dgrid
                        ElseIf ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                            xp = Xstart + Dgrid - jj * Dgrid
                        Else
                            Xcos = ComAnalysis.XcosCen + 0.5 * DxCos - jj * DxCos
                            CosZ = 1 - (Ycos ^ 2 + Xcos ^ 2)
                            If CosZ < 0 Then
                                Continue For
                            End If
                            CosZ = Math.Sqrt(CosZ)
                            If DEFINI.Th(0) + ComAnalysis.EntPupil < 0 Then CosZ = -CosZ
                            yp = (DEFINI.Th(0) + ComAnalysis.EntPupil) * Ycos / CosZ + Yobj
                            xp = (DEFINI.Th(0) + ComAnalysis.EntPupil) * Xcos / CosZ + Xobj
                        End If
                        rho = Math.Sqrt((xp - Xstart - Dgrid / 2) ^ 2 + (yp - Ystart - Dgrid / 2) ^ 2)

                        ' Rows run NfftGrid2+1 upward; the column pair matches the first pass, -x
                        ' cell and its +x mirror.
                        ip3 = ComAnalysis.NfftGrid2 + ii
                        jp3 = ComAnalysis.NfftGrid2 + 1 - jj
                        WaveMap(ip3, jp3) = 0
                        AmpMap(ip3, jp3) = 0
                        ip4 = ComAnalysis.NfftGrid2 + ii
                        jp4 = ComAnalysis.NfftGrid2 + jj
                        WaveMap(ip4, jp4) = 0
                        AmpMap(ip4, jp4) = 0

                        If rho <= Rp Then
                            If jj = 0 Then
                                nRay = nRay + 2
                            ElseIf jj > 0 Then
                                nRay = nRay + 2
                            End If
                            ' The same aiming record as the first pass, indexed by the continuing
                            ' nRay.
                            If ComAnalysis.RayAiming = 1 Then
                                IerStop2 = 0
                                YSTOP = yp
                                XSTOP = xp
                                If ComAnalysis.RayAimingEasy = 0 Then
                                    ComAnalysis.RayStopEasy(YSTOP, XSTOP, yp, xp, IerStop2)
                                Else
                                    ComAnalysis.RayStopEP(YSTOP, XSTOP, yp, xp, IerStop2)
                                End If
                                ComAnalysis.SpdWV1(nRay, 1) = yp
                                ComAnalysis.SpdWV1(nRay, 2) = xp
                                ComAnalysis.SpdWV1(nRay, 3) = YSTOP
                                ComAnalysis.SpdWV1(nRay, 4) = XSTOP
                                ComAnalysis.SpdWV1(nRay, 5) = ComAnalysis.IERRAY(1)
                                ComAnalysis.SpdWV1(nRay, 6) = ComAnalysis.IERRAY(2)
                            End If
                            IorK = 1
                            IorC = 0
                            ComAnalysis.OPDcalFlag = 1
                            SaveInterFace = ComAnalysis.RayInterFace
                            ComAnalysis.RayInterFace = 0
                            If ComAnalysis.RayAiming = 1 Then
                                If IerStop2 = 0 Then
                                    ComAnalysis.TSKEW(iw, IorK, Yobj, Xobj, Zobj, yp, xp, iDraw, IerX)
                                End If
                                yp = YSTOP
                                xp = XSTOP
                            ElseIf ComAnalysis.RayAiming = 1 And Not (iw = 1) Then
                                If ComAnalysis.SpdWV1(nRay, 5) = 13 And ComAnalysis.SpdWV1(nRay, 6) = 1 Then
                                    ComAnalysis.IERRAY(1) = ComAnalysis.SpdWV1(nRay, 5)
                                    ComAnalysis.IERRAY(2) = ComAnalysis.SpdWV1(nRay, 6)
                                Else
                                    yp = ComAnalysis.SpdWV1(nRay, 1)
                                    xp = ComAnalysis.SpdWV1(nRay, 2)
                                    ComAnalysis.TSKEW(iw, IorK, Yobj, Xobj, Zobj, yp, xp, iDraw, IerX)
                                    yp = ComAnalysis.SpdWV1(nRay, 3)
                                    xp = ComAnalysis.SpdWV1(nRay, 4)
                                End If
                            Else
                                ComAnalysis.TSKEW(iw, IorK, Yobj, Xobj, Zobj, yp, xp, iDraw, IerX)
                            End If
                            ' Restored immediately after each trace, as in the first pass.
                            ComAnalysis.RayInterFace = SaveInterFace
                            If ComAnalysis.ImageOpdError <> 0 Then Exit Sub

                            ' Records are added exactly as in the first pass. Only the -x cell's
                            ' data reaches SpdMemory and OpdMemory; the +x cell is filled by
                            ' mirroring.
                            If ComAnalysis.IERRAY(1) = 0 Then
                                nRayOK = nRayOK + 1
                                ComAnalysis.SpdMemory(nRayOK, 0) = 0
                                ComAnalysis.SpdMemory(nRayOK, 1) = yp
                                ComAnalysis.SpdMemory(nRayOK, 2) = xp
                                ComAnalysis.SpdMemory(nRayOK, 3) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                                ComAnalysis.SpdMemory(nRayOK, 4) = DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
                                ComAnalysis.SpdMemory(nRayOK, 5) = ComAnalysis.OPDval
                                ComAnalysis.SpdMemory(nRayOK, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                                ComAnalysis.SpdMemory(nRayOK, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                                ComAnalysis.SpdMemory(nRayOK, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)
                                If Math.Abs(ComAnalysis.SpdMemory(nRayOK, 3)) > ComAnalysis.DyMax(iw) Then ComAnalysis.DyMax(iw) = Math.Abs(ComAnalysis.SpdMemory(nRayOK, 3))
                                If Math.Abs(ComAnalysis.SpdMemory(nRayOK, 4)) > ComAnalysis.DxMax(iw) Then ComAnalysis.DxMax(iw) = Math.Abs(ComAnalysis.SpdMemory(nRayOK, 4))
                                ComAnalysis.OpdMemory(nRayOK, 0) = DEFINI.DataMemory(DEFINI.Msurf, 0)
                                ComAnalysis.OpdMemory(nRayOK, 1) = DEFINI.DataMemory(DEFINI.Msurf - 1, 1)
                                ComAnalysis.OpdMemory(nRayOK, 2) = DEFINI.DataMemory(DEFINI.Msurf - 1, 2)
                                ComAnalysis.OpdMemory(nRayOK, 3) = DEFINI.DataMemory(DEFINI.Msurf - 1, 3)
                                ComAnalysis.OpdMemory(nRayOK, 4) = DEFINI.DataMemory(DEFINI.Msurf - 1, 10)
                                ComAnalysis.OpdMemory(nRayOK, 5) = DEFINI.DataMemory(DEFINI.Msurf - 1, 11)
                                ComAnalysis.OpdMemory(nRayOK, 6) = DEFINI.DataMemory(DEFINI.Msurf - 1, 12)
                                ComAnalysis.OpdMemory(nRayOK, 7) = DEFINI.DataMemory(DEFINI.Msurf, 1)
                                ComAnalysis.OpdMemory(nRayOK, 8) = DEFINI.DataMemory(DEFINI.Msurf, 2)
                                ComAnalysis.OpdMemory(nRayOK, 9) = DEFINI.DataMemory(DEFINI.Msurf, 3)
                                ComAnalysis.OpdMemory(nRayOK, 10) = DEFINI.DataMemory(DEFINI.Msurf - 1, 6)
                                ComAnalysis.OpdMemory(nRayOK, 11) = DEFINI.DataMemory(DEFINI.Msurf, 6)
                                ExitDist = -DEFINI.Th(DEFINI.Msurf - 1) + DEFINI.DataMemory(DEFINI.Msurf - 1, 3)
                                ExitScale = (-ComAnalysis.SphereImR * DEFINI.DataMemory(DEFINI.Msurf - 1, 12) - ExitDist) / ExitDist
                                ComAnalysis.OpdMemory(nRayOK, 12) = DEFINI.DataMemory(DEFINI.Msurf - 1, 1) - ExitScale * (DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.DataMemory(DEFINI.Msurf - 1, 1))
                                ComAnalysis.OpdMemory(nRayOK, 13) = DEFINI.DataMemory(DEFINI.Msurf - 1, 2) - ExitScale * (DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.DataMemory(DEFINI.Msurf - 1, 2))
                                WaveMap(ip3, jp3) = ComAnalysis.OPDval
                                AmpMap(ip3, jp3) = 1
                                ExitY(ip3, jp3) = ComAnalysis.OpdMemory(nRayOK, 12)
                                ExitX(ip3, jp3) = ComAnalysis.OpdMemory(nRayOK, 13)
                                AmpMap(ip3, jp3) = 1
                                nRayOK = nRayOK + 1
                                WaveMap(ip4, jp4) = ComAnalysis.OPDval
                                AmpMap(ip4, jp4) = 1
                                ExitY(ip4, jp4) = ExitY(ip3, jp3)
                                ExitX(ip4, jp4) = -ExitX(ip3, jp3)
                            End If
                        End If
                    Next jj
                Next ii
            End If

            ' Nspdi holds candidates inside the disc, mirrors included; Nspdii holds the usable
            ' count, doubled when the symmetric copy was used.
            ComAnalysis.Nspdi(iw) = nRay
            ComAnalysis.Nspdii(iw) = nRayOK
            NGRIDSQ = nRayOK * nRayOK
            ' With no usable ray, the procedure flags it, reports the wavelength, restores the
            ' cursor and RayInterFace, and stops. Results already written for earlier wavelengths
            ' are kept.
            If Not (nRayOK > 0) Then
                NoTransFlag = 1
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("No ray trnamitted(wavelength " & iw & ")(pspreadfwide).", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("透過光線がありません(波長" & iw & ")(pspreadfwide)。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                Cursor.Current = Cursors.Default
                ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace
                Exit Sub
            End If

            ' RMS is taken over lit cells about zero, not about the mean OPD, and peak and valley
            ' are seeded from the first lit cell. OPDs 0.1, -0.1 and 0.2 give mean square 0.02,
            ' RMS 0.1414, peak 0.2, valley -0.1 and PV 0.3.
            ComAnalysis.WvfRms = 0
            Ncount = 0
            For ii = 1 To ComAnalysis.NfftGrid
                For jj = 1 To ComAnalysis.NfftGrid
                    If Not (AmpMap(ii, jj) = 0) Then
                        Ncount = Ncount + 1
                        OPDtemp = WaveMap(ii, jj)
                        ComAnalysis.WvfRms += OPDtemp * OPDtemp
                        ComAnalysis.OPDval = OPDtemp
                        If Ncount = 1 Then
                            ComAnalysis.PeakOpd = ComAnalysis.OPDval
                            ComAnalysis.ValleyOpd = ComAnalysis.OPDval
                        Else
                            If ComAnalysis.PeakOpd < ComAnalysis.OPDval Then ComAnalysis.PeakOpd = ComAnalysis.OPDval
                            If ComAnalysis.ValleyOpd > ComAnalysis.OPDval Then ComAnalysis.ValleyOpd = ComAnalysis.OPDval
                        End If
                    End If
                Next jj
            Next ii

            ' Ncount counts nonzero AmpMap cells and triggers the same exit as above.
            If Not (Ncount > 0) Then
                NoTransFlag = 1
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("No ray trnamitted(wavelength " & iw & ")(pspreadfwide).", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("透過光線がありません(波長" & iw & ")(pspreadfwide)。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                Cursor.Current = Cursors.Default
                ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace
                Exit Sub
            End If

            ComAnalysis.WvfRms /= Ncount
            ComAnalysis.WvfRms = Math.Sqrt(ComAnalysis.WvfRms)
            ' This Strehl estimate, 1 - (2π·WvfRms)², falls to 0 at WvfRms = 1/(2π) ≈ 0.159 and
            ' turns negative beyond it; WvfRms 0.05 gives 1 - 0.0987 = 0.9013.
            ComAnalysis.StrehlDefini = 1 - (2 * pi * ComAnalysis.WvfRms) ^ 2
            ComAnalysis.PeakOpdCheck(iw) = ComAnalysis.PeakOpd
            ComAnalysis.ValleyOpdCheck(iw) = ComAnalysis.ValleyOpd
            ComAnalysis.PVopdCheck(iw) = ComAnalysis.PeakOpd - ComAnalysis.ValleyOpd

            ' On the FFT path, Exe_FFT2forPSF runs twice, first with AberrationFree 1 and then 0,
            ' leaving the flag at 0. The direct path makes one Exe_DirectPSF call with the flag at
            ' 0. Code 61 always takes the FFT path because FFT2flag is 1.
            If ComAnalysis.FFT2flag = 1 Or ComAnalysis.FftDirectFlag = 0 Then
                ComAnalysis.AberrationFree = 1
                Exe_FFT2forPSF(iw)
                ComAnalysis.AberrationFree = 0
                Exe_FFT2forPSF(iw)
            Else
                ComAnalysis.AberrationFree = 0
                Exe_DirectPSF(iw)
            End If

            ' Point-spread codes 5 and 51 only mark RayInterFace as 51 and compute no MTF; every
            ' other code runs PspreadF_MTF for this wavelength.
            If ComAnalysis.tempRayInterFace = 5 Or ComAnalysis.tempRayInterFace = 51 Then
                ComAnalysis.RayInterFace = 51
            Else
                PspreadF_MTF(iw)
            End If
        Next iw

        ' This runs only when a point-spread code set RayInterFace to 51. The first NOBS entries
        ' of YCdata are copied into Ydata while the largest value and its index are found; because
        ' MaxY starts at 0, iMax stays 0 when no entry is positive.
        If ComAnalysis.RayInterFace = 51 Then
            MaxY = 0
            iMax = 0
            For iData = 1 To DEFINI.NOBS
                DEFINI.Ydata(iData) = DEFINI.YCdata(iData)
                If DEFINI.Ydata(iData) > MaxY Then
                    MaxY = DEFINI.Ydata(iData)
                    iMax = iData
                End If
            Next iData
        End If

    End Sub
End Class
