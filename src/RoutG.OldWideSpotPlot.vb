' Traces a spot diagram over a grid of entrance-pupil points for each selected wavelength and
' passes the results to the statistics and plotting routines. SPDplotWideOld first traces
' wavelength 1 over a half-pupil grid, filling SpdMemory, PupilMemory, SPDtran and the
' per-wavelength counts. It then retraces the same grid for each other selected wavelength.
' StatSpdData and the PlotSPD routines take no arguments and are called only after those shared
' fields and iWave are set for the wavelength in hand. NpupilDev is replaced by NpupilSPD for the
' run and put back at the end, and RayInterFace is left at 2.
Partial Friend Class RoutG
    Inherits System.Windows.Forms.Form


    Private Sub SPDplotWideOld()
        Dim iSide, iSideTotal, iFocus, iM As Short
        Dim RTy, RTx, ARG, CY0, CX0, CZ0 As Double
        Dim SPDyr1, SPDxr1 As Double
        Dim WDSC, DSC, DSCy, DSCx As Double
        Dim Xfac, Yfac As Double
        Dim tempStr As String = ""
        Dim n_x, n_y, n_z As Double
        Dim XP, YP As Double

        Dim ii, jj As Short
        Dim Ry, Rx, RyMax, RyMin, RxMax, RxMin, AreaMax, AreaMin, AreaPart As Double
        Dim YBar, XBar As Double
        Dim Ngrid, NgridMax As Short

        iM = 0
        RayInterFace = 0
        ' The caller's grid size is kept here and written back at the end, because NpupilDev is
        ' overwritten with the spot-diagram grid size for the whole run.
        Dim tempNpupildev As Short = NpupilDev
        NpupilDev = NpupilSPD
        ' Converting the Double quotient to Short rounds halves to even: 10 gives 5, 7 gives 4 and
        ' 5 gives 2.
        Dim NpupilH As Short = NpupilDev / 2
        Me.Text = "スポットダイアグラム"
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The object point is scaled by SCY0 once and reused as the ray start for every pupil
        ' point and wavelength.
        CY0 = RayObjYV * SCY0
        CX0 = RayObjXV * SCY0
        CZ0 = RayObjZV * SCY0
        Nstop = ASTOP
        Dim tempIDHOLD As Short = SPDwaveNbr
        Dim tempISTART As Short = 0
        Dim tempIMSIDE As Short
        Dim tempISIDE As Short = 1
        Dim tempIFACE As Short = 0

        ' Under ray aiming Entr is Clap(ASTOP). Otherwise it is SAY1 or SAY0 times EntPupilScale,
        ' chosen by whether ASTOP is 0, and IncidentTelecen gives the same value either way.
        ' EntrDelta is 2*Entr/NpupilDev, so NpupilDev steps span the diameter: Entr 5 and
        ' NpupilDev 10 give a step of 1.
        If (RayAiming = 1) Then
            Entr = Clap(ASTOP)
            EntrDelta = Entr / (0.5 * NpupilDev)
        ElseIf IncidentTelecen = 1 And ASTOP = 0 Then
            Entr = SAY1 * EntPupilScale
            EntrDelta = Entr / (0.5 * NpupilDev)
        ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
            Entr = SAY0 * EntPupilScale
            EntrDelta = Entr / (0.5 * NpupilDev)
        ElseIf ASTOP = 0 Then
            Entr = SAY1 * EntPupilScale
            EntrDelta = Entr / (0.5 * NpupilDev)
        Else
            Entr = SAY0 * EntPupilScale
            EntrDelta = Entr / (0.5 * NpupilDev)
        End If


        Dim RminSAX As Double
        Dim RminSAY As Double
        Dim RmaxSAY As Double
        Dim RmaxSAX As Double
        Dim DeltaSAY As Double
        Dim DeltaSAX As Double
        ' Only aplanatic aiming at ObjNA above 0.1 samples the pupil in direction cosines, between
        ' YcosLo..YcosUp and XcosLo..XcosUp, with NpupilDev steps across each range.
        If RayAiming = 1 Then
        ElseIf AplanaticAiming = 1 And ObjNA > 0.1 Then
            RminSAY = YcosLo
            RmaxSAY = YcosUp
            RminSAX = XcosLo
            RmaxSAX = XcosUp
            DeltaSAY = (RmaxSAY - RminSAY) / NpupilDev
            DeltaSAX = (RmaxSAX - RminSAX) / NpupilDev
        End If

        Dim Nspd, NspdTr As Short
        iWave = 1
        Nspd = 0 'SD
        NspdTr = 0 'SD
        ' Starting half a step below -Entr puts the first row, after its first increment, at -Entr
        ' + EntrDelta/2. With Entr 5 and step 1 the rows run -4.5, -3.5 … 4.5, so the samples are
        ' cell centres.
        If RayAiming = 1 Then
            yref = -Entr - EntrDelta * 0.5  'SD
        ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
            yref = -Entr - EntrDelta * 0.5  'SD
        Else
            SPDyr1 = RminSAY - DeltaSAY * 0.5
            SPDxr1 = -DeltaSAX * 0.5
        End If


        For iSide = 1 To NpupilDev
            If RayAiming = 1 Then
                yref = yref + EntrDelta
                xref = -EntrDelta * 0.5 'SD
            Else
                If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                    yref = yref + EntrDelta
                    xref = -EntrDelta * 0.5 'SD
                Else
                    SPDyr1 = SPDyr1 + DeltaSAY
                    SPDxr1 = -DeltaSAX * 0.5
                End If
            End If
            ' x starts at -EntrDelta/2 and is stepped before use, so only the positive-x half of
            ' the pupil is sampled: 0.5, 1.5 … up to NpupilH columns or until x passes Entr.
            For iFocus = 1 To NpupilH
                If RayAiming = 1 Then
                    xref = xref + EntrDelta
                    If xref > Entr Then Exit For
                Else
                    If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                        xref = xref + EntrDelta
                        If xref > Entr Then Exit For
                    Else
                        SPDxr1 = SPDxr1 + DeltaSAX
                        If SPDxr1 > RmaxSAX Then Exit For
                        ' ARG becomes the third direction cosine. A negative value means the
                        ' cosine pair lies outside the unit circle, so the row is ended there.
                        ARG = 1 - (SPDyr1 ^ 2 + SPDxr1 ^ 2)
                        If ARG < 0 Then Exit For
                        ARG = Math.Sqrt(ARG)
                        ' Flipping ARG with a negative distance keeps the distance-over-ARG ratio
                        ' positive. Distance 100 or -100 with cosines 0.1 and 0 both give yref =
                        ' 10.05 + CY0.
                        If Th(0) + EntPupil < 0 Then ARG = -ARG
                        yref = (Th(0) + EntPupil) * SPDyr1 / ARG + CY0    'SD
                        xref = (Th(0) + EntPupil) * SPDxr1 / ARG + CX0    'SD
                    End If
                End If
                RyMax = Math.Sqrt(xref * xref + yref * yref)
                ' Only grid points inside the circle of radius Entr are counted and traced, so
                ' Nspd counts the points inside the pupil, whether or not their trace succeeds.
                If RyMax <= Entr Then 'SD
                    Dim Iray As Short
                    Nspd = Nspd + 1 'SD
                    If (RayAiming = 1) Then
                        Iray = 0
                        ' XP and YP keep the pupil grid point. yref and xref are then replaced by
                        ' the aimed stop-plane offsets for the trace and restored from XP and YP
                        ' afterwards.
                        XP = yref
                        YP = xref
                        If RayAimingEasy = 0 Then
                            RayStop(iWave, CY0, CX0, CZ0, XP, YP, Iray, tempIFACE)
                            yref = PlaneYe - PlaneYeCt
                            xref = PlaneXe - PlaneXeCt
                        Else
                            RayStopEasy(XP, YP, yref, xref, Iray)
                        End If
                        SpdWV1(Nspd, 1) = yref
                        SpdWV1(Nspd, 2) = xref
                    End If
                    ' Each slot is zeroed before tracing, so a point that fails still has defined
                    ' entries.
                    SpdMemory(Nspd, 0) = 0
                    IPupilMemory(Nspd) = 0
                    SPDtran(Nspd, iWave) = 0
                    tempISTART = 1
                    tempIMSIDE = 0 'SD
                    If RayAiming = 1 Then
                    ElseIf IncidentTelecen = 1 Then
                        RTy = yref
                    Else
                        RTy = yref
                    End If
                    OPDcalFlag = 0
                    If (RayAiming = 1) Then
                        ' Under ray aiming TSKEW only runs when RayStop or RayStopEasy left Iray
                        ' at 0.
                        If Iray = 0 Then
                            'SD
                            TSKEW(iWave, tempISTART, CY0, CX0, CZ0, yref, xref, tempISIDE, tempIFACE)
                        End If
                        yref = XP
                        xref = YP
                    Else
                        TSKEW(iWave, tempISTART, CY0, CX0, CZ0, RTy, xref, tempISIDE, tempIFACE)
                    End If
                    ' IERRAY(1) = 0 marks a successful trace. Only then is NspdTr counted and the
                    ' image data stored, so NspdTr ≤ Nspd.
                    If IERRAY(1) = 0 Then
                        NspdTr = NspdTr + 1
                        SpdMemory(Nspd, 0) = 0   '  RayFailParameter
                        SpdMemory(Nspd, 1) = yref   '  SPDYtran   useYimage
                        SpdMemory(Nspd, 2) = xref
                        ' Spot coordinates are taken relative to ChiefMemory, so each spot is an
                        ' offset from the chief ray on surface Msurf.
                        SpdMemory(Nspd, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)  'SPDY    useYimageWavefront
                        SpdMemory(Nspd, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)   'SPDX
                        SPDYsave(Nspd, iWave) = SpdMemory(Nspd, 3)
                        SPDXsave(Nspd, iWave) = SpdMemory(Nspd, 4)
                        ' OPDval is multiplied by 1000 and divided by WaveLen(WaveNbrV), the
                        ' wavelength selected by WaveNbrV.
                        SpdMemory(Nspd, 5) = OPDval * 1000 / WaveLen(WaveNbrV)
                        SpdMemory(Nspd, 6) = DataMemory(Msurf, 10)
                        SpdMemory(Nspd, 7) = DataMemory(Msurf, 11)
                        SpdMemory(Nspd, 8) = DataMemory(Msurf, 12)
                        PupilMemory(Nspd, 1) = yref
                        PupilMemory(Nspd, 2) = xref
                    Else
                        ' On failure the code in IERRAY(2) is stored as the fail parameter.
                        ' SPDtran then records this per point, and it is 0 for successful points.
                        SpdMemory(Nspd, 0) = IERRAY(2)   '  RayFailParameter
                        IPupilMemory(Nspd) = IERRAY(2)   'Pupil RayFailFlag
                        PupilMemory(Nspd, 1) = yref   'Pupil  PlaneYe
                        PupilMemory(Nspd, 2) = xref  'Pupil   PlaneXe
                    End If
                    SPDtran(Nspd, iWave) = SpdMemory(Nspd, 0)   'In ray trace, RayFailParameter(Transparency of pupil)
                End If  'SD
            Next
        Next
        ' The first pass always runs with iWave = 1, so its counts go into the wavelength-1 slots.
        Nspdi = Nspd
        Nspdii = NspdTr
        NSPDsave(iWave) = Nspd
        NSPDtran(iWave) = NspdTr
        Npupili(1) = Nspdi
        Npupilii(1) = Nspdii


        ' Pupil position and shift default to 0, which is what the plain case with ASTOP = 0
        ' keeps. The other cases take EntPupil and PlaneYeCt, or CY0 for telecentric incidence
        ' with ASTOP = 0.
        PupilPosition = 0 'pupil position
        PupilShift = 0
        If RayAiming = 1 Then
            PupilPosition = EntPupil
            PupilShift = PlaneYeCt
        Else
            If IncidentTelecen = 1 And ASTOP = 0 Then
                PupilShift = CY0
            ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
                PupilPosition = EntPupil
                PupilShift = PlaneYeCt
            ElseIf ASTOP <> 0 Then
                PupilPosition = EntPupil
                PupilShift = PlaneYeCt
            End If

        End If
        PupilRadius = Entr

        ' With only wavelength 1 selected, the plot base is drawn before the statistics, and the
        ' wavelength-1 data is plotted inside the loop below.
        If SPDwaveNbr = 1 Then PlotSPDbase() 'SD
        StatSpdData()

        ' An SPDwaveNbr of 0 selects every wavelength from 1 to Nwave; otherwise only the one
        ' numbered SPDwaveNbr is processed.
        If SPDwaveNbr = 0 Then
            iwStart = 1
            iwEnd = Nwave
        Else
            iwStart = SPDwaveNbr
            iwEnd = SPDwaveNbr
        End If
        SPDR(0) = 0.0
        SPDX(0) = 0.0
        SPDY(0) = 0.0

        '  ******** Single Wavelength, using a pilot wavelengths for all system *********
        Dim WavePowerSum As Double = 0
        ' The weights are summed over the selected range only, so the weights used below add up to
        ' 1 within that range.
        For iWave = iwStart To iwEnd
            WavePowerSum = WavePowerSum + WaveWgt(iWave)
        Next
        For iWave = iwStart To iwEnd
            ' Wavelength 1 is not retraced; it reuses the first pass. Its spot sizes are added
            ' into index 0 with weight WaveWgt(1)/WavePowerSum.
            If iWave = 1 Then
                'Pilot Wave Plot
                If SPDwaveNbr = 0 Or SPDwaveNbr = 1 Then
                    PlotSPDdata()
                End If

                SPDR(0) = SPDR(0) + SPDR(iWave) * WaveWgt(iWave) / WavePowerSum
                SPDX(0) = SPDX(0) + SPDX(iWave) * WaveWgt(iWave) / WavePowerSum
                SPDY(0) = SPDY(0) + SPDY(iWave) * WaveWgt(iWave) / WavePowerSum
            ElseIf iWave = SPDwaveNbr Or SPDwaveNbr = 0 Then
                ' Every other selected wavelength is retraced over the same grid and stepping as
                ' the first pass, reusing Entr, EntrDelta and the cosine limits. PupilMemory is
                ' not rewritten, so the pupil plot keeps the first-pass data.
                Nspd = 0 'SD
                NspdTr = 0 'SD
                If RayAiming = 1 Then
                    yref = -Entr - EntrDelta * 0.5  'SD
                ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                    yref = -Entr - EntrDelta * 0.5  'SD
                Else
                    SPDyr1 = RminSAY - DeltaSAY * 0.5
                    SPDxr1 = -DeltaSAX * 0.5
                    ' This start point is overwritten at each column, because the column loop
                    ' recomputes yref and xref before using them.
                    ARG = Math.Sqrt(1 - (SPDyr1 ^ 2 + SPDxr1 ^ 2))
                    If Th(0) + EntPupil < 0 Then ARG = -ARG
                    yref = (Th(0) + EntPupil) * SPDyr1 / ARG + CY0    'SD
                    xref = (Th(0) + EntPupil) * SPDxr1 / ARG + CX0    'SD
                End If
                For iSide = 1 To NpupilDev
                    If RayAiming = 1 Then
                        yref = yref + EntrDelta
                        xref = -EntrDelta * 0.5 'SD
                    Else
                        If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                            yref = yref + EntrDelta
                            xref = -EntrDelta * 0.5 'SD
                        Else
                            SPDyr1 = SPDyr1 + DeltaSAY
                            SPDxr1 = -DeltaSAX * 0.5
                        End If
                    End If
                    For iFocus = 1 To NpupilH
                        If RayAiming = 1 Then
                            xref = xref + EntrDelta
                            If xref > Entr Then Exit For
                        Else
                            If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                                xref = xref + EntrDelta
                                If xref > Entr Then Exit For
                            Else
                                SPDxr1 = SPDxr1 + DeltaSAX
                                If SPDxr1 > RmaxSAX Then Exit For
                                ARG = 1 - (SPDyr1 ^ 2 + SPDxr1 ^ 2)
                                If ARG < 0 Then Exit For
                                ARG = Math.Sqrt(ARG)
                                If Th(0) + EntPupil < 0 Then ARG = -ARG
                                yref = (Th(0) + EntPupil) * SPDyr1 / ARG + CY0    'SD
                                xref = (Th(0) + EntPupil) * SPDxr1 / ARG + CX0    'SD
                            End If
                        End If
                        RyMax = Math.Sqrt(xref * xref + yref * yref)
                        If RyMax <= Entr Then 'SD
                            Dim Iray As Short
                            Nspd = Nspd + 1 'SD
                            SpdMemory(Nspd, 0) = 0
                            SPDtran(Nspd, iWave) = 0    'In ray trace, RayFailParameter(Transparency of pupil)
                            If (RayAiming = 1) Then
                                Iray = 0
                                XP = yref
                                YP = xref
                                If RayAimingEasy = 0 Then
                                    RayStop(iWave, CY0, CX0, CZ0, XP, YP, Iray, tempIFACE)
                                    yref = PlaneYe - PlaneYeCt
                                    xref = PlaneXe - PlaneXeCt
                                Else
                                    RayStopEasy(XP, YP, yref, xref, Iray)
                                End If
                            End If
                            tempISTART = 1
                            tempIMSIDE = 0 'SD
                            If RayAiming = 1 Then
                            ElseIf IncidentTelecen = 1 Then
                                RTy = yref
                            Else
                                RTy = yref
                            End If
                            OPDcalFlag = 0
                            ' RayInterFace is held at 0 only for the duration of TSKEW and then
                            ' given back its prior value.
                            tempRayInterFace = RayInterFace
                            RayInterFace = 0
                            If (RayAiming = 1) Then
                                If Iray = 0 Then
                                    TSKEW(iWave, tempISTART, CY0, CX0, CZ0, yref, xref, tempISIDE, tempIFACE)
                                End If
                                yref = XP
                                xref = YP
                            Else
                                TSKEW(iWave, tempISTART, CY0, CX0, CZ0, RTy, xref, tempISIDE, tempIFACE)
                            End If
                            RayInterFace = tempRayInterFace
                            If IERRAY(1) = 0 Then
                                NspdTr = NspdTr + 1
                                SpdMemory(Nspd, 0) = 0   '  RayFailParameter
                                SpdMemory(Nspd, 1) = yref   '  SPDYtran   useYimage
                                SpdMemory(Nspd, 2) = xref
                                SpdMemory(Nspd, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)  'SPDY    useYimageWavefront
                                SpdMemory(Nspd, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)   'SPDX
                                SPDYsave(Nspd, iWave) = SpdMemory(Nspd, 3)
                                SPDXsave(Nspd, iWave) = SpdMemory(Nspd, 4)
                                SpdMemory(Nspd, 5) = OPDval * 1000 / WaveLen(WaveNbrV)
                                SpdMemory(Nspd, 6) = DataMemory(Msurf, 10)
                                SpdMemory(Nspd, 7) = DataMemory(Msurf, 11)
                                SpdMemory(Nspd, 8) = DataMemory(Msurf, 12)
                            Else ' ierray(1) is -1
                                SpdMemory(Nspd, 0) = IERRAY(2)   '  RayFailParameter
                            End If
                            SPDtran(Nspd, iWave) = SpdMemory(Nspd, 0)   'In ray trace, RayFailParameter(Transparency of pupil)
                        End If   'SD
                    Next
                Next
                ' The per-wavelength counts are stored under iWave before StatSpdData runs for
                ' that wavelength.
                Nspdi = Nspd
                Nspdii = NspdTr
                NSPDsave(iWave) = Nspd
                NSPDtran(iWave) = NspdTr
                Npupili(iWave) = Nspdi
                Npupilii(iWave) = Nspdii
                StatSpdData()
                ' With a single wavelength selected, it is plotted as soon as it is traced. With
                ' all wavelengths selected, plotting waits for the loop below.
                If SPDwaveNbr <> 0 Then
                    PlotSPDbase()
                    PlotSPDdata()
                End If
            Else
                'Pupil data is aborted.
                Npupili(iWave) = 0   'in GridPlot, iwave is excluded
                Npupilii(iWave) = 0
            End If
        Next

        ' The base is drawn once, and then PlotSPDdata runs once per wavelength with iWave set as
        ' the loop variable.
        If SPDwaveNbr = 0 Then
            PlotSPDbase()
            For iWave = 1 To Nwave
                PlotSPDdata()
            Next
        End If
        PlotStatSpd()

        ' Xfac and Yfac are passed without being assigned in this method.
        PlotPupilBase(Xfac, Yfac) 'Pupil Plot
        PlotPupildata(Xfac, Yfac) 'Pupil Plot
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' RayInterFace is set to 2 on exit, whatever value it held on entry.
        RayInterFace = 2
        NpupilDev = tempNpupildev
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

End Class
