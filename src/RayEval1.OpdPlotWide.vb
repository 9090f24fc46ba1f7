' Builds an optical path difference (OPD) map over a square pupil grid for one wavelength and
' reduces it to an RMS wavefront error. OPDplotWide borrows ComAnalysis.NpupilDev as the grid size
' and traces a chief ray. It then walks the grid row by row, tracing only the right half of each
' row through ComAnalysis (RayStop or RayStopEP when ray aiming, then TSKEW) and mirroring each
' result into the left half of WaveMap and AmpMap. Rays that pass are recorded in
' ComAnalysis.SpdMemory and copied, with X mirrored, into DEFINI's Xdata, Xdatb and Ydata arrays.
' Their OPD spread gives ComAnalysis.WvfRms. Every exit path puts NpupilDev back and sets
' RayInterFace to 3.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class RayEval1
    Inherits System.Windows.Forms.Form
#Region "Defin"
    '
#End Region

#Region "OPDplotWide"
    ''' <summary>
    ''' Takes no arguments: all input comes from ComAnalysis and DEFINI, and all output goes back to
    ''' them and to the form-level arrays WorkX, WorkY, WaveMap and AmpMap.
    ''' </summary>
    Private Sub OPDplotWide()
        Dim ichk As Short
        Dim xray, yray, rcos As Double
        Dim nfocus As Integer
        Dim skew As Integer
        '
        Dim i, j, k As Short
        Dim yyy, xxx As Double
        Dim isrf As Integer
        Dim LSTART As Short
        '
        Dim ipup, ipup2, ipup3 As Short
        Dim PXMIN, PYMIN, PYMAX, PXMAX, PYY, PXX, XFAC, YFAC As Double
        '
        Dim NpupilDevH As Short
        '
        Dim NpupilDevBak As Integer
        '
        NpupilDevBak = ComAnalysis.NpupilDev
        ' NpupilDev is borrowed here as the grid size. The saved value in NpupilDevBak is restored
        ' on each of the four exits, so any new early return must restore it too.
        ComAnalysis.NpupilDev = ComAnalysis.NpupilSPD
        'Samplig NpupilDev
        NpupilDevH = CShort(ComAnalysis.NpupilDev / 2)
        '
        ReDim WorkX(ComAnalysis.NpupilDev)
        ' Arrays run 0..NpupilDev and the grid uses indices 1..NpupilDev. NpupilDevH is the last
        ' column of the left half: a 64 grid gives 32, so columns 33..64 are traced and 32..1 are
        ' mirrored copies.
        ReDim WorkY(ComAnalysis.NpupilDev)
        ReDim WaveMap(ComAnalysis.NpupilDev, ComAnalysis.NpupilDev)
        ReDim AmpMap(ComAnalysis.NpupilDev, ComAnalysis.NpupilDev)
        ichk = 0
        '
        Dim SvectorErrH As Short
        Dim CONNRAY As Short
        Dim OBJbeamYH, OBJbeamXH, OBJbeamZH As Double
        Dim I1, I2, ISURF, RAY_BEND As Short
        Dim zz, xstart, ystart As Double
        Dim STARTX, STARTY, STARTZ, CON1X, CON1Y, CON1Z, DETERMH, SLPXH, SLPYH, COSHH As Double
        Dim PIVX, PIVY, PIVZ, OFF_PLANEH, ORXEP, OBJbeamX, OBJbeamY, OBJbeamZ As Double
        Dim XSAMPL, YSAMPL, XBRD_START, YBRD_START, XBRD_STOP, YBRD_STOP As Double
        Dim PI As Double
        Dim PI2 As Double
        Dim DX, DY, WT As Double
        Dim SI, SJ As Short
        Dim XRAYE, YRAYE As Double
        Dim ILAST, JLAST As Integer
        Dim ISTOP As Short
        Dim JSTART As Short
        Dim KSTART, PUPSAMHH, PUPSAMWW, NJ1, NJ2, NKSTEP As Integer
        Dim OBJbeamXe, OBJbeamYe As Double
        '
        Dim CCOUNTHH, CCOUNTWW As Integer
        Dim NPTBEAMHH, NPTBEAMWW As Integer
        '
        Dim AiryFactN As Short
        Dim PitchDev As Double
        Dim LimitY As Short

        Dim CentDevX, CentDevY As Single
        Dim PHDEV As Single
        Dim CRITbase, CRIT, CR, CR2 As Double
        Dim xbase, ybase, cosBase As Double
        Dim ImgHtDev As Single
        PI = 3.14159265358979
        PI2 = 6.28318530717958

        'Mapping Zero
        For ipup = 1 To ComAnalysis.NpupilDev
            For ipup2 = 1 To ComAnalysis.NpupilDev
                '
                WaveMap(ipup, ipup2) = 0.0#
                AmpMap(ipup, ipup2) = 0.0#
            Next ipup2
        Next ipup

        ' RayInterFace stays 0 while this routine traces and is set to 3 on every way out.
        ComAnalysis.RayInterFace = 0

        '
        'Lens data input
        'Incident Parallel Ray parameters

        OBJbeamY = DEFINI.RayObjYV * ComAnalysis.SCY0  'Object coordinate
        OBJbeamX = DEFINI.RayObjXV * ComAnalysis.SCY0  'Object coordinate
        OBJbeamZ = DEFINI.RayObjZV * ComAnalysis.SCY0  'Object coordinate
        '
        If ComAnalysis.RayAiming = 1 _
        And Math.Abs(DEFINI.Th(0)) >= 100000000.0# Then
            ' With ray aiming and |Th(0)| at or above 1e8, the object point is replaced by one on
            ' the Y axis at TempObjHtRate, scaled by SCY0.
            OBJbeamY = ComAnalysis.TempObjHtRate * ComAnalysis.SCY0
            OBJbeamX = 0.0 * ComAnalysis.SCY0
            OBJbeamZ = 0.0 * ComAnalysis.SCY0
        End If

        DEFINI.Nstop = ComAnalysis.ASTOP

        I2 = ComAnalysis.SPDwaveNbr
        I1 = 1
        ISURF = 1
        RAY_BEND = 0
        '
        If ComAnalysis.RayAiming = 1 Then
            ' xstart is the radius of the traced disc (tested as CR <= xstart below). ystart is
            ' the grid pitch, chosen so NpupilDev steps span the diameter: xstart 5 on a 64 grid
            ' gives a pitch of 5/32 = 0.15625.
            xstart = DEFINI.Clap(ComAnalysis.ASTOP)
            ystart = xstart / (0.5 * ComAnalysis.NpupilDev)
        ElseIf ComAnalysis.ASTOP = 0 Then
            xstart = ComAnalysis.SAY1 * ComAnalysis.EntPupilScale
            ystart = xstart / (0.5 * ComAnalysis.NpupilDev)
        Else
            xstart = ComAnalysis.SAY0 * ComAnalysis.EntPupilScale
            ystart = xstart / (0.5 * ComAnalysis.NpupilDev)
        End If

        YBRD_START = ystart
        XBRD_START = ystart

        If ComAnalysis.RayAiming = 1 Then
        ElseIf ComAnalysis.AplanaticAiming = 1 _
        And ComAnalysis.ObjNA > 0.1 Then
            ' With aplanatic aiming and ObjNA above 0.1, the grid is laid out in direction cosines
            ' instead of positions. Each step is the distance from the centre cosine to the upper
            ' bound divided by NpupilDevH, so each half of the grid spans from the centre to the
            ' bound.
            PYMIN = ComAnalysis.YcosLo
            PYMAX = ComAnalysis.YcosUp
            PXMIN = ComAnalysis.XcosLo
            PXMAX = ComAnalysis.XcosUp
            YBRD_START = (PYMAX - ComAnalysis.YcosCen) / NpupilDevH
            XBRD_START = (PXMAX - ComAnalysis.XcosCen) / NpupilDevH
        End If

        XSAMPL = 0.0#
        YSAMPL = 0.0#

        '
        'The chief ray.
        '
        I2 = 1 'Calculate chief ray
        ' The chief ray is traced with wavelength index 1 before any grid ray.
        ComAnalysis.ChiefTrace(OBJbeamY, OBJbeamX, OBJbeamZ, _
                  I2, 0.0#, 0.0#, RAY_BEND)

        ' stop at the CW
        '
        i = ComAnalysis.SPDwaveNbr
        j = ComAnalysis.SPDwaveNbr
        ' i and j are equal, so this loop runs exactly once, for SPDwaveNbr.
        For SvectorErrH = i To j
            '
            If ComAnalysis.RayAiming = 1 Then
                XSAMPL = 0
                YSAMPL = 0
                ' Under ray aiming, the chief ray is traced again at the analysis wavelength.
                ComAnalysis.ChiefTraceWV(OBJbeamY, OBJbeamX, OBJbeamZ, SvectorErrH, _
                         XSAMPL, YSAMPL, RAY_BEND)
            End If


            ' count the rays hitting the stop
            CCOUNTHH = 0
            ' count the rays hitting the stop nd succeeding surface
            CCOUNTWW = 0
            '
            ' generate the starting coords.
            '
            'Position the BEAM自己

            'キーポイント Position the beam on the object plane instead of the entrance pupil
            'The ray starts from the entire surface of the entrance pupil
            '
            ' Iterate to the CON1 values which put the starting coords. exactly
            ' on the input pupil for this specific XBD,YBD coord. This does not
            ' affect input to a real optical system.
            ' However it does produce the real 2nd order optical path due
            ' to the spherical nature of the ray's passage through this
            ' point in space

            If ComAnalysis.RayAiming = 1 Then
                ' Starting half a pitch below -xstart means the first increment puts row 1 at a
                ' cell centre. With radius 5 and pitch 0.15625, row 1 lies at -4.921875 and row 64
                ' at +4.921875.
                CON1Y = -xstart - ystart * 0.5
            ElseIf ComAnalysis.AplanaticAiming = 0 _
            Or ComAnalysis.ObjNA <= 0.1 Then
                If ComAnalysis.IncidentTelecen = 1 Then
                    ' In the telecentric case the grid is centred on the object height. WorkY
                    ' subtracts that offset again, so it holds pupil-relative values.
                    CON1Y = OBJbeamY - xstart - ystart * 0.5
                Else
                    CON1Y = -xstart - ystart * 0.5
                End If
            Else
                ' In cosine mode, yyy and xxx are Y and X direction cosines, started half a step
                ' before the first cell.
                yyy = PYMIN - YBRD_START * 0.5
                xxx = -XBRD_START * 0.5
            End If


            ipup = 0
            Do Until ipup + 1 > ComAnalysis.NpupilDev
                '
                ' vary the starting Xbd and Ybd
                If ComAnalysis.RayAiming = 1 Then
                    CON1Y = CON1Y + ystart
                    ' CON1X is reset to minus half a pitch on every row, so the first inner step
                    ' lands at +pitch/2, just right of the centre line.
                    CON1X = -ystart * 0.5
                ElseIf ComAnalysis.AplanaticAiming = 0 _
                Or ComAnalysis.ObjNA <= 0.1 Then
                    CON1Y = CON1Y + ystart
                    '
                    If ComAnalysis.IncidentTelecen = 1 Then
                        CON1X = OBJbeamX - ystart * 0.5
                    Else
                        CON1X = -ystart * 0.5
                    End If
                Else
                    yyy = yyy + YBRD_START
                    xxx = -XBRD_START * 0.5

                    ' rcos is the Z direction cosine. Its sign follows Th(0)+EntPupil, and CON1 is
                    ' that distance times the tangent plus the object offset. This gives the point
                    ' where the direction meets the plane at that distance.
                    rcos = Math.Sqrt(1 - (yyy ^ 2.0# + xxx ^ 2.0#))
                    If DEFINI.Th(0) + ComAnalysis.EntPupil < 0.0 Then rcos = -rcos

                    CON1Y = (DEFINI.Th(0) + ComAnalysis.EntPupil) * yyy / rcos + OBJbeamY
                    CON1X = (DEFINI.Th(0) + ComAnalysis.EntPupil) * xxx / rcos + OBJbeamX
                End If

                ipup = ipup + 1
                ' ipup2 and ipup3 both start at the centre and move apart. Each traced cell (ipup,
                ' ipup2) therefore has a mirror (ipup, ipup3) at the same distance from the centre
                ' line.
                ipup2 = NpupilDevH
                ipup3 = NpupilDevH + 1

                If ComAnalysis.RayAiming = 1 Then
                    WorkY(ipup) = CON1Y
                ElseIf ComAnalysis.AplanaticAiming = 0 _
                Or ComAnalysis.ObjNA <= 0.1 Then
                    If ComAnalysis.IncidentTelecen = 1 Then
                        WorkY(ipup) = CON1Y - OBJbeamY
                    Else
                        WorkY(ipup) = CON1Y
                    End If
                Else
                    ' In cosine mode, WorkY and WorkX hold grid indices rather than coordinates.
                    WorkY(ipup) = ipup
                End If

                Do Until ipup2 + 1 > ComAnalysis.NpupilDev
                    If ComAnalysis.RayAiming = 1 Then
                        CON1X = CON1X + ystart
                    ElseIf ComAnalysis.AplanaticAiming = 0 _
                    Or ComAnalysis.ObjNA <= 0.1 Then
                        CON1X = CON1X + ystart
                    Else
                        xxx = xxx + XBRD_START
                        ' Jumping to EndTrace skips the remaining rows, the rest of the wavelength
                        ' loop and the ILAST and JLAST assignments after it, so EndTrace sets them
                        ' again. The jump is taken when the X
                        ' cosine passes PXMAX or when 1 - yyy² - xxx² is negative, where no real
                        ' direction exists.
                        If xxx > PXMAX Then
                            GoTo EndTrace
                        End If
                        rcos = 1.0# - (yyy ^ 2.0# + xxx ^ 2.0#)
                        If rcos < 0.0# Then
                            GoTo EndTrace
                        End If
                        rcos = Math.Sqrt(rcos)
                        If DEFINI.Th(0) + ComAnalysis.EntPupil < 0.0 Then rcos = -rcos
                        CON1Y = (DEFINI.Th(0) + ComAnalysis.EntPupil) * yyy / rcos + OBJbeamY
                        CON1X = (DEFINI.Th(0) + ComAnalysis.EntPupil) * xxx / rcos + OBJbeamX
                    End If

                    If ComAnalysis.RayAiming = 1 Then
                        ' CR is the radius tested against xstart. In the telecentric case it is
                        ' measured from the object point.
                        CR = Math.Sqrt(CON1X * CON1X + CON1Y * CON1Y)
                    ElseIf ComAnalysis.IncidentTelecen = 1 Then
                        CR = Math.Sqrt((CON1X - OBJbeamX) ^ 2.0# + (CON1Y - OBJbeamY) ^ 2.0#)
                    Else
                        CR = Math.Sqrt(CON1X * CON1X + CON1Y * CON1Y)
                    End If

                    ipup2 = ipup2 + 1
                    ' Cells outside the disc or with failed rays keep amplitude 0, so AmpMap works
                    ' as a pupil mask: 1 only where a ray was traced successfully.
                    WaveMap(ipup, ipup2) = 0.0#
                    AmpMap(ipup, ipup2) = 0.0#

                    If ComAnalysis.RayAiming = 1 Then
                        WorkX(ipup2) = CON1X
                    ElseIf ComAnalysis.AplanaticAiming = 0 _
                    Or ComAnalysis.ObjNA <= 0.1 Then
                        If ComAnalysis.IncidentTelecen = 1 Then
                            WorkX(ipup2) = CON1X - OBJbeamX
                        Else
                            WorkX(ipup2) = CON1X
                        End If
                    Else
                        WorkX(ipup2) = ipup2
                    End If

                    ' Only points inside radius xstart are traced. On the 64 grid, the corner cell
                    ' at (4.92, 4.92) has radius about 6.96 and is skipped.
                    If CR <= xstart Then
                        CCOUNTHH = CCOUNTHH + 1
                        ' -99 marks the slot until the trace result is known. The mapping loop
                        ' later uses only slots whose flag is 0.
                        ComAnalysis.SpdMemory(CCOUNTHH, 0) = -99.0#
                        AmpMap(ipup, ipup2) = 0.0#

                        '
                        'キーポイント Using the CON1 position coords. get onto the input pupil
                        'キーポイント this point is unique for this XBD,YBD so it is iterated to until it is exact
                        If ComAnalysis.RayAiming = 1 Then
                            ' CONNRAY is handed to RayStop or RayStopEP, and TSKEW runs only if it
                            ' is still 0 afterwards.
                            CONNRAY = 0
                            OBJbeamYe = CON1Y
                            OBJbeamXe = CON1X
                            ' For RayAimingEasy 0 or 1, the aimed start point is read as
                            ' PlaneYe/PlaneXe less PlaneYeCt/PlaneXeCt. Any other setting uses
                            ' RayStopEP.
                            If ComAnalysis.RayAimingEasy = 0 Or ComAnalysis.RayAimingEasy = 1 Then
                                ComAnalysis.RayStop(SvectorErrH, OBJbeamY, OBJbeamX, OBJbeamZ, _
                                     OBJbeamYe, OBJbeamXe, CONNRAY, RAY_BEND)
                                CON1Y = ComAnalysis.PlaneYe - ComAnalysis.PlaneYeCt
                                CON1X = ComAnalysis.PlaneXe - ComAnalysis.PlaneXeCt
                            Else
                                ComAnalysis.RayStopEP(OBJbeamYe, OBJbeamXe, CON1Y, CON1X, CONNRAY)
                            End If

                            '
                            ComAnalysis.SpdWV1(CCOUNTHH, 1) = CON1Y
                            ' SpdWV1 keeps, for each in-disc ray, the aimed start, the pupil
                            ' target and both IERRAY codes.
                            ComAnalysis.SpdWV1(CCOUNTHH, 2) = CON1X
                            ComAnalysis.SpdWV1(CCOUNTHH, 3) = OBJbeamYe
                            ComAnalysis.SpdWV1(CCOUNTHH, 4) = OBJbeamXe
                            ComAnalysis.SpdWV1(CCOUNTHH, 5) = ComAnalysis.IERRAY(1)
                            ComAnalysis.SpdWV1(CCOUNTHH, 6) = ComAnalysis.IERRAY(2)
                        End If
                        '
                        'キーポイント  Trace the ray from its 1st optic to its last optic this is the object >>>> image calculation of the real optical path
                        '
                        RAY_BEND = 0
                        ' Bend state and interface flag are cleared before every trace, so one
                        ' ray's result cannot leak into the next.
                        ComAnalysis.RayInterFace = 0
                        If ComAnalysis.RayAiming = 1 Then
                            If CONNRAY = 0 Then 'Skew ray trace
                                '
                                ComAnalysis.TSKEW(SvectorErrH, I1, OBJbeamY, OBJbeamX, OBJbeamZ, _
                                CON1Y, CON1X, ISURF, RAY_BEND)
                            End If
                            ' CON1 is set back to the pupil target. The stored position and
                            ' mirrored WorkX are therefore grid coordinates, not the aimed start
                            ' point.
                            CON1Y = OBJbeamYe
                            CON1X = OBJbeamXe
                        Else
                            ComAnalysis.TSKEW(SvectorErrH, I1, OBJbeamY, OBJbeamX, OBJbeamZ, _
                              CON1Y, CON1X, ISURF, RAY_BEND)
                        End If

                        '-- if ImageOpdError in TSKEW, return
                        If ComAnalysis.ImageOpdError <> 0 Then
                            ' A TSKEW error aborts the whole run, leaving the maps partly filled.
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                            ComAnalysis.RayInterFace = 3
                            ComAnalysis.NpupilDev = NpupilDevBak
                            Exit Sub
                        End If



                        ' IERRAY(1) of 0 means the ray reached the image and its data are
                        ' recorded.
                        Select Case ComAnalysis.IERRAY(1)
                            Case 0
                                CCOUNTWW = CCOUNTWW + 1

                                ComAnalysis.SpdMemory(CCOUNTHH, 0) = 0.0#
                                ComAnalysis.SpdMemory(CCOUNTHH, 1) = CON1Y
                                ComAnalysis.SpdMemory(CCOUNTHH, 2) = CON1X

                                If ComAnalysis.AplanaticAiming = 1 _
                                And ComAnalysis.ObjNA > 0.1 Then
                                    ' In cosine mode, the row index and the column offset from the
                                    ' centre are stored instead of coordinates: column 33 of 64 is
                                    ' stored as 1.
                                    ComAnalysis.SpdMemory(CCOUNTHH, 1) = ipup
                                    ComAnalysis.SpdMemory(CCOUNTHH, 2) = ipup2 - NpupilDevH
                                End If


                                ' Columns 3 and 4 hold the ray's position at surface Msurf minus
                                ' the chief ray's, that is, the offset from the chief ray on that
                                ' surface.
                                ComAnalysis.SpdMemory(CCOUNTHH, 3) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                                ComAnalysis.SpdMemory(CCOUNTHH, 4) = DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)


                                ComAnalysis.SpdMemory(CCOUNTHH, 5) = ComAnalysis.OPDval
                                ComAnalysis.SpdMemory(CCOUNTHH, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)    'X_vc
                                ComAnalysis.SpdMemory(CCOUNTHH, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)    'Y_vc
                                ComAnalysis.SpdMemory(CCOUNTHH, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)    'Z_vc


                                ' Column 5 and WaveMap receive the same OPD value, which the
                                ' mapping below reads back.
                                WaveMap(ipup, ipup2) = ComAnalysis.OPDval
                                AmpMap(ipup, ipup2) = 1.0#
                            ' Failed rays keep IERRAY(2) in column 0, so the mapping loop skips
                            ' them whenever that code is nonzero.
                            Case Else
                                '
                                ComAnalysis.SpdMemory(CCOUNTHH, 0) = ComAnalysis.IERRAY(2)
                        End Select
                    End If


                    'A:Just the same ray on the other side


                    ipup3 = ipup3 - 1
                    ' The left half is copied from the right half, so the map is symmetric in X by
                    ' construction.
                    WaveMap(ipup, ipup3) = WaveMap(ipup, ipup2)
                    AmpMap(ipup, ipup3) = AmpMap(ipup, ipup2)

                    If ComAnalysis.RayAiming = 1 Then
                        ' The mirrored X is the negated traced X, or the mirror column index in
                        ' cosine mode.
                        WorkX(ipup3) = -CON1X
                    ElseIf ComAnalysis.AplanaticAiming = 0 _
                    Or ComAnalysis.ObjNA <= 0.1 Then
                        If ComAnalysis.IncidentTelecen = 1 Then
                            WorkX(ipup3) = -(CON1X - OBJbeamX)
                        Else
                            WorkX(ipup3) = -CON1X
                        End If
                    Else
                        WorkX(ipup3) = ipup3
                    End If
                Loop
            Loop

            ILAST = CCOUNTHH    'CHH
            JLAST = CCOUNTWW    'CWW
        Next SvectorErrH

EndTrace:
        ' Set again here because the jumps to EndTrace bypass the assignments inside the
        ' wavelength loop.
        ILAST = CCOUNTHH    'CHH
        JLAST = CCOUNTWW    'CWW
        '
        'Mapping OPD
        '
        'キーポイント Zero obscured rays on the right half of map
        CCOUNTHH = 0
        '

        If ILAST > 0 Then
            For ISURF = 1 To ILAST
                ' Only rays flagged 0, meaning traced successfully, enter the map.
                If ComAnalysis.SpdMemory(ISURF, 0) = 0.0# Then

                    CCOUNTHH = CCOUNTHH + 1


                    ' The count is checked only before the first entry of each pair, and exceeding
                    ' 65536 leaves through ThrowError.
                    If CCOUNTHH > 65536 Then
                        If (ComAnalysis.Language = "ENG") Then
                            MsgBox("Nbr of Aperture Division exceeds the limit.")
                        Else
                            MsgBox("瞳分割数が制限を超えます")
                        End If
                        GoTo ThrowError
                    End If

                    'キーポイント Zero the column at X=0   Load the OPD data for the rays in the right half of the PUPIL
                    DEFINI.Xdata(CCOUNTHH) = ComAnalysis.SpdMemory(ISURF, 2)
                    ' Each good ray gives two entries, at X and -X, with the same row coordinate
                    ' and OPD. The OPD is taken relative to WaveMap(H,H), the mirrored copy of the
                    ' first traced cell right of centre. On an even grid that cell lies half a
                    ' pitch from both axes.
                    DEFINI.Xdatb(CCOUNTHH) = ComAnalysis.SpdMemory(ISURF, 1)
                    DEFINI.Ydata(CCOUNTHH) = ComAnalysis.SpdMemory(ISURF, 5) - WaveMap(NpupilDevH, NpupilDevH)
                    DEFINI.YFdata(CCOUNTHH) = 0.0#

                    CCOUNTHH = CCOUNTHH + 1

                    DEFINI.Xdata(CCOUNTHH) = -ComAnalysis.SpdMemory(ISURF, 2)
                    DEFINI.Xdatb(CCOUNTHH) = ComAnalysis.SpdMemory(ISURF, 1)
                    DEFINI.Ydata(CCOUNTHH) = ComAnalysis.SpdMemory(ISURF, 5) - WaveMap(NpupilDevH, NpupilDevH)
                    DEFINI.YFdata(CCOUNTHH) = 0.0#

                End If

            Next ISURF
            '
        End If

        ' NOBS counts entries, which is twice the number of good rays, and NDPstat..NDPend spans
        ' all of them.
        DEFINI.NOBS = CCOUNTHH
        DEFINI.NDPstat = 1
        DEFINI.NDPend = DEFINI.NOBS

        '
        'キーポイント  Do the path length & wavefront analysis
        '-----------------------------------------------------------------------


        If DEFINI.NOBS <= 0 Then
            ' No ray got through, so nothing is analysed.
            MsgBox("透過光線がありません(opdplotwide)。", 0, DEFINI.AppName)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ComAnalysis.RayInterFace = 3
            ComAnalysis.NpupilDev = NpupilDevBak
            Exit Sub
        End If

        ' rmeanmu is declared As Object, so with Option Strict Off its arithmetic is late bound.
        ' It ends up as the mean OPD.
        Dim rmeanmu As Object = 0.0#
        For CCOUNTHH = 1 To DEFINI.NOBS
            rmeanmu = rmeanmu + DEFINI.Ydata(CCOUNTHH)
        Next CCOUNTHH

        rmeanmu = rmeanmu / DEFINI.NOBS

        ComAnalysis.WvfRms = 0.0#
        Dim ic As Integer = 0
        Dim mMesta_2 As Double
        Dim mVy_2 As Double
        Dim RWhlp1 As Double
        Dim RNN1 As Double

        For CCOUNTHH = 1 To DEFINI.NOBS
            '
            ic = ic + 1
            ' This is the population RMS about the mean, dividing by NOBS: OPDs of 0.1 and -0.1
            ' give a mean of 0 and an RMS of 0.1.
            RWhlp1 = (DEFINI.Ydata(CCOUNTHH) - rmeanmu)

            ComAnalysis.WvfRms = ComAnalysis.WvfRms + RWhlp1 * RWhlp1
        Next CCOUNTHH

        RNN1 = ComAnalysis.WvfRms / DEFINI.NOBS
        ComAnalysis.WvfRms = Math.Sqrt(RNN1)

        ' The wavelength is WaveLen(SPDwaveNbr) times 0.001. WaveLen 500 gives 0.5, and an RMS of
        ' 0.05 then gives (2π/0.5)² × 0.0025 ≈ 0.395, so mVy_2 ≈ 0.605.
        mMesta_2 = 2.0# * PI / (ComAnalysis.WaveLen(ComAnalysis.SPDwaveNbr) * 0.001)

        mMesta_2 = (mMesta_2 ^ 2.0#) * (ComAnalysis.WvfRms ^ 2.0#)
        mVy_2 = 1 - (mMesta_2)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' This is the normal exit, with the same restoration as the early exits.
        ComAnalysis.RayInterFace = 3
        ComAnalysis.NpupilDev = NpupilDevBak

        Exit Sub

        '-----------------Program Error return

ThrowError:
        '
        ComAnalysis.RayInterFace = 3
        ' The error exit restores the same shared state as the other exits.
        ComAnalysis.NpupilDev = NpupilDevBak
        ichk = SvectorErrH

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' File number 9 is closed. The message then depends on whether Err.Number is 76 and on the
        ' Language setting.
        VB.FileSystem.FileClose(9)
        If Err.Number = 76 Then
            If (ComAnalysis.Language = "ENG") Then
                MsgBox("Folder path not found.--RayEval1-OPDplotWide", 0, DEFINI.AppName)
            Else
                MsgBox("パスが見つかりません。--RayEval1-OPDplotWide", 0, DEFINI.AppName)
            End If
        Else
            If (ComAnalysis.Language = "ENG") Then
                MsgBox("Unexpected error.--RayEval1-OPDplotWide", 0, DEFINI.AppName)
            Else
                MsgBox("予期しないエラーが発生しました--RayEval1-OPDplotWide", 0, DEFINI.AppName)
            End If
        End If
        '
        Exit Sub
    End Sub

#End Region

End Class
