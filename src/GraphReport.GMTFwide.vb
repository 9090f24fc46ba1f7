' Computes a geometric MTF for one field point. It traces a grid of rays across the pupil, takes
' each ray's transverse offset from the chief ray at the image surface, and averages cosine and
' sine phase terms of those offsets at each frequency step. Per-wavelength curves go into MtfRS,
' MtfRM, MtfRMC and MtfRMS. Weight-averaged meridional and sagittal curves go into MTFG and into
' MMTFG at slot iMTFfield. ChiefTrace and TSKEW fill Ray, DataMemory, ChiefMemory and IERRAY, so
' each trace must run before those arrays are read. With ray aiming on, RayStop or RayStopEP first
' turns each grid point into an aimed pupil coordinate.
Partial Class GraphReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' NoTransFlag returns 1 when some wavelength passes no ray at all; the routine then exits
    ''' early and leaves MTFG unchanged. Otherwise it returns 0.
    ''' </summary>
    Private Sub GMTFwide(ByRef NoTransFlag As Short)
        NoTransFlag = 0

        Dim PupilAmpNbrHalf As Short
        Dim RayObjYTmp, RayObjXTmp, RayObjZTmp, BoxSize As Double
        Dim Yin, Xin, Zin, C3, YpupilW, XpupilW As Double
        Dim ipS, ipW, Ip, Ic, ipP, Jp, Ipup, Ixp, JR, Nbeam, IPWrun, IError As Short
        Dim SAxy, UseNA, PupMax As Double
        C3 = 3.14159265358979
        ' SrTmp holds the pupil division count so it can be put back at the end of a normal run.
        Dim SrTmp As Integer = NpupilDev
        NpupilDev = NpupilDev
        ' Only the positive-X columns are sampled, so half the division count is used. Assigning
        ' the Double to a Short rounds a .5 result to even, so 21 gives 10.
        PupilAmpNbrHalf = NpupilDev / 2
        RayInterFace = 0
        If Language = "ENG" Then RoutG.Text = "Geometric-MTF" Else RoutG.Text = "幾何光学的MTF"
        Cursor.Current = Cursors.WaitCursor

        RayObjYTmp = RayObjYV * SCY0
        RayObjXTmp = RayObjXV * SCY0
        RayObjZTmp = RayObjZV * SCY0

        ' With ray aiming and an object thickness of at least 1e8 (object at infinity), the height
        ' comes from TempObjHtRate, and X and Z are set to zero.
        If RayAiming = 1 And Math.Abs(Th(0)) >= 100000000.0# Then
            RayObjYTmp = TempObjHtRate * SCY0 'SPD ON 前の物高が残っているので
            RayObjXTmp = 0 * SCY0 'SPD ON 前の物高
            RayObjZTmp = 0 * SCY0 'SPD ON 前の物高
        End If

        Nstop = ASTOP

        ipS = SPDwaveNbr
        JR = 0
        Nbeam = 1
        ipW = 0
        ' BoxSize is the half-width of the sampled pupil, and PupMax is the grid pitch. For
        ' example, BoxSize 10 and 20 divisions give a pitch of 1.
        If RayAiming = 1 Then
            BoxSize = Clap(ASTOP)
            PupMax = BoxSize / (0.5 * NpupilDev)

        Else
            If ASTOP = 0 Then
                BoxSize = SAY1 * EntPupilScale
                PupMax = BoxSize / (0.5 * NpupilDev)
            Else
                BoxSize = SAY0 * EntPupilScale
                PupMax = BoxSize / (0.5 * NpupilDev)
            End If
        End If

        Dim YcosU, YcosL, XcosU, XcosL, Ye, Xe, dYe, dXe As Double
        ' Ray aiming skips the aplanatic setup. Aplanatic aiming above ObjNA 0.1 steps direction
        ' cosines between the lower and upper limits, e.g. a range of 0.4 over 20 divisions gives
        ' a step of 0.02.
        If RayAiming = 1 Then
            GoTo 25
        ElseIf AplanaticAiming = 1 And ObjNA > 0.1 Then
            YcosL = YcosLo
            YcosU = YcosUp
            XcosL = XcosLo 'Y & X方向の開口数の上限と下限
            XcosU = XcosUp
            dYe = (YcosU - YcosL) / NpupilDev
            dXe = (XcosU - XcosL) / NpupilDev
        End If
25:     'end of RayAiming = 1 for CalPupRange 2008 1/11

        If SPDwaveNbr = 0 Then
            iwStart = 1 : iwEnd = Nwave
        Else
            iwStart = 1 : iwEnd = 1
        End If

        If RealNAFlag = 1 Then
            UseNA = RealNA
        Else
            UseNA = ImgNA
        End If

        iWaveCutOff = 1

        ' WaveLen is scaled by 0.001, so the cutoff 2·NA/λ is in cycles per mm. For example, NA
        ' 0.25 at 0.5 gives 1000. iWaveCutOff keeps the wavelength with the highest cutoff.
        If SPDwaveNbr = 0 Then
            iwStart = 1 : iwEnd = Nwave
            CutOffFrq = 0.0#
            For Ip = 1 To Nwave
                SAxy = 2 * UseNA / (WaveLen(Ip) * 0.001)
                If SAxy > CutOffFrq Then
                    iWaveCutOff = Ip
                    CutOffFrq = SAxy
                End If
            Next
        Else
            iwStart = 1 : iwEnd = 1
            iWaveCutOff = 1
            CutOffFrq = 2 * UseNA / (WaveLen(iWaveCutOff) * 0.001)
        End If

        ipS = 1
        ChiefTrace(RayObjYTmp, RayObjXTmp, RayObjZTmp, ipS, 0.0#, 0.0#, ipW)

        Dim CHIEFTX, CHIEFTY, PupRadius, cutoff, UPLIM3, UPLIM2, MtfAdj As Double
        Dim StrBufErr As String
        For Ip = iwStart To iwEnd

            DyMax(Ip) = 0
            DxMax(Ip) = 0
            JR = 1
            IPWrun = 0
            ' The chief ray is traced again for each wavelength, and its image coordinates are
            ' read only when the trace succeeded.
            TSKEW(Ip, JR, RayObjYTmp, RayObjXTmp, RayObjZTmp, 0.0#, 0.0#, Nbeam, ipW)

            If IERRAY(1) = 0 Then
                CHIEFTX = Ray(Msurf, 1)
                CHIEFTY = Ray(Msurf, 2)
            Else
            End If

            Ixp = 0
            Ipup = 0
            If RayAiming = 1 Then  'New Add Apr.20 SPD
                ' The start sits half a pitch before the first row. With BoxSize 10 and pitch 1,
                ' the rows are centred at -9.5, -8.5 … 9.5.
                Ye = -BoxSize - PupMax * 0.5
            ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                Ye = -BoxSize - PupMax * 0.5
            Else
                ' Direction cosines become an entrance-pupil point by projecting the distance
                ' Th(0)+EntPupil along the ray. The Z cosine is negated when that distance is
                ' negative, so the projection stays on the correct side.
                Yin = YcosL - dYe * 0.5
                Xin = -dXe * 0.5
                Zin = Math.Sqrt(1 - (Yin ^ 2 + Xin ^ 2))
                If Th(0) + EntPupil < 0 Then Zin = -Zin
                Ye = (Th(0) + EntPupil) * Yin / Zin + RayObjYTmp
                Xe = (Th(0) + EntPupil) * Xin / Zin + RayObjXTmp
            End If

            For Ic = 1 To NpupilDev
                If RayAiming = 1 Then  'New Add Apr.20 SPD
                    Ye = Ye + PupMax
                    Xe = -PupMax * 0.5
                ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                    Ye = Ye + PupMax
                    Xe = -PupMax * 0.5
                Else
                    Yin = Yin + dYe
                    Xin = -dXe * 0.5
                    Zin = Math.Sqrt(1 - (Yin ^ 2 + Xin ^ 2))
                    If Th(0) + EntPupil < 0 Then Zin = -Zin
                    Ye = (Th(0) + EntPupil) * Yin / Zin + RayObjYTmp
                    Xe = (Th(0) + EntPupil) * Xin / Zin + RayObjXTmp
                End If


                ' Columns start at +PupMax/2, so only the X>0 half of the pupil is traced.
                For ipP = 1 To PupilAmpNbrHalf
                    If RayAiming = 1 Then  'New Add Apr.20 SPD
                        Xe = Xe + PupMax
                    ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                        Xe = Xe + PupMax
                    Else
                        Xin = Xin + dXe
                        ' In aplanatic mode, a row ends once the X cosine passes its upper limit
                        ' or the direction could not be a unit vector.
                        If Xin > XcosU Then
                            Exit For '=> Next Ic
                        End If
                        Zin = 1 - (Yin ^ 2 + Xin ^ 2)
                        If Zin < 0 Then
                            Exit For
                        End If
                        Zin = Math.Sqrt(Zin)
                        If Th(0) + EntPupil < 0 Then Zin = -Zin
                        Ye = (Th(0) + EntPupil) * Yin / Zin + RayObjYTmp
                        Xe = (Th(0) + EntPupil) * Xin / Zin + RayObjXTmp
                    End If


                    ' Grid points outside the circle of radius BoxSize are not traced, but they
                    ' still pass through the max-offset checks at label 2016.
                    PupRadius = System.Math.Sqrt(Xe * Xe + Ye * Ye) 'Adding Part Modeled After SkewFan
                    If PupRadius > BoxSize Then GoTo 2016

                    ' Ixp counts in-circle points and indexes SpdWV1, whether or not the ray later
                    ' traces through.
                    Ixp = Ixp + 1
                    If RayAiming = 1 Then
                        IError = 0
                        YpupilW = Ye
                        XpupilW = Xe
                        If RayAimingEasy = 0 Or RayAimingEasy = 1 Then 'SPD 1 Or 7
                            ' RayStop aims the ray at the stop, and the pupil plane hit relative
                            ' to its centre becomes the launch point. The grid point is kept in
                            ' YpupilW/XpupilW, and columns 5–6 keep the trace error codes.
                            RayStop(Ip, RayObjYTmp, RayObjXTmp, RayObjZTmp, YpupilW, XpupilW, IError, ipW)
                            Ye = PlaneYe - PlaneYeCt
                            Xe = PlaneXe - PlaneXeCt
                        Else
                            RayStopEP(YpupilW, XpupilW, Ye, Xe, IError)
                        End If
                        SpdWV1(Ixp, 1) = Ye
                        SpdWV1(Ixp, 2) = Xe
                        SpdWV1(Ixp, 3) = YpupilW
                        SpdWV1(Ixp, 4) = XpupilW
                        SpdWV1(Ixp, 5) = IERRAY(1)
                        SpdWV1(Ixp, 6) = IERRAY(2)
                    End If


                    '① SkewFan
                    JR = 1
                    IPWrun = 0
                    OPDcalFlag = 0   'CHIEF run or not
                    RayInterFace = 0
                    If RayAiming = 1 Then
                        If IError = 0 Then
                            ' After tracing with the aimed point, Ye/Xe go back to the grid
                            ' values. Stepping then continues on the grid, and SpdMemory records
                            ' grid positions.
                            TSKEW(Ip, JR, RayObjYTmp, RayObjXTmp, RayObjZTmp, Ye, Xe, Nbeam, ipW)
                        End If
                        Ye = YpupilW
                        Xe = XpupilW
                    ElseIf RayAiming = 1 And Ip <> 1 Then
                        If SpdWV1(Ixp, 5) = 13 And SpdWV1(Ixp, 6) = 1 Then
                            IERRAY(1) = SpdWV1(Ixp, 5)
                            IERRAY(2) = SpdWV1(Ixp, 6)
                        Else
                            Ye = SpdWV1(Ixp, 1)
                            Xe = SpdWV1(Ixp, 2)
                            TSKEW(Ip, JR, RayObjYTmp, RayObjXTmp, RayObjZTmp, Ye, Xe, Nbeam, ipW)
                            Ye = SpdWV1(Ixp, 3)
                            Xe = SpdWV1(Ixp, 4)
                        End If
                    Else
                        TSKEW(Ip, JR, RayObjYTmp, RayObjXTmp, RayObjZTmp, Ye, Xe, Nbeam, ipW)
                    End If

                    ' Only rays with no trace error are stored. Columns 3–4 hold the Y and X
                    ' offsets from the chief ray at surface Msurf, column 5 the OPD, and columns
                    ' 6–8 DataMemory entries 10–12.
                    If IERRAY(1) = 0 Then

                        Ipup = Ipup + 1

                        SpdMemory(Ipup, 0) = 0.0#
                        SpdMemory(Ipup, 1) = Ye
                        SpdMemory(Ipup, 2) = Xe
                        SpdMemory(Ipup, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
                        SpdMemory(Ipup, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
                        SpdMemory(Ipup, 5) = OPDval
                        SpdMemory(Ipup, 6) = DataMemory(Msurf, 10)
                        SpdMemory(Ipup, 7) = DataMemory(Msurf, 11)
                        SpdMemory(Ipup, 8) = DataMemory(Msurf, 12)
                    Else
                    End If
2016:
                    ' DyMax/DxMax keep the largest absolute offsets seen for this wavelength.
                    If Math.Abs(SpdMemory(Ipup, 3)) > DyMax(Ip) Then DyMax(Ip) = Math.Abs(SpdMemory(Ipup, 3))
                    If Math.Abs(SpdMemory(Ipup, 4)) > DxMax(Ip) Then DxMax(Ip) = Math.Abs(SpdMemory(Ipup, 4))
                Next ipP

            Next Ic

            ' Nspdi counts sampled in-circle points, and Nspdii counts rays that traced through.
            Nspdi(Ip) = Ixp
            Nspdii(Ip) = Ipup
            ' With no transmitted ray the wavelength cannot be averaged, so the routine reports
            ' it, restores the cursor, closes file 9 and returns.
            If Ipup <= 0 Then
                If Language = "ENG" Then
                    MsgBox("No rays transmitted through whole system (Wav#" + Ip.ToString + ") ", , AppName)
                Else
                    MsgBox("透過光線がありません(波長" + Ip.ToString + ") ", , AppName)
                End If
                NoTransFlag = 1
                Cursor.Current = Cursors.Default : FileClose(9) : Exit Sub
            End If

            Frequency = 0.0#
            If RealNAFlag = 1 Then
                cutoff = 2.0 * RealNA / (WaveLen(Ip) * 0.001)
            Else
                cutoff = 2.0 * ImgNA / (WaveLen(Ip) * 0.001)
            End If
            UPLIM3 = cutoff * ChiefMemory(12) ^ 3
            UPLIM2 = cutoff * ChiefMemory(12)

            ' Frequency accumulates, so step n is n·MTFfrqInterval.
            For iFrq = 1 To MTFstepNbr
                Frequency = Frequency + MTFfrqInterval
                MtfFrequency(iFrq) = Frequency

                RSw = 0.0#
                RS = 0.0#
                RMC = 0.0#
                RMS = 0.0#
                RM = 0.0#

                If Nspdii(Ip) <= 0 Then
                    If Language = "ENG" Then
                        StrBufErr = "No rays transmitted through whole system (Wav#" + Ip.ToString + ")"
                    Else
                        StrBufErr = "全系透過光線がありません（波長" + Ip.ToString + ")"
                    End If
                    MsgBox(StrBufErr, , AppName)
                Else
                    ' Sagittal terms use X offsets and meridional terms use Y offsets. The factor
                    ' 2 in each sum cancels in the division by 2·Nspdii, leaving plain means.
                    For Jp = 1 To Nspdii(Ip)
                        RSw = Math.Cos(2 * C3 * Frequency * SpdMemory(Jp, 4))
                        RS = RS + 2 * RSw
                        'MTF/SIN ver.
                        RMC = RMC + 2 * Math.Cos(2 * C3 * Frequency * SpdMemory(Jp, 3))
                        RMS = RMS + 2 * Math.Sin(2 * C3 * Frequency * SpdMemory(Jp, 3))
                    Next Jp

                    RS = RS / (Nspdii(Ip) * 2.0#)
                    RMC = RMC / (Nspdii(Ip) * 2.0#)
                    RMS = RMS / (Nspdii(Ip) * 2.0#)
                End If
                AdjustMTF(Ip, Frequency, RS, MtfAdj, 0, "G")
                RS = MtfAdj
                MtfRS(Ip, iFrq) = RS
                ' RMC and RMS are stored with the meridional adjustment, as RS is with the
                ' sagittal one, since the polychromatic meridional curve is built from them.
                AdjustMTF(Ip, Frequency, RMC, MtfAdj, 1, "G")
                MtfRMC(Ip, iFrq) = MtfAdj
                AdjustMTF(Ip, Frequency, RMS, MtfAdj, 1, "G")
                MtfRMS(Ip, iFrq) = MtfAdj
                ' The meridional MTF is the modulus of the mean phasor. For example, two rays with
                ' Y offsets 0 and 0.01 mm at 50 cycles/mm have phases 0 and π, so cos terms 1 and
                ' -1 give RMC=0, RMS=0 and RM=0.
                RM = Math.Sqrt(RMC * RMC + RMS * RMS)
                AdjustMTF(Ip, Frequency, RM, MtfAdj, 1, "G")
                RM = MtfAdj
                MtfRM(Ip, iFrq) = RM

            Next iFrq
        Next Ip

        ' TotalWgt normalises the wavelength weights so that the polychromatic sums below are
        ' weighted means.
        TotalWgt = 0.0#
        For Ip = iwStart To iwEnd
            TotalWgt = TotalWgt + WaveWgt(Ip)
        Next

        ' At zero frequency, both curves are defined as 1.
        MtfFrequency(0) = 0.0#
        MTFG(1, 0) = 1.0#
        MTFG(2, 0) = 1.0#
        MMTFG(iMTFfield, 1, 0) = MTFG(1, 0)
        MMTFG(iMTFfield, 2, 0) = MTFG(2, 0)
        Dim SumMRMC, SumMRMS, SumRM, SumRS, SumRSw, WgtRxy As Double
        For iFrq = 1 To MTFstepNbr
            MTFG(1, iFrq) = 0.0#
            MTFG(2, iFrq) = 0.0#
            SumMRMC = 0.0#
            SumMRMS = 0.0#
            SumRS = 0.0#
            SumRM = 0.0#
            SumRSw = 0.0#
            For Ip = iwStart To iwEnd
                WgtRxy = WaveWgt(Ip) / TotalWgt
                MTFG(1, iFrq) = MTFG(1, iFrq) + MtfRM(Ip, iFrq) * WgtRxy
                MTFG(2, iFrq) = MTFG(2, iFrq) + MtfRS(Ip, iFrq) * WgtRxy

                'MTF/SIN ver.
                SumMRMC = SumMRMC + MtfRMC(Ip, iFrq) * WgtRxy
                SumMRMS = SumMRMS + MtfRMS(Ip, iFrq) * WgtRxy
                SumRS = SumRS + MtfRS(Ip, iFrq) * WgtRxy
            Next
            SumRSw = SumRS
            ' The polychromatic meridional value is the modulus of the weighted cos and sin sums,
            ' so phase differences between wavelengths lower it. It replaces the running sums
            ' built just above.
            SumRM = Math.Sqrt(SumMRMC * SumMRMC + SumMRMS * SumMRMS)
            MTFG(1, iFrq) = SumRM
            MTFG(2, iFrq) = SumRSw
            ' On axis with no TAD data, the meridional curve is set equal to the sagittal one.
            If TADexist = 0 And RayObjYV = 0 Then
                MTFG(1, iFrq) = MTFG(2, iFrq)
            Else
            End If
            MMTFG(iMTFfield, 1, iFrq) = MTFG(1, iFrq)
            MMTFG(iMTFfield, 2, iFrq) = MTFG(2, iFrq)
        Next iFrq

        Cursor.Current = Cursors.Default
        ' RayInterFace is set to 4 on completion, after being held at 0 during the traces.
        RayInterFace = 4

        NpupilDev = SrTmp '2010 6/20
    End Sub


End Class
