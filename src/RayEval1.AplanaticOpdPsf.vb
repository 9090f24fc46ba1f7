' Traces a square grid of pupil rays at one wavelength to build an optical path difference map and
' a plot table. It then forms a point spread function over an image patch by summing the pupil
' phases directly. OPDplotAplanatic fills WaveMap, AmpMap, WorkX, WorkY, SpdMemory and the
' Xdata/Xdatb/Ydata arrays. Exe_DirectPSF reads WaveMap and AmpMap, with ExitX and ExitY, to
' accumulate PointSpread and YCdata, so the map must be built first. Both methods treat the pupil
' as mirror-symmetric in X: they compute one half and copy it to the other.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class RayEval1
    Inherits System.Windows.Forms.Form

	' Sphere heights along Y and X (2011.01.18)

    Private Sub OPDplotAplanatic()

        Dim kk As Short
        Dim jk1, jk2 As Short
        Dim j As Short
        Dim kl3 As Short
        Dim j2, j3 As Short
        Dim OPDrange, OPDdel As Double
        Dim pi, tpi As Double
        Dim YcosDel, XcosDel As Double
        Dim Start, Slope As Double

        Dim klKeep As Integer
        Dim NoutStop As Short
        Dim kl4, kl5 As Integer
        Dim pidr, pidL, pimg As Integer
        Dim s0tanLo, s1tanLo, s2tanLo, stan As Double
        Dim Np, pid, Nrefrex, ngo1 As Short
        Dim Xstart, Ystart, Zstart As Double
        Dim Np4 As Short

        Dim Slopebak, AIMAG, sor, WORK As Double

        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Prepare similar condition as FFT Spot                                  '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '
        klKeep = NpupilDev                                                   ' n
        ' NpupilDev is switched to the SPD pupil division for the whole trace. The caller's value,
        ' kept in klKeep, is written back before each exit.
        NpupilDev = NpupilSPD       '
        ' Np4 is the grid half-width. With NpupilDev = 64 it is 32, so columns 33..64 are traced
        ' and mirrored onto 32..1.
        Np4 = NpupilDev / 2
        ' ReDim discards earlier contents and zeroes the arrays. Indices 1..NpupilDev are used.
        ReDim WorkX(NpupilDev)
        ReDim WorkY(NpupilDev)
        ReDim WaveMap(NpupilDev, NpupilDev)
        ReDim AmpMap(NpupilDev, NpupilDev)

        NoutStop = 0

        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Initialization
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        pi = 3.14159265358979
        tpi = 6.28318530717958
        RayInterFace = 0 '--- Normal operation

        ' Object point scaled by SCY0. In telecentric mode the pupil grid is centred on this point
        ' instead of the axis.
        Ystart = RayObjYV * SCY0
        Xstart = RayObjXV * SCY0
        Zstart = RayObjZV * SCY0

        Nstop = ASTOP
        Np = SPDwaveNbr
        pid = 1
        Nrefrex = 1
        ngo1 = 0
        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Defind Size of Entrance Pupil                                            '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '
        If ASTOP = 0 Then
            ' OPDrange is both the grid half-extent and the circular cutoff for tracing, and
            ' OPDdel is the cell size. For example, OPDrange = 2 with NpupilDev = 64 gives OPDdel
            ' = 2 / 32 = 0.0625.
            OPDrange = SAY1 * EntPupilScale
            OPDdel = OPDrange / (0.5 * NpupilDev)
        Else
            OPDrange = SAY0 * EntPupilScale
            OPDdel = OPDrange / (0.5 * NpupilDev)
        End If

        YcosDel = OPDdel
        XcosDel = OPDdel
        ' With aplanatic aiming the grid steps in direction cosines instead of pupil coordinates.
        ' Np4 steps of YcosDel span YcosCen to YcosUp, and s2tanLo keeps the upper X cosine as the
        ' column limit.
        If (AplanaticAiming = 1 And ObjNA > 0.1) Then
            stan = YcosLo
            s1tanLo = YcosUp
            s0tanLo = XcosLo
            s2tanLo = XcosUp
            ' Dev of cos
            YcosDel = (s1tanLo - YcosCen) / Np4
            XcosDel = (s2tanLo - XcosCen) / Np4
        End If

        ' jk1 equals jk2, so the kk loop runs exactly once, for the SPD wavelength.
        jk1 = SPDwaveNbr
        jk2 = SPDwaveNbr

        For kk = jk1 To jk2
            pidL = 0
            pidr = 0
            '
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Set up start point
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '
            ' When diffraction object is not aplanatic
            If (AplanaticAiming = 0 Or ObjNA <= 0.1) Then
                ' When incident is telecentric
                If IncidentTelecen = 1 Then
                    ' Start begins one and a half cells below the lower edge. Row 1 adds OPDdel,
                    ' putting it at the cell centre -OPDrange + OPDdel/2 (-1.96875 with the
                    ' numbers above).
                    Start = Ystart - OPDrange - OPDdel * 0.5
                Else
                    ' Incidentant is NOT telecentric
                    Start = (-OPDrange - OPDdel * 0.5)
                End If
            Else
                ' When diffraction object (eye model) is aplanatic
                Slopebak = stan - YcosDel * 0.5
                ' Slopebak starts half a step below YcosLo, so row 1 sits at YcosLo + YcosDel/2.
                AIMAG = -XcosDel * 0.5
            End If

            '
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Show Y slice of OPD values
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' -->->->-> Do loop Starts   ----(2011.02.18)
            ' This loop runs along y-directional or t-directional.
            kl3 = 0
            ' Rows run kl3 = 1..NpupilDev. Each row advances the Y coordinate first, then sweeps
            ' the positive-X half of the columns.
            Do Until kl3 + 1 > NpupilDev
                ' When diffraction object is not aplanatic
                If (AplanaticAiming = 0 Or ObjNA <= 0.1) Then
                    Start = Start + OPDdel

                    If IncidentTelecen = 1 Then
                        ' The column coordinate restarts half a cell left of centre, so the first
                        ' traced column lies at +OPDdel/2 (relative to Xstart when telecentric).
                        Slope = Xstart - OPDdel * 0.5
                    Else
                        Slope = -OPDdel * 0.5
                    End If
                Else
                    ' Aplanatic object
                    Slopebak = Slopebak + YcosDel
                    AIMAG = -XcosDel * 0.5

                    ' WORK is the third direction cosine. Projecting over Th(0)+EntPupil gives the
                    ' pupil intersection. The sign flip keeps Start - Ystart on the same side as
                    ' Slopebak when that distance is negative.
                    WORK = Math.Sqrt(1.0# - (Slopebak ^ 2 + AIMAG ^ 2))
                    If Th(0) + EntPupil < 0 Then
                        WORK = -WORK
                    End If
                    Start = (Th(0) + EntPupil) * Slopebak / WORK + Ystart
                    Slope = (Th(0) + EntPupil) * AIMAG / WORK + Xstart

                End If
                ' Dev of Y direction
                kl3 = kl3 + 1
                ' j2 moves right from centre while j3 moves left. Each traced cell j2 is copied to
                ' j3 = NpupilDev + 1 - j2, e.g. 33 onto 32 and 64 onto 1 when NpupilDev is 64.
                j2 = Np4
                j3 = Np4 + 1
                If (AplanaticAiming = 0 Or ObjNA <= 0.1) Then
                    If IncidentTelecen = 1 Then
                        WorkY(kl3) = Start - Ystart
                    Else
                        WorkY(kl3) = Start
                    End If
                Else
                    ' In aplanatic mode the axis arrays hold grid indices, not coordinates.
                    WorkY(kl3) = kl3
                End If

                '
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Show X slice of OPD values
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '
                Do Until j2 + 1 > NpupilDev
                    If (AplanaticAiming = 0 Or ObjNA <= 0.1) Then
                        Slope = Slope + OPDdel
                    Else
                        AIMAG = AIMAG + XcosDel
                        ' A cosine past the X limit, or one with no real third cosine, jumps to
                        ' 1000 and abandons all remaining columns and rows. Cells not yet visited
                        ' keep the zeros from ReDim.
                        If AIMAG > s2tanLo Then
                            GoTo 1000
                        End If
                        WORK = 1.0# - (Slopebak ^ 2 + AIMAG ^ 2)
                        If WORK < 0 Then
                            GoTo 1000
                        End If
                        WORK = Math.Sqrt(WORK)
                        If Th(0) + EntPupil < 0 Then
                            WORK = -WORK
                        End If
                        Start = (Th(0) + EntPupil) * Slopebak / WORK + Ystart
                        Slope = (Th(0) + EntPupil) * AIMAG / WORK + Xstart
                    End If

                    If IncidentTelecen = 1 Then
                        ' sor is the ray's radial distance from the grid centre. Only rays with
                        ' sor <= OPDrange are traced, which cuts the square grid to a circular
                        ' pupil.
                        sor = Math.Sqrt((Slope - Xstart) ^ 2 + (Start - Ystart) ^ 2)
                    Else
                        sor = Math.Sqrt(Slope * Slope + Start * Start)
                    End If

                    j2 = j2 + 1
                    ' Cells outside the pupil, or with failed rays, stay zero in AmpMap, which
                    ' Exe_DirectPSF uses as its aperture mask.
                    WaveMap(kl3, j2) = 0
                    AmpMap(kl3, j2) = 0
                    If (AplanaticAiming = 0 Or ObjNA <= 0.1) Then
                        If IncidentTelecen = 1 Then
                            WorkX(j2) = Slope - Xstart
                        Else
                            WorkX(j2) = Slope
                        End If
                    Else
                        WorkX(j2) = j2
                    End If

                    If sor <= OPDrange Then
                        pidL = pidL + 1
                        ' -99 marks the entry as pending. Success sets 0 and failure sets
                        ' IERRAY(2), and only entries equal to 0 reach the plot table.
                        SpdMemory(pidL, 0) = -99
                        AmpMap(kl3, j2) = 0
                        ngo1 = 0

                        ' The lines after this call read IERRAY, OPDval, DataMemory(Msurf, ...)
                        ' and ImageOpdError as the ray's outcome.
                        Call TSKEW(kk, pid, Ystart, Xstart, Zstart, Start, Slope, Nrefrex, ngo1)
                        ' A nonzero ImageOpdError leaves at once, after NpupilDev is restored.
                        If ImageOpdError <> 0 Then
                            NpupilDev = klKeep
                            Exit Sub
                        End If

                        If IERRAY(1) = 0 Then
                            ' Increase of number in SpdMemory(SCAM,NCAM)             (2011.01.18)
                            ' when Plural areas in object or incident are taken
                            ' into account
                            pidr = pidr + 1
                            SpdMemory(pidL, 0) = 0
                            SpdMemory(pidL, 1) = Start
                            SpdMemory(pidL, 2) = Slope
                            ' If AplanaticAiming = 1, make SpdMemory(SCAM,NCAM)      (2011.02.04)
                            ' represent direction cos of aimagary rays
                            If AplanaticAiming = 1 And ObjNA > 0.1 Then
                                ' Columns 1 and 2 then hold the row index and the signed column
                                ' offset from centre; j2 = 40 with Np4 = 32 stores 8.
                                SpdMemory(pidL, 1) = kl3
                                SpdMemory(pidL, 2) = j2 - Np4
                            End If
                            ' Columns 3 and 4 are the ray's offset from the chief ray in the first
                            ' two DataMemory components at Msurf. Columns 6 to 8 copy components
                            ' 10 to 12.
                            SpdMemory(pidL, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
                            SpdMemory(pidL, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)

                            SpdMemory(pidL, 5) = OPDval

                            SpdMemory(pidL, 6) = DataMemory(Msurf, 10)
                            SpdMemory(pidL, 7) = DataMemory(Msurf, 11)
                            SpdMemory(pidL, 8) = DataMemory(Msurf, 12)

                            ' Copy wavery aberration to WaveMap
                            WaveMap(kl3, j2) = OPDval
                            AmpMap(kl3, j2) = 1
                        Else
                            SpdMemory(pidL, 0) = IERRAY(2)
                        End If
                    End If

                    j3 = j3 - 1
                    ' The x < 0 half is never traced; it takes the values of its mirror cell.
                    WaveMap(kl3, j3) = WaveMap(kl3, j2)
                    AmpMap(kl3, j3) = AmpMap(kl3, j2)
                    If (AplanaticAiming = 0 Or ObjNA <= 0.1) Then
                        If IncidentTelecen = 1 Then
                            WorkX(j3) = -(Slope - Xstart)
                        Else
                            WorkX(j3) = -Slope
                        End If
                    Else
                        WorkX(j3) = j3
                    End If
                Loop
            Loop
            ' <-<-<-<- Do loops End  ----(2011.02.18)

            kl4 = pidL
            kl5 = pidr
        Next kk
1000:
        ' Both the normal loop end and the jump to 1000 arrive here, with pidL counting trace
        ' attempts and pidr counting successful rays.
        kl4 = pidL
        kl5 = pidr
        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Define Xdata,Xdatb,Ydata, YFdata (for Graph and Table View)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '
        pimg = 0

        If kl4 > 0 Then
            For j = 1 To kl4

                ' ------------------------------------------------PLS Edit 2010.02.16-------------------------------
                If SpdMemory(j, 0) = 0 Then
                    pimg = pimg + 1

                    ' The check runs only on odd counts, so at most 65536 entries fill. Count
                    ' 65535 passes and its mirror becomes 65536; the next pair trips at 65537 and
                    ' jumps to 4000.
                    If pimg > 65536 Then
                        If Language = "ENG" Then
                            MsgBox("Nbr of Aperture Division exceeds the limit.")
                        Else
                            MsgBox("瞳分割数が制限を超えます")
                        End If

                        GoTo 4000
                    End If
                    Xdata(pimg) = SpdMemory(j, 2)
                    Xdatb(pimg) = SpdMemory(j, 1)
                    Ydata(pimg) = SpdMemory(j, 5)
                    YFdata(pimg) = 0

                    pimg = pimg + 1

                    Xdata(pimg) = -SpdMemory(j, 2)
                    Xdatb(pimg) = SpdMemory(j, 1)
                    Ydata(pimg) = SpdMemory(j, 5)
                    YFdata(pimg) = 0
                    ' --------------------------------------------------------------------------------------------------

                End If
            Next j
        End If

        NOBS = pimg
        NDPstat = 1
        NDPend = NOBS
        ' ------------------------------------------------------------------------------------------------------------

        If NOBS <= 0 Then
            ' With no successful ray the table is empty. The cursor and NpupilDev are restored
            ' before leaving.
            MsgBox("透過光線がありません(opdplotaplanatic)。", vbOKOnly, AppName)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            RayInterFace = 3
            NpupilDev = klKeep              ' n
            Exit Sub
        End If

        ' Computes the mean and population RMS of the OPD over all table points. Every ray appears
        ' twice, so each ray and its mirror weigh equally. WvfMean is an Object, so its arithmetic
        ' is late-bound under Option Strict Off.
        Dim WvfMean As Object = 0.0#
        For pimg = 1 To NOBS
            WvfMean = WvfMean + Ydata(pimg)
        Next
        WvfMean = WvfMean / NOBS
        WvfRms = 0.0#
        Dim cnt As Integer = 0
        Dim WvfTmp As Double
        For pimg = 1 To NOBS
            cnt = cnt + 1
            WvfTmp = Ydata(pimg) - WvfMean
            WvfRms = WvfRms + WvfTmp * WvfTmp
        Next
        Dim WvfVar As Double = WvfRms / NOBS
        WvfRms = Math.Sqrt(WvfVar)

        ' StrWork is (2π/λ)²σ², with λ = WaveLen·0.001 and σ = WvfRms, and StrWork2 = 1 − StrWork.
        ' For σ of a tenth of λ, StrWork ≈ 0.395 and StrWork2 ≈ 0.605.
        Dim StrWork As Double = 2.0# * pi / (WaveLen(SPDwaveNbr) * 0.001)
        StrWork = (StrWork ^ 2) * (WvfRms ^ 2) '(2011.03.04)
        '(2011.03.09)
        Dim StrWork2 As Double
        StrWork2 = 1 - StrWork

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        RayInterFace = 3
        NpupilDev = klKeep              ' n
        Exit Sub
4000:
        ' Reached when the plot table overflows. Restores NpupilDev and records the wavelength
        ' index in NoutStop before reporting.
        RayInterFace = 3
        NpupilDev = klKeep              ' n
        NoutStop = kk

        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' error handling
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        FileClose(9)

        ' Error number 76 is Visual Basic's path-not-found error. Any other nonzero number gets a
        ' generic message.
        If Err.Number = 76 Then

            If Language = "ENG" Then
                MsgBox("Folder path not found.--RayEval1-OPDplotAplanatic", 0, AppName)
            Else
                MsgBox("パスが見つかりません。--RayEval1-OPDplotAplanatic", 0, AppName)
            End If
        ElseIf Err.Number <> 0 Then
            If Language = "ENG" Then
                MsgBox("Unexpected error.--RayEval1-OPDplotAplanatic", 0, AppName)
            Else
                MsgBox("予期しないエラーが発生しました--RayEval1-OPDplotAplanatic", 0, AppName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Computes the intensity for wavelength iWave at each point of an NimgGrid square patch by
    ''' summing unit phasors of the pupil phase plus a tilt linear in the image position. The result
    ''' is added into PointSpread and YCdata weighted by WaveWgt(iWave)/TotalWgt. Neither array is
    ''' cleared here, so callers summing several wavelengths clear them beforehand.
    ''' </summary>
    Private Sub Exe_DirectPSF(ByRef iWave As Object)

        Dim pi As Double
        Dim xct As Double
        Dim SumOPDCOS, SumOPDSIN As Double
        Dim T23 As Double
        Dim pinn As Integer
        Dim PSFexp As Double
        Dim LeftPos, TopPos As Double
        Dim jpmf As Integer
        Dim j, k, m, n, ni As Integer

        pi = 3.14159265358979

        ' PointSpreadTemp holds this wavelength's unweighted intensity. WaveMapTemp is a scratch
        ' copy of WaveMap that the tilt is added to.
        ReDim PointSpreadTemp(NfftGrid, NfftGrid)

        ReDim WaveMapTemp(NfftGrid, NfftGrid)
        jpmf = 0

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


        For j = 1 To NfftGrid
            For k = 1 To NfftGrid
                PointSpreadTemp(j, k) = 0
            Next
        Next

        ' Store Wave Map temporally
        For m = 1 To NfftGrid
            For n = 1 To NfftGrid
                WaveMapTemp(m, n) = WaveMap(m, n)
            Next
        Next

        'Patch Delta when No Turbulence
        If IntensityPatch = 0 Then
            ' Without a given patch size, the step is λ·0.001·FNBY scaled by NpupilDev/NfftGrid.
            ' With one, IntensityPatch is split into NimgGrid − 1 steps so the end points land on
            ' the patch edges.
            PatchDel = WaveLen(iWaveCutOff) * 0.001 * FNBY * (NpupilDev / NfftGrid)

        Else
            ' Patch delta when Turbulence is specified
            PatchDel = IntensityPatch / (NimgGrid - 1)
        End If
        '(2010.07.28)
        PatchHalfInt = PatchDel * NimgGrid2

        ' WorkY arranged from top
        For j = 1 To NimgGrid
            ' Rows run from +PatchHalfInt downward and columns from −PatchHalfInt rightward. With
            ' PatchDel = 1, NimgGrid = 5 and NimgGrid2 = 2, rows are 2, 1, 0, −1, −2. WorkX and
            ' WorkY need at least NimgGrid entries.
            WorkY(j) = PatchHalfInt - (j - 1) * PatchDel
        Next
        ' WorkX arranged from left
        For k = 1 To NimgGrid
            WorkX(k) = -PatchHalfInt + (k - 1) * PatchDel
        Next

        ' -------------------------------------------------------------------------------------------

        ' wavenumber
        ' iWave : Wavelegth now
        T23 = (2 * pi) / (WaveLen(iWave) * 0.001)      '(mm)

        ' T23, the wavenumber 2π/(λ·0.001), turns path values into phase in the cosine and sine
        ' sums below.
        jpmf = 0
        ' Taking advantage of symmetricity of image
        Dim NimgGrid2Sym As Integer
        NimgGrid2Sym = NimgGrid
        ' Columns are always computed only up to NimgGrid2 + 1 and then mirrored. Rows are halved
        ' the same way only when RayObjYV = 0.
        If RayObjYV = 0 Then
            NimgGrid2Sym = NimgGrid2 + 1

        End If

        For j = 1 To NimgGrid2Sym
            LeftPos = WorkY(j)
            For k = 1 To NimgGrid2 + 1
                TopPos = WorkX(k)
                SumOPDCOS = 0
                SumOPDSIN = 0

                ' Store Wave Map temporally
                For m = 1 To NfftGrid
                    For n = 1 To NfftGrid
                        ' Refreshing WaveMapTemp for each image point stops the previous point's
                        ' tilt from accumulating.
                        WaveMapTemp(m, n) = WaveMap(m, n)
                    Next
                Next
                ' Restricted aperture only just sum over phase
                pinn = 0
                ' Only the central block NfftGrid4+1..NfftGrid3 is used, and only cells with
                ' nonzero AmpMap. The added term is ExitY and ExitX weighted by the image position
                ' and divided by SphereImR.
                For m = NfftGrid4 + 1 To NfftGrid3
                    For n = NfftGrid4 + 1 To NfftGrid3
                        If AmpMap(m, n) <> 0 Then
                            PSFexp = (ExitY(m, n) * LeftPos + ExitX(m, n) * TopPos) / SphereImR
                            WaveMapTemp(m, n) = WaveMap(m, n) + PSFexp
                        End If
                    Next
                Next
                ' Restricted aperture only just sum over phase
                SumOPDCOS = 0
                SumOPDSIN = 0

                For m = NfftGrid4 + 1 To NfftGrid3
                    For n = NfftGrid4 + 1 To NfftGrid3
                        If AmpMap(m, n) <> 0 Then
                            pinn = pinn + 1
                            PSFexp = WaveMapTemp(m, n)
                            SumOPDCOS = SumOPDCOS + Math.Cos(T23 * PSFexp)
                            SumOPDSIN = SumOPDSIN + Math.Sin(T23 * PSFexp)
                        End If
                    Next
                Next

                If pinn > 0 Then

                    ' Dividing the squared phasor sum by pinn² gives 1 when all phases are equal,
                    ' e.g. 100² / 100² for 100 cells in phase. Two cells half a wave apart cancel
                    ' to 0.
                    xct = SumOPDCOS ^ 2 + SumOPDSIN ^ 2
                    xct = xct / (pinn ^ 2)

                    PointSpreadTemp(j, k) = xct

                    ' This wavelength's share of TotalWgt is added to what earlier wavelengths
                    ' left.
                    PointSpread(j, k) = PointSpread(j, k) + xct * WaveWgt(iWave) / TotalWgt
                    '(2011.03.02)
                Else
                    xct = 0
                    PointSpreadTemp(j, k) = 0
                    PointSpread(j, k) = PointSpread(j, k) + xct * WaveWgt(iWave) / TotalWgt
                End If

                ' Taking Advantage of Symmetricity
                '(2011.03.02)
                PointSpreadTemp(j, NimgGrid + 1 - k) = PointSpreadTemp(j, k)
                ' The mirror column NimgGrid + 1 − k takes the accumulated total, so both halves
                ' stay equal across calls. A centre column maps onto itself.
                PointSpread(j, NimgGrid + 1 - k) = PointSpread(j, k)
            Next
        Next
        ' Taking Advantage of Symmetricity
        If RayObjYV = 0 Then
            ' On-axis objects copy the top rows onto the bottom rows.
            For j = 1 To NimgGrid2
                For k = 1 To NimgGrid
                    PointSpreadTemp(NimgGrid + 1 - j, k) = PointSpreadTemp(j, k)
                    PointSpread(NimgGrid + 1 - j, k) = PointSpread(j, k)
                Next
            Next
        End If

        ' --------------------------------------------------------------------------------
        ' Must not go Table View or Gradation View (2010.02.15)

        If RayInterFace = 7 Then
            Exit Sub
        End If

        ' --------------------------------------------------------------------------------

        ni = 0

        For j = 1 To NimgGrid
            For k = 1 To NimgGrid
                ni = ni + 1
                ' An NimgGrid above 256 exceeds 65536 points. The method then returns with NOBS
                ' unchanged and the table partly overwritten.
                If ni > 65536 Then
                    If Language = "ENG" Then
                        MsgBox("Nbr of Aperture Division exceeds the limit.")
                    Else
                        MsgBox("瞳分割数が制限を超えます")
                    End If


                    Exit Sub
                End If
                Xdatb(ni) = WorkY(j)
                Xdata(ni) = WorkX(k)

                Ydata(ni) = PointSpreadTemp(j, k)
                ' YCdata accumulates weighted intensity across wavelengths, like PointSpread,
                ' while Ydata holds this wavelength only.
                YCdata(ni) = YCdata(ni) + Ydata(ni) * (WaveWgt(iWave) / TotalWgt)
                YFdata(ni) = 0


            Next k
        Next j

        NOBS = ni
        '(2011.02.18)
        NDPstat = 1
        NDPend = NOBS
        FileClose(8)
        FileClose(9)
        Exit Sub

        ' Restores the cursor and closes files 9 and 8. It then shows the error number and a
        ' path-not-found or generic message.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        FileClose(9)
        FileClose(8)

        MsgBox("Err.number = " & Err.Number)

        If Err.Number = 76 Then

            If Language = "ENG" Then
                MsgBox("Folder path Not found.--RayEval1-Exe_DirectPSF", 0, AppName)
            Else
                MsgBox("パスが見つかりません。--RayEval1-Exe_DirectPSF", 0, AppName)
            End If
        Else
            If Language = "ENG" Then
                MsgBox("Unexpected Error.--RayEval1-Exe_DirectPSF", 0, AppName)
            Else
                MsgBox("予期しないエラーが発生しました--RayEval1-Exe_DirectPSF", 0, AppName)
            End If
        End If
        jpmf = 1
        ' jpmf = 1 flags that this block ran. Resume Next continues after the statement that
        ' raised the error.
        Resume Next

    End Sub
End Class
