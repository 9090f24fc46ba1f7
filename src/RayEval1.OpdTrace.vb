' Samples a square grid of rays over half of the pupil for each weighted wavelength and traces
' each one with TSKEW. Per-ray results go into SpdMemory, and each wavelength's OPD peak, valley
' and peak-to-valley go into PeakOpdCheck, ValleyOpdCheck and PVopdCheck. OPDcheckWide adds a
' ray-aiming mode: the grid lies in the stop's clear aperture, and RayStop or RayStopEP supplies
' the entrance coordinates for each stop point. Both routines save RayInterFace, hold it at 0
' while tracing and restore it on every exit. After each trace they read IERRAY, OPDval,
' DataMemory and ImageOpdError.
Option Strict Off
Option Explicit On

Partial Friend Class RayEval1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' NoTransFlag is set to 0 on entry and becomes 1 only when a weighted wavelength has no ray
    ''' with IERRAY(1) = 0. The routine then returns at once, and later wavelengths are not
    ''' processed.
    ''' </summary>
    Private Sub OPDcheckWide(ByRef NoTransFlag As Object)
        'Copied from OPDcheck 2001.6.15

        'CADD initializes an optical path difference check(OPD-Check) routine
        'Chief Ray Focus Aiming

        Dim Stx As Double, Sty As Double, Stz As Double, Krs As Double, RHO As Double, RHYp As Double, RHXp As Double, RHYe As Double, RHXe As Double
        Dim JTELS As Short
        Dim CHIHYt As Double, CHIHXt As Double
        Dim Jmem As Integer
        Dim IFC As Integer
        Dim yoff As Double, xoff As Double, EDyre As Double, EDxre As Double
        Dim RYEfoc As Double, RXEfoc As Double, SFLAG As Short, Fdist As Double
        Dim Peakopd1 As Double, Valleyopd1 As Double
        Dim Ptv As Double, Yco As Double, Xco As Double, Yopd As Double
        Dim Xopd As Double, Rimval As Double, Delopd As Double
        Dim Spotr As Double, SpdNstop As Short
        Dim Avewav As Double, iq As Short, ir As Short, in_Renamed As Short
        Dim Nelmax As Integer, Noffax As Integer, RelEqu As Short
        Dim TotalWgt As Double, Ibc As Integer, Ibc0 As Integer
        Dim ScaleY As Double, ScaleX As Double, CheckEP As Short
        Dim YcosCe As Double, XcosCe As Double, Qye As Double, Qxe As Double, NaOffAxis As Double
        Dim TcD As Double, StoppingError As Boolean
        Dim Nrot As Integer
        Dim iErrSave As Short, RayInterFaceSave As Short
        Dim ExecState As Short
        Dim iRayAimingSave As Short
        Dim Pcy0 As Double, Pcx0 As Double, Pcz0 As Double
        Dim iCount As Short
        Dim iExecCount As Short
        Dim YcosStep As Double, XcosStep As Double
        Dim Zref As Double
        Dim Sfmin As Double, RSUM As Double
        Dim YcosFirst As Double, XcosFirst As Double, THinv As Double
        Dim YcosLower As Double, YcosUpper As Double, XcosLower As Double, XcosUpper As Double
        Dim iMajor As Short, iMinor As Short, iMinorStart As Short
        Dim NfftHalf As Short

        ' The "/" gives a Double that Option Strict Off converts to Short with banker's rounding,
        ' so NfftGrid = 64 gives 32 rows and an odd 5 gives 2. Nreset is half of NfftHalf again
        ' and is where the column counter starts.
        NfftHalf = NfftGrid / 2

        Dim Nreset As Short
        Nreset = NfftHalf / 2
        '90'П–Ê

        NoTransFlag = 0

        '2001.6.9
        '90'П–Ê

        Dim YcosSum As Double, XcosSum As Double, ZcosSum As Double
        Dim NumExecTrace As Integer, SpotCountCheck As Integer, CountSpotCheck As Integer
        Dim PiYcos As Double, PiXcos As Double
        Dim RayInterFaceRecord As Short
        Dim iErr_renamed As Short
        Dim Pcy0x As Double, Pcx0x As Double, Pcz0x As Double
        Dim iTrackRecord As Short

        iTrackRecord = 0
        PiYcos = Pi
        PiXcos = Pi * 2.0#

        '1997.6.10
        RayInterFaceRecord = RayInterFace
        ' RayInterFace stays 0 during tracing and is reset to 0 again before each ray. Every exit
        ' below, including the error handler, puts the saved value back.
        RayInterFace = 0

        '1997.6.9
        PeakOpd = 0.0#
        ' These extremes are shared by all wavelengths but are reseeded from the first passing ray
        ' of each one (Ibc0 = 1), so a previous wavelength's values never carry over.
        ValleyOpd = 0.0#

        On Error GoTo ErrorHandler

        'UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        '1999.12.28
        Pcy0 = RayObjYV * SCY0
        ' This is the object point in scaled units, and every ChiefTrace, RayStop and TSKEW call
        ' below starts from it.
        Pcx0 = RayObjXV * SCY0
        Pcz0 = RayObjZV * SCY0
        ' With ray aiming and an object distance of magnitude 1e8 or more, the point is instead
        ' placed on the y axis at TempObjHtRate times SCY0.
        If RayAiming = 1 And Math.Abs(Th(0)) >= 100000000.0# Then
            Pcy0 = TempObjHtRate * SCY0
            Pcx0 = 0.0# * SCY0
            Pcz0 = 0.0# * SCY0
        End If

        Nstop = ASTOP
        iErrSave = 1
        ExecState = 1

        JTELS = 0

        ' yoff is the sampling radius and Stz the grid pitch, 2 * yoff / NfftHalf, so NfftHalf
        ' cells span the full diameter; yoff = 10 and NfftHalf = 32 give Stz = 0.625. Under ray
        ' aiming the radius is the stop's clear aperture; otherwise it is SAY1 or SAY0, chosen by
        ' whether ASTOP is 0.
        If RayAiming = 1 Then
            yoff = Clap(ASTOP)
            Stz = yoff / (0.5 * NfftHalf)
        Else
            If ASTOP = 0 Then
                yoff = SAY1 * EntPupilScale
                Stz = yoff / (0.5 * NfftHalf)
            Else
                yoff = SAY0 * EntPupilScale
                Stz = yoff / (0.5 * NfftHalf)
            End If
        End If

        YcosStep = Stz
        XcosStep = Stz

        If RayAiming = 1 Then

        Else
            ' Aplanatic mode (only without ray aiming) steps in direction cosines, with Nreset
            ' steps from the centre cosine to the upper limit; YcosCen = 0, YcosUp = 0.4 and
            ' Nreset = 16 give a step of 0.025.
            If AplanaticAiming = 1 And ObjNA > 0.1 Then
                YcosLower = YcosLo
                YcosUpper = YcosUp
                XcosLower = XcosLo
                XcosUpper = XcosUp

                YcosStep = (YcosUpper - YcosCen) / Nreset
                XcosStep = (XcosUpper - XcosCen) / Nreset
            End If
        End If

        ' SPDwaveNbr = 0 evaluates wavelengths 1 to Nwave; any other value evaluates wavelength 1
        ' only.
        If SPDwaveNbr = 0 Then
            iq = 1
            ir = Nwave
        Else
            iq = 1
            ir = 1
        End If

        YcosSum = 0.0#
        ZcosSum = 0.0#
        iExecCount = 1
        '1994.11.7
        ChiefTrace(Pcy0, Pcx0, Pcz0, iExecCount, 0.0#, 0.0#, JTELS)

        '2001.6.9
        For in_Renamed = iq To ir
            ' Under ray aiming the chief ray is retraced for each wavelength, with both sums
            ' cleared before the call.
            If RayAiming = 1 Then
                YcosSum = 0.0#
                ZcosSum = 0.0#
                ChiefTraceWV(Pcy0, Pcx0, Pcz0, in_Renamed, YcosSum, ZcosSum, JTELS)
            End If
            ' Results are zeroed before the weight test, so a wavelength of zero weight reports 0
            ' for peak, valley and PV.
            PeakOpdCheck(in_Renamed) = 0.0#
            ValleyOpdCheck(in_Renamed) = 0.0#
            PVopdCheck(in_Renamed) = 0.0#

            If WaveWgt(in_Renamed) = 0.0# Then Continue For

            Ibc = 0
            Ibc0 = 0
            '2001.6.15Wide
            If RayAiming = 1 Then
                ' Rows start half a pitch below -yoff and are advanced before first use, so they
                ' sit at cell centres; with yoff = 10 and Stz = 0.625 they run from -9.6875 to
                ' 9.6875. Telecentric incidence centres the grid on Pcy0 instead of the axis.
                Fdist = -yoff - Stz / 2
            Else
                If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                    If IncidentTelecen = 1 Then
                        Fdist = Pcy0 - yoff - Stz / 2
                    Else
                        Fdist = -yoff - Stz / 2
                    End If
                Else
                    ' In aplanatic mode the row cosine starts half a step below YcosLower and the
                    ' column cosine half a step below zero; both are advanced before use.
                    YcosFirst = YcosLower - YcosStep / 2.0#
                    XcosFirst = -XcosStep / 2.0#
                End If
            End If

            'Major Do
            iMajor = 0
            ' Runs exactly NfftHalf times, once per grid row.
            Do Until iMajor + 1 > NfftHalf
                If RayAiming = 1 Then
                    Fdist = Fdist + Stz
                    Sfmin = -Stz / 2
                Else
                    If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                        Fdist = Fdist + Stz
                        If IncidentTelecen = 1 Then
                            Sfmin = Pcx0 - Stz / 2
                        Else
                            Sfmin = -Stz / 2
                        End If
                    Else
                        YcosFirst = YcosFirst + YcosStep
                        XcosFirst = -XcosStep / 2.0#
                        ' THinv is the z direction cosine. Its sign follows Th(0) + EntPupil, so
                        ' the projected point keeps the sign of its cosine. The next two lines
                        ' give where the ray from the object point meets the plane at that
                        ' distance.
                        THinv = Math.Sqrt(1.0# - (YcosFirst ^ 2 + XcosFirst ^ 2))
                        If Th(0) + EntPupil < 0.0# Then
                            THinv = -THinv
                        End If
                        Fdist = (Th(0) + EntPupil) * YcosFirst / THinv + Pcy0
                        Sfmin = (Th(0) + EntPupil) * XcosFirst / THinv + Pcx0
                    End If
                End If
                iMajor = iMajor + 1

                'Minor Do
                iMinor = Nreset
                iMinorStart = Nreset + 1
                ' The counter runs from Nreset to NfftHalf, so only NfftHalf - Nreset columns are
                ' visited, all on the positive-x side. With Stz = 0.625 and 16 columns, Sfmin runs
                ' from 0.3125 to 9.6875.
                Do Until iMinor + 1 > NfftHalf
                    If RayAiming = 1 Then
                        Sfmin = Sfmin + Stz
                    Else
                        If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                            Sfmin = Sfmin + Stz
                        Else
                            XcosFirst = XcosFirst + XcosStep
                            THinv = Math.Sqrt(1.0# - (YcosFirst ^ 2 + XcosFirst ^ 2))
                            If Th(0) + EntPupil < 0.0# Then
                                THinv = -THinv
                            End If
                            Fdist = (Th(0) + EntPupil) * YcosFirst / THinv + Pcy0
                            Sfmin = (Th(0) + EntPupil) * XcosFirst / THinv + Pcx0
                        End If
                    End If

                    If IncidentTelecen = 1 Then
                        ' Telecentric incidence measures the distance from the object point, and
                        ' other cases from the axis. Only points within yoff are traced, so the
                        ' corners of the square grid are skipped.
                        RSUM = Math.Sqrt(((Sfmin - Pcx0) ^ 2 + (Fdist - Pcy0) ^ 2))
                    Else
                        RSUM = Math.Sqrt((Sfmin * Sfmin + Fdist * Fdist))
                    End If
                    iMinor = iMinor + 1

                    If RSUM <= yoff Then
                        ' Ibc counts every traced point and indexes SpdMemory; Ibc0 counts only
                        ' passing rays.
                        Ibc = Ibc + 1

                        If RayAiming = 1 Then
                            iErr_renamed = 0
                            RHYp = Fdist
                            RHXp = Sfmin
                            ' RayStop aims at the stop point (RHYp, RHXp), and the entrance
                            ' coordinates are taken from PlaneYe and PlaneXe minus PlaneYeCt and
                            ' PlaneXeCt. Other RayAimingEasy values use RayStopEP, which returns
                            ' them in Fdist and Sfmin.
                            If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
                                RayStop(in_Renamed, Pcy0, Pcx0, Pcz0, RHYp, RHXp, iErr_renamed, JTELS)
                                Fdist = PlaneYe - PlaneYeCt
                                Sfmin = PlaneXe - PlaneXeCt
                            Else
                                RayStopEP(RHYp, RHXp, Fdist, Sfmin, iErr_renamed)
                            End If
                            ' For each slot, SpdWV1 keeps the aimed entrance coordinates, the stop
                            ' coordinates and the two error codes present after aiming.
                            SpdWV1(Ibc, 1) = Fdist
                            SpdWV1(Ibc, 2) = Sfmin
                            SpdWV1(Ibc, 3) = RHYp
                            SpdWV1(Ibc, 4) = RHXp
                            SpdWV1(Ibc, 5) = IERRAY(1)
                            SpdWV1(Ibc, 6) = IERRAY(2)
                        End If

                        ' -99 marks a slot as attempted. It stays if the run aborts on
                        ' ImageOpdError and is otherwise replaced by 0 on success or IERRAY(2) on
                        ' failure.
                        SpdMemory(Ibc, 0) = -99.0#

                        JTELS = 0
                        '1996.9.19
                        RayInterFace = 0

                        If RayAiming = 1 Then

                            'Skewtrace
                            If iErr_renamed = 0 Then
                                ' The trace runs from the aimed coordinates only when aiming
                                ' reported no error. Fdist and Sfmin then go back to the stop grid
                                ' values, since later steps add Stz to them and the stored
                                ' coordinates must be grid points.
                                TSKEW(in_Renamed, iErrSave, Pcy0, Pcx0, Pcz0, Fdist, Sfmin, ExecState, JTELS)
                            End If

                            Fdist = RHYp
                            Sfmin = RHXp
                        Else
                            If RayAiming = 1 And Not CBool(in_Renamed = 1) Then
                                If SpdWV1(Ibc, 5) = 13 And SpdWV1(Ibc, 6) = 1 Then
                                    IERRAY(1) = SpdWV1(Ibc, 5)
                                    IERRAY(2) = SpdWV1(Ibc, 6)
                                Else
                                    Fdist = SpdWV1(Ibc, 1)
                                    Sfmin = SpdWV1(Ibc, 2)

                                    TSKEW(in_Renamed, iErrSave, Pcy0, Pcx0, Pcz0, Fdist, Sfmin, ExecState, JTELS)

                                    Fdist = SpdWV1(Ibc, 3)
                                    Sfmin = SpdWV1(Ibc, 4)
                                End If
                            Else
                                ' Without ray aiming, the grid coordinates, or the projected
                                ' aplanatic ones, go straight into the skew trace.
                                TSKEW(in_Renamed, iErrSave, Pcy0, Pcx0, Pcz0, Fdist, Sfmin, ExecState, JTELS)
                            End If
                        End If

                        ' Any nonzero ImageOpdError ends the whole check, leaving NoTransFlag at 0
                        ' and this wavelength's results at their zeroed values.
                        If ImageOpdError <> 0 Then
                            RayInterFace = RayInterFaceRecord
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                            Exit Sub
                        End If

                        '1998.2.10
                        If IERRAY(1) = 0 Then
                            Ibc0 = Ibc0 + 1

                            '1997.11.5
                            SpdMemory(Ibc, 0) = 0.0#

                            SpdMemory(Ibc, 1) = Fdist
                            SpdMemory(Ibc, 2) = Sfmin

                            If RayAiming = 1 Then
                            Else
                                If AplanaticAiming = 1 And ObjNA > 0.1 Then
                                    ' Aplanatic mode stores row and column indices instead of
                                    ' coordinates. The column index runs from 1 to NfftHalf -
                                    ' Nreset because iMinor was already advanced.
                                    SpdMemory(Ibc, 1) = iMajor
                                    SpdMemory(Ibc, 2) = iMinor - Nreset
                                End If
                            End If

                            '1997.3.7
                            SpdMemory(Ibc, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)

                            ' Columns 3 and 4 hold DataMemory row Msurf, columns 1 and 2, minus
                            ' the matching ChiefMemory entries.
                            SpdMemory(Ibc, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)


                            ' OPDval is stored as the trace left it.
                            SpdMemory(Ibc, 5) = OPDval


                            ' Columns 6 to 8 copy DataMemory row Msurf, columns 10 to 12,
                            ' unchanged.
                            SpdMemory(Ibc, 6) = DataMemory(Msurf, 10)
                            SpdMemory(Ibc, 7) = DataMemory(Msurf, 11)
                            SpdMemory(Ibc, 8) = DataMemory(Msurf, 12)

                            ' For example, OPD values 0.2, -0.1 and 0.5 give peak 0.5, valley -0.1
                            ' and PV 0.6.
                            If Ibc0 = 1 Then
                                PeakOpd = OPDval
                                ValleyOpd = OPDval
                            Else
                                If PeakOpd < OPDval Then PeakOpd = OPDval
                                If ValleyOpd > OPDval Then ValleyOpd = OPDval
                            End If
                        Else
                            ' A failed ray keeps its slot, with the second error code as status,
                            ' so slots 1 to Ibc stay contiguous.
                            SpdMemory(Ibc, 0) = IERRAY(2)
                        End If
                    End If
                Loop
            Loop
            SpotCountCheck = Ibc
            CountSpotCheck = Ibc0
            ' No ray passed for this wavelength. The routine sets the flag and shows a
            ' no-transmitted-ray dialog unless the saved RayInterFace is 7. It then restores state
            ' and returns without touching later wavelengths.
            If CountSpotCheck <= 0 Then
                NoTransFlag = 1
                If RayInterFaceRecord <> 7 Then
                    MsgBox("透過光線がありません(opdcheckwide)", , AppName)
                End If
                RayInterFace = RayInterFaceRecord
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If

            ' These are reached only when at least one ray passed; PV is peak minus valley.
            PeakOpdCheck(in_Renamed) = PeakOpd
            ValleyOpdCheck(in_Renamed) = ValleyOpd
            PVopdCheck(in_Renamed) = PeakOpd - ValleyOpd
        Next in_Renamed

        Noffax = 0

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        RayInterFace = RayInterFaceRecord

        Exit Sub

        'UPGRADE_WARNING: Label ErrorHandler has a new behavior.
ErrorHandler:
        '1997.6.10
        RayInterFace = RayInterFaceRecord
        iTrackRecord = in_Renamed
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' File number 9 is closed before the message is shown; NoTransFlag stays 0 on this path.
        FileClose(9)

        '1994.11.10
        If Language = "ENG" Then
            ' The message is in English only when Language is "ENG".
            MsgBox("Unexpected error.--RayEval1--OPDcheckWide", , AppName)
        Else
            MsgBox("予期しないエラーが発生しました--RayEval1-OPDcheckWide", , AppName)
        End If

    End Sub

    ''' <summary>
    ''' Uses the same grid, tracing and bookkeeping as OPDcheckWide, but with no ray-aiming branch
    ''' and no chief-ray trace, so ChiefMemory is used as it stands when offsets are formed.
    ''' </summary>
    Private Sub OPDcheck(ByRef NoTransFlag As Object) 'Copied from OPDcheck
        'CADD initializes an optical path difference check(OPD-Check) routine

        Dim Stx As Double, Sty As Double, Stz As Double, Krs As Double, RHO As Double, RHYp As Double, RHXp As Double, RHYe As Double, RHXe As Double
        Dim JTELS As Short
        Dim CHIHYt As Double, CHIHXt As Double
        Dim Jmem As Integer
        Dim IFC As Integer
        Dim yoff As Double, xoff As Double, EDyre As Double, EDxre As Double
        Dim RYEfoc As Double, RXEfoc As Double, SFLAG As Short, Fdist As Double
        Dim Peakopd1 As Double, Valleyopd1 As Double
        Dim Ptv As Double, Yco As Double, Xco As Double, Yopd As Double
        Dim Xopd As Double, Rimval As Double, Delopd As Double
        Dim Spotr As Double, SpdNstop As Short
        Dim Avewav As Double, iq As Short, ir As Short, in_Renamed As Short
        Dim Nelmax As Integer, Noffax As Integer, RelEqu As Short
        Dim TotalWgt As Double, Ibc As Integer, Ibc0 As Integer
        Dim ScaleY As Double, ScaleX As Double, CheckEP As Short
        Dim YcosCe As Double, XcosCe As Double, Qye As Double, Qxe As Double, NaOffAxis As Double
        Dim TcD As Double, StoppingError As Boolean
        Dim Nrot As Integer
        Dim iErrSave As Short, RayInterFaceSave As Short
        Dim ExecState As Short
        Dim iRayAimingSave As Short
        Dim Pcy0 As Double, Pcx0 As Double, Pcz0 As Double
        Dim iCount As Short
        Dim iExecCount As Short
        Dim YcosStep As Double, XcosStep As Double
        Dim Zref As Double
        Dim Sfmin As Double, RSUM As Double
        Dim YcosFirst As Double, XcosFirst As Double, THinv As Double
        Dim YcosLower As Double, YcosUpper As Double, XcosLower As Double, XcosUpper As Double
        Dim iMajor As Short, iMinor As Short, iMinorStart As Short
        Dim NfftHalf As Short

        ' The Short conversion works as above, giving NfftHalf rows and NfftHalf - Nreset columns.
        NfftHalf = NfftGrid / 2

        Dim Nreset As Short
        Nreset = NfftHalf / 2
        '90'П–Ê

        NoTransFlag = 0

        Dim YcosSum As Double, XcosSum As Double, ZcosSum As Double
        Dim NumExecTrace As Integer, SpotCountCheck As Integer, CountSpotCheck As Integer
        Dim PiYcos As Double, PiXcos As Double
        Dim RayInterFaceRecord As Short
        Dim iErr_renamed As Short
        Dim Pcy0x As Double, Pcx0x As Double, Pcz0x As Double
        Dim iTrackRecord As Short

        iTrackRecord = 0
        PiYcos = Pi
        PiXcos = Pi * 2.0#

        '1997.6.10
        RayInterFaceRecord = RayInterFace
        ' RayInterFace is zeroed for the run and restored on each exit path.
        RayInterFace = 0

        '1997.6.9
        PeakOpd = 0.0#
        ValleyOpd = 0.0#

        On Error GoTo ErrorHandler

        'UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        '1999.12.28
        Pcy0 = RayObjYV * SCY0
        ' The object point always comes from the object vectors here.
        Pcx0 = RayObjXV * SCY0
        Pcz0 = RayObjZV * SCY0

        Nstop = ASTOP
        iErrSave = 1
        ExecState = 1

        JTELS = 0

        ' The pitch is 2 * yoff / NfftHalf over the entrance pupil; yoff = 8 and NfftHalf = 16
        ' give Stz = 1.
        If ASTOP = 0 Then
            yoff = SAY1 * EntPupilScale
            Stz = yoff / (0.5 * NfftHalf)
        Else
            yoff = SAY0 * EntPupilScale
            Stz = yoff / (0.5 * NfftHalf)
        End If

        YcosStep = Stz
        XcosStep = Stz

        ' Aplanatic mode steps in direction cosines, reaching the upper limit from the centre in
        ' Nreset steps.
        If AplanaticAiming = 1 And ObjNA > 0.1 Then
            YcosLower = YcosLo
            YcosUpper = YcosUp
            XcosLower = XcosLo
            XcosUpper = XcosUp

            YcosStep = (YcosUpper - YcosCen) / Nreset
            XcosStep = (XcosUpper - XcosCen) / Nreset
        End If

        If SPDwaveNbr = 0 Then
            iq = 1
            ir = Nwave
        Else
            iq = 1
            ir = 1
        End If

        ' Wavelengths 1 to Nwave are evaluated, or only wavelength 1 when SPDwaveNbr is nonzero;
        ' zero-weight wavelengths report 0.
        For in_Renamed = iq To ir
            PeakOpdCheck(in_Renamed) = 0.0#
            ValleyOpdCheck(in_Renamed) = 0.0#
            PVopdCheck(in_Renamed) = 0.0#

            If WaveWgt(in_Renamed) = 0.0# Then Continue For

            Ibc = 0
            Ibc0 = 0
            ' The first row sits half a pitch below -yoff, or below Pcy0 - yoff under telecentric
            ' incidence, and is advanced before use.
            If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                If IncidentTelecen = 1 Then
                    Fdist = Pcy0 - yoff - Stz / 2
                Else
                    Fdist = -yoff - Stz / 2
                End If
            Else
                YcosFirst = YcosLower - YcosStep / 2.0#
                XcosFirst = -XcosStep / 2.0#
            End If

            'Major Do
            iMajor = 0
            ' Runs once per row, NfftHalf times.
            Do Until iMajor + 1 > NfftHalf
                If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                    Fdist = Fdist + Stz
                    If IncidentTelecen = 1 Then
                        Sfmin = Pcx0 - Stz / 2
                    Else
                        Sfmin = -Stz / 2
                    End If
                Else
                    YcosFirst = YcosFirst + YcosStep
                    XcosFirst = -XcosStep / 2.0#
                    ' The z direction cosine takes the sign of Th(0) + EntPupil, so the projected
                    ' point keeps the sign of its cosine.
                    THinv = Math.Sqrt(1.0# - (YcosFirst ^ 2 + XcosFirst ^ 2))
                    If Th(0) + EntPupil < 0.0# Then
                        THinv = -THinv
                    End If
                    Fdist = (Th(0) + EntPupil) * YcosFirst / THinv + Pcy0
                    Sfmin = (Th(0) + EntPupil) * XcosFirst / THinv + Pcx0
                End If
                iMajor = iMajor + 1

                'Minor Do
                iMinor = Nreset
                iMinorStart = Nreset + 1
                ' Only the positive-x half is sampled, NfftHalf - Nreset columns.
                Do Until iMinor + 1 > NfftHalf
                    If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                        Sfmin = Sfmin + Stz
                    Else
                        XcosFirst = XcosFirst + XcosStep
                        THinv = Math.Sqrt(1.0# - (YcosFirst ^ 2 + XcosFirst ^ 2))
                        If Th(0) + EntPupil < 0.0# Then
                            THinv = -THinv
                        End If
                        Fdist = (Th(0) + EntPupil) * YcosFirst / THinv + Pcy0
                        Sfmin = (Th(0) + EntPupil) * XcosFirst / THinv + Pcx0
                    End If

                    ' Points farther than yoff from the axis, or from the object point when
                    ' telecentric, are not traced.
                    If IncidentTelecen = 1 Then
                        RSUM = Math.Sqrt(((Sfmin - Pcx0) ^ 2 + (Fdist - Pcy0) ^ 2))
                    Else
                        RSUM = Math.Sqrt((Sfmin * Sfmin + Fdist * Fdist))
                    End If
                    iMinor = iMinor + 1

                    If RSUM <= yoff Then
                        Ibc = Ibc + 1

                        ' The slot stays -99 if the run aborts after this trace.
                        SpdMemory(Ibc, 0) = -99.0#

                        JTELS = 0
                        ' IERRAY, OPDval and DataMemory are read right after this call.
                        TSKEW(in_Renamed, iErrSave, Pcy0, Pcx0, Pcz0, Fdist, Sfmin, ExecState, JTELS)

                        ' A nonzero ImageOpdError aborts the whole check with NoTransFlag still 0.
                        If ImageOpdError <> 0 Then
                            RayInterFace = RayInterFaceRecord
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                            Exit Sub
                        End If

                        '1998.2.10
                        If IERRAY(1) = 0 Then
                            Ibc0 = Ibc0 + 1

                            '1997.11.5
                            SpdMemory(Ibc, 0) = 0.0#

                            SpdMemory(Ibc, 1) = Fdist
                            SpdMemory(Ibc, 2) = Sfmin

                            ' Aplanatic mode records row and column indices, the column running
                            ' from 1 to NfftHalf - Nreset.
                            If AplanaticAiming = 1 And ObjNA > 0.1 Then
                                SpdMemory(Ibc, 1) = iMajor
                                SpdMemory(Ibc, 2) = iMinor - Nreset
                            End If

                            '1997.3.7
                            SpdMemory(Ibc, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)

                            ' Columns 3 and 4 are offsets from ChiefMemory; columns 6 to 8 copy
                            ' DataMemory row Msurf.
                            SpdMemory(Ibc, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)


                            SpdMemory(Ibc, 5) = OPDval


                            SpdMemory(Ibc, 6) = DataMemory(Msurf, 10)
                            SpdMemory(Ibc, 7) = DataMemory(Msurf, 11)
                            SpdMemory(Ibc, 8) = DataMemory(Msurf, 12)

                            ' The first passing ray of each wavelength seeds both extremes.
                            If Ibc0 = 1 Then
                                PeakOpd = OPDval
                                ValleyOpd = OPDval
                            Else
                                If PeakOpd < OPDval Then PeakOpd = OPDval
                                If ValleyOpd > OPDval Then ValleyOpd = OPDval
                            End If
                        Else
                            ' A failed ray keeps its slot with IERRAY(2) as status.
                            SpdMemory(Ibc, 0) = IERRAY(2)
                        End If
                    End If
                Loop
            Loop
            SpotCountCheck = Ibc
            CountSpotCheck = Ibc0
            ' When no ray passes, the flag is set, the dialog is shown unless the saved interface
            ' is 7, and the routine returns.
            If CountSpotCheck <= 0 Then
                NoTransFlag = 1
                If RayInterFaceRecord <> 7 Then
                    MsgBox("透過光線がありません(opdcheck)", , AppName)
                End If
                RayInterFace = RayInterFaceRecord
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If

            PeakOpdCheck(in_Renamed) = PeakOpd
            ValleyOpdCheck(in_Renamed) = ValleyOpd
            PVopdCheck(in_Renamed) = PeakOpd - ValleyOpd
        Next in_Renamed

        Noffax = 0

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        '1997.6.10
        RayInterFace = RayInterFaceRecord

        Exit Sub

        'UPGRADE_WARNING: Label ErrorHandler has a new behavior.
ErrorHandler:
        '1997.6.10
        RayInterFace = RayInterFaceRecord

        iTrackRecord = in_Renamed
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' File number 9 is closed before the error message; NoTransFlag stays 0.
        FileClose(9)

        '1994.11.10
        If Language = "ENG" Then
            ' The message is in English only when Language is "ENG".
            MsgBox("Unexpected error.--RayEval1-OPDcheck", , AppName)
        Else
            MsgBox("予期しないエラーが発生しました--RayEval1-OPDcheck", , AppName)
        End If

    End Sub
End Class
