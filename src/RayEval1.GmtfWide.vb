' Computes a geometric MTF for one object point. For each wavelength it traces a grid of rays
' through half of the pupil and records each ray's image position relative to ChiefMemory. At each
' frequency it then averages the cosine (and, for the meridional direction, the sine) of 2π times
' frequency times that displacement. The per-wavelength curves are combined with WaveWgt weights
' into MTFG and copied into MMTFG at index iMTFfield. NpupilDev is swapped for NpupilSPD while the
' routine runs, and it is restored, with RayInterFace set to 4, on both the normal and the
' no-transmission exit.
Option Strict Off
Option Explicit On
Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Only a user-initiated close gives control back: MIVIRO is re-enabled, LensDrawG is
    ''' re-enabled only if LensDrawnFlag is 1, and focus returns to the lens grid cell at column
    ''' LDcol, row LDrow.
    ''' </summary>
    Private Sub RayEval1_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If eventArgs.CloseReason = CloseReason.UserClosing Then
            MIVIRO.Enabled = True
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            MIVIRO.Lens.CurrentCell = MIVIRO.Lens(CInt(LDcol), CInt(LDrow))
            MIVIRO.Lens.Focus()
        End If
    End Sub

    ''' <summary>
    ''' NoTransFlag is passed ByRef so the caller can read it back; it ends as 1 only when some
    ''' wavelength transmits no rays, otherwise 0.
    ''' </summary>
    Private Sub GMTFwide(ByRef NoTransFlag As Short)
        NoTransFlag = 0
        Dim TransNbr As Integer, TransNbrM As Short
        Dim iWav As Short, iRay As Short, Pi As Double
        Dim WaveCutFrq As Double

        Dim ComaX As Double, ComaY As Double

        Dim NAcutFrq As Double, NAcutFrq3 As Double, NAcutFrq1 As Double

        Dim DevPnt As Short, DevPntX As Short, ChiefRayCalFlag As Short, SkewCalFlag As Short
        Dim x1 As Double, Yi As Double

        Dim XcosL As Double, XcosU As Double
        Dim ObjX As Double, ObjY As Double
        Dim ObjZ As Double
        Dim ApRadius As Double

        Dim RayCnt As Short, TransCnt As Short, RayErrFlag As Short, NE As Short

        Dim DevIncrement As Double

        Dim YcosL As Double, YcosU As Double
        Dim YcosStep As Double, XcosStep As Double

        Dim ComaXi As Double, ComaYi As Double
        Dim Yvalue As Double, Xvalue As Double
        Dim DistZo As Double, PupilR As Double

        Dim MTFlevelV As Double

        Dim AdjMTF As Double

        Dim TtlWeight As Double
        Dim AvRMC As Double, AvRMS As Double, AvRS As Double, AvRM As Double, AvRSw As Double

        Dim iTauS As Short, iNTauS As Short

        Dim txMsg As String

        Pi = 3.14159265358979

        'counter setting
        TransNbr = NpupilDev
        ' TransNbr keeps the caller's NpupilDev so it can be put back at both exits.
        NpupilDev = NpupilSPD
        ' TransNbrM is the number of x columns per row; CShort rounds, so 21 divisions give 10.
        TransNbrM = CShort(NpupilDev / 2)

        'SPD trace
        RayInterFace = 0
        If Language = "ENG" Then
            RoutG.Text = "Geometric-MTF"
        Else
            RoutG.Text = "幾何光学的MTF"
        End If


        'mouse cursor →　wait cursor
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ' Object coordinates are scaled by SCY0 before tracing.
        ObjY = RayObjYV * SCY0
        ObjX = RayObjXV * SCY0
        ObjZ = RayObjZV * SCY0

        ' With ray aiming and a Th(0) magnitude of at least 1e8, the object point becomes
        ' TempObjHtRate on Y, with X and Z zero.
        If RayAiming = 1 And Math.Abs(Th(0)) >= 100000000.0# Then
            ObjY = TempObjHtRate * SCY0
            ObjX = 0 * SCY0
            ObjZ = 0 * SCY0
        End If

        'common parameter
        Nstop = ASTOP
        ChiefRayCalFlag = SPDwaveNbr

        iTauS = 0
        SkewCalFlag = 1
        RayErrFlag = 0

        If RayAiming = 1 Then
            ApRadius = Clap(ASTOP)
            ' The NpupilDev steps span the full diameter; for example, ApRadius 5 and NpupilDev 20
            ' give DevIncrement 0.5.
            DevIncrement = ApRadius / (0.5 * NpupilDev)
        Else
            If ASTOP = 0 Then
                ApRadius = SAY1 * EntPupilScale
                DevIncrement = ApRadius / (0.5 * NpupilDev)
            Else
                ApRadius = SAY0 * EntPupilScale
                DevIncrement = ApRadius / (0.5 * NpupilDev)
            End If
        End If

        If RayAiming = 1 Then
            'No data for DevIncrement, PupilY, PupilX
        ElseIf AplanaticAiming = 1 And ObjNA > 0.1 Then

            YcosL = YcosLo
            YcosU = YcosUp
            XcosL = XcosLo
            XcosU = XcosUp


            YcosStep = (YcosU - YcosL) / (NpupilDev)
            XcosStep = (XcosU - XcosL) / (NpupilDev)
        End If

        'monochrome
        If SPDwaveNbr = 0 Then
            iwStart = 1
            iwEnd = Nwave
        Else
            iwStart = 1
            iwEnd = 1
        End If

        'determine Cut-Off Frequency for each surface
        '(beam-diameter by the Aperture-Stop)/beam-diameter by the ImgPlaneDiameter
        If RealNAFlag = 1 Then
            ' RealNA is used instead of ImgNA when RealNAFlag is 1, both here and for the
            ' per-wavelength NAcutFrq.
            MTFlevelV = RealNA
        Else
            MTFlevelV = ImgNA
        End If

        iWaveCutOff = 1
        ' SPDwaveNbr 0 means all Nwave wavelengths are traced; otherwise only index 1 is.
        If SPDwaveNbr = 0 Then
            iwStart = 1
            iwEnd = Nwave
            CutOffFrq = 0
            For iWav = 1 To Nwave
                ' Cutoff is 2·NA divided by WaveLen scaled by 0.001; NA 0.25 and WaveLen 0.5 give
                ' 1000. Because the NA is the same for every wavelength, the largest value, and so
                ' iWaveCutOff, belongs to the shortest WaveLen.
                WaveCutFrq = 2 * MTFlevelV / (WaveLen(iWav) * 0.001)
                If WaveCutFrq > CutOffFrq Then
                    iWaveCutOff = iWav
                    CutOffFrq = WaveCutFrq
                End If
            Next iWav
        Else
            iwStart = 1
            iwEnd = 1
            iWaveCutOff = 1
            CutOffFrq = 2 * MTFlevelV / (WaveLen(iWaveCutOff) * 0.001)
        End If

        ChiefRayCalFlag = 1
        ' The chief ray is traced once, before the wavelength loop; ChiefMemory(1) and
        ' ChiefMemory(2) are later subtracted from every ray's image position.
        ChiefTrace(ObjY, ObjX, ObjZ, ChiefRayCalFlag, 0.0#, 0.0#, RayErrFlag)

        For iWav = iwStart To iwEnd
            DyMax(iWav) = 0
            DxMax(iWav) = 0

            'for each wave
            iTauS = 1
            iNTauS = 0
            TSKEW(iWav, iTauS, ObjY, ObjX, ObjZ, 0.0#, 0.0#, SkewCalFlag, RayErrFlag)

            If IERRAY(1) = 0 Then
                x1 = Ray(Msurf, 1)
                Yi = Ray(Msurf, 2)
            Else
            End If

            RayCnt = 0
            TransCnt = 0

            'calculation of ComaY
            If RayAiming = 1 Then
                ' Starting half a step below -ApRadius makes the first increment land on a cell
                ' centre; with ApRadius 5 and step 0.5, rows run from -4.75 to 4.75.
                ComaYi = -ApRadius - DevIncrement * 0.5
            Else

                If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                    ComaYi = -ApRadius - DevIncrement * 0.5
                Else
                    ' Direction cosines are projected to a point at distance Th(0)+EntPupil. The
                    ' sign of DistZo follows that distance, so the ratio distance/DistZo is never
                    ' negative and the offset keeps the sign of the cosine.
                    Yvalue = YcosL - YcosStep * 0.5
                    Xvalue = -XcosStep * 0.5

                    DistZo = Math.Sqrt(1.0# - (Yvalue ^ 2 + Xvalue ^ 2))
                    If Th(0) + EntPupil < 0 Then DistZo = -DistZo
                    ComaYi = (Th(0) + EntPupil) * Yvalue / DistZo + ObjY
                    ComaXi = (Th(0) + EntPupil) * Xvalue / DistZo + ObjX
                End If
            End If

            ' Rows step in y across the whole pupil; the inner loop steps x from just above zero,
            ' so only the x > 0 half is sampled.
            For DevPnt = 1 To NpupilDev

                If RayAiming = 1 Then 'for finiteTrace
                    ComaYi = ComaYi + DevIncrement
                    ' ComaXi is reset on each row so that the first inner increment gives x =
                    ' 0.5·DevIncrement; with DevIncrement 0.5 that is 0.25, 0.75, … up to 4.75.
                    ComaXi = -DevIncrement * 0.5
                ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                    ComaYi = ComaYi + DevIncrement
                    ComaXi = -DevIncrement * 0.5
                Else
                    Yvalue = Yvalue + YcosStep
                    Xvalue = -XcosStep * 0.5

                    DistZo = Math.Sqrt(1.0# - (Yvalue ^ 2 + Xvalue ^ 2))
                    If Th(0) + EntPupil < 0 Then DistZo = -DistZo
                    ComaYi = (Th(0) + EntPupil) * Yvalue / DistZo + ObjY
                    ComaXi = (Th(0) + EntPupil) * Xvalue / DistZo + ObjX
                End If

                'From Here is ComaX
                'calculation of ComaX 92.2.21
                For DevPntX = 1 To TransNbrM
                    If RayAiming = 1 Then
                        ComaXi = ComaXi + DevIncrement
                    ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                        ComaXi = ComaXi + DevIncrement
                    Else

                        Xvalue = Xvalue + XcosStep
                        ' A row ends early once the x cosine passes XcosU or the squared z cosine
                        ' would fall below zero.
                        If Xvalue > XcosU Then Exit For
                        DistZo = 1.0# - (Yvalue ^ 2 + Xvalue ^ 2)
                        If DistZo < 0 Then Exit For
                        DistZo = Math.Sqrt(DistZo)
                        If Th(0) + EntPupil < 0 Then DistZo = -DistZo
                        ComaYi = (Th(0) + EntPupil) * Yvalue / DistZo + ObjY
                        ComaXi = (Th(0) + EntPupil) * Xvalue / DistZo + ObjX

                    End If

                    PupilR = Math.Sqrt(ComaXi * ComaXi + ComaYi * ComaYi)

                    ' Only points within ApRadius of the origin are traced; in the aplanatic case
                    ' ComaYi and ComaXi already include ObjY and ObjX.
                    If PupilR <= ApRadius Then

                        ' RayCnt counts grid points inside the aperture; TransCnt counts only
                        ' those whose trace finishes with IERRAY(1) = 0.
                        RayCnt = RayCnt + 1

                        If RayAiming = 1 Then
                            NE = 0
                            ComaY = ComaYi
                            ComaX = ComaXi

                            ' RayStop turns the stop coordinates into a launch point, namely the
                            ' offset of PlaneYe/PlaneXe from PlaneYeCt/PlaneXeCt. SpdWV1 keeps
                            ' that launch point, the stop coordinates and both IERRAY codes for
                            ' each ray index.
                            If RayAimingEasy = 0 Or RayAimingEasy = 1 Then

                                'calculate final-surface "XY" of each ai.
                                'by ComaX and ComaY to find the assosiated york H'

                                RayStop(iWav, ObjY, ObjX, ObjZ, ComaY, ComaX, NE, RayErrFlag)

                                ComaYi = PlaneYe - PlaneYeCt
                                ComaXi = PlaneXe - PlaneXeCt
                            Else
                                Call RayStopEP(ComaY, ComaX, ComaYi, ComaXi, NE)
                            End If

                            SpdWV1(RayCnt, 1) = ComaYi
                            SpdWV1(RayCnt, 2) = ComaXi
                            SpdWV1(RayCnt, 3) = ComaY
                            SpdWV1(RayCnt, 4) = ComaX
                            SpdWV1(RayCnt, 5) = IERRAY(1)
                            SpdWV1(RayCnt, 6) = IERRAY(2)

                        End If

                        iTauS = 1
                        iNTauS = 0

                        OPDcalFlag = 0
                        RayInterFace = 0

                        If RayAiming = 1 Then
                            ' The ray is traced only if NE stays 0. ComaYi and ComaXi are then set
                            ' back to the stop coordinates, so SpdMemory records stop positions,
                            ' not launch points.
                            If NE = 0 Then
                                TSKEW(iWav, iTauS, ObjY, ObjX, ObjZ, ComaYi, ComaXi, SkewCalFlag, RayErrFlag)
                            End If
                            ComaYi = ComaY
                            ComaXi = ComaX
                        Else

                            If RayAiming = 1 And iWav <> 1 Then

                                If SpdWV1(RayCnt, 5) = 13 And SpdWV1(RayCnt, 6) = 1 Then
                                    IERRAY(1) = CShort(SpdWV1(RayCnt, 5))
                                    IERRAY(2) = CShort(SpdWV1(RayCnt, 6))
                                Else

                                    ComaYi = SpdWV1(RayCnt, 1)
                                    ComaXi = SpdWV1(RayCnt, 2)
                                    'diference of referenece point used

                                    TSKEW(iWav, iTauS, ObjY, ObjX, ObjZ, ComaYi, ComaXi, SkewCalFlag, RayErrFlag)

                                    ComaYi = SpdWV1(RayCnt, 3)
                                    ComaXi = SpdWV1(RayCnt, 4)
                                End If

                            Else

                                ' Without ray aiming, the grid coordinates themselves are the
                                ' launch point.
                                TSKEW(iWav, iTauS, ObjY, ObjX, ObjZ, ComaYi, ComaXi, SkewCalFlag, RayErrFlag)

                            End If

                        End If

                        ' Layout of each SpdMemory row: 1 and 2 hold pupil coordinates; 3 and 4
                        ' hold the image y and x minus the chief ray (used as meridional and
                        ' sagittal displacement below); 5 holds OPDval; 6 to 8 hold
                        ' DataMemory(Msurf, 10..12).
                        If IERRAY(1) = 0 Then
                            TransCnt = TransCnt + 1

                            SpdMemory(TransCnt, 0) = 0
                            SpdMemory(TransCnt, 1) = ComaYi
                            SpdMemory(TransCnt, 2) = ComaXi
                            SpdMemory(TransCnt, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
                            SpdMemory(TransCnt, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
                            SpdMemory(TransCnt, 5) = OPDval
                            SpdMemory(TransCnt, 6) = DataMemory(Msurf, 10)
                            SpdMemory(TransCnt, 7) = DataMemory(Msurf, 11)
                            SpdMemory(TransCnt, 8) = DataMemory(Msurf, 12)

                        Else
                        End If
                    End If

                    ' The TransCnt > 0 guard stops row 0 from being read before any ray has
                    ' transmitted.
                    If TransCnt > 0 AndAlso Math.Abs(SpdMemory(TransCnt, 3)) > DyMax(iWav) Then
                        DyMax(iWav) = Math.Abs(SpdMemory(TransCnt, 3))
                    End If
                    If TransCnt > 0 AndAlso Math.Abs(SpdMemory(TransCnt, 4)) > DxMax(iWav) Then
                        DxMax(iWav) = Math.Abs(SpdMemory(TransCnt, 4))
                    End If
                Next DevPntX
            Next DevPnt

            'multi-color-casee in GMTF.BAS 96.5.8

            Nspdi(iWav) = RayCnt
            Nspdii(iWav) = TransCnt

            ' A wavelength with no transmitted rays aborts the whole routine: file 9 is closed,
            ' state is restored and no averaged MTF is built, although curves already stored for
            ' earlier wavelengths stay.
            If TransCnt <= 0 Then

                If Language = "ENG" Then
                    MsgBox("No rays transmitted through whole system (Wav#" & iWav & ") ", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("透過光線がありません(波長" & iWav & ") ", MsgBoxStyle.OkOnly, AppName)
                End If
                NoTransFlag = 1
                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

                FileClose(9)

                RayInterFace = 4
                NpupilDev = TransNbr
                Exit Sub
            End If

            Frequency = 0
            If RealNAFlag = 1 Then
                NAcutFrq = 2 * RealNA / (WaveLen(iWav) * 0.001)
            Else
                NAcutFrq = 2 * ImgNA / (WaveLen(iWav) * 0.001)
            End If

            NAcutFrq3 = NAcutFrq * ChiefMemory(12) ^ 3
            NAcutFrq1 = NAcutFrq * ChiefMemory(12)

            ' Frequencies are multiples of MTFfrqInterval; an interval of 10 with 5 steps gives 10
            ' to 50. Index 0 is filled separately with frequency 0.
            For iFrq = 1 To MTFstepNbr
                Frequency = Frequency + MTFfrqInterval
                MtfFrequency(iFrq) = Frequency

                RSw = 0
                RS = 0
                RMC = 0
                RMS = 0
                RM = 0


                If Nspdii(iWav) <= 0 Then
                    If Language = "ENG" Then
                        txMsg = "No rays transmitted through whole system (Wav#" & iWav & ")"
                    Else
                        txMsg = "全系透過光線がありません（波長" & iWav & ")"
                    End If
                    MsgBox(txMsg, MsgBoxStyle.OkOnly, AppName)
                Else

                    For iRay = 1 To Nspdii(iWav)

                        ' Each sum adds 2× a term and is later divided by 2N, so the result is a
                        ' plain mean. For example, dx values of 0 and 0.0025 at frequency 100 give
                        ' cos 0 = 1 and cos(π/2) = 0, so RS = 0.5. Only cosine is summed for the
                        ' sagittal direction, but both cosine and sine for the meridional one.
                        RSw = Math.Cos((2 * Pi * Frequency * SpdMemory(iRay, 4)))
                        RS = RS + 2 * RSw

                        RMC = RMC + 2 * Math.Cos(2 * Pi * Frequency * SpdMemory(iRay, 3))
                        RMS = RMS + 2 * Math.Sin(2 * Pi * Frequency * SpdMemory(iRay, 3))
                    Next

                    RS = RS / (Nspdii(iWav) * 2.0#)
                    RMC = RMC / (Nspdii(iWav) * 2.0#)
                    RMS = RMS / (Nspdii(iWav) * 2.0#)
                End If

                ' AdjustMTF returns its result through AdjMTF; mode 0 is passed for the sagittal
                ' value and 1 for the meridional ones.
                AdjustMTF(iWav, Frequency, RS, AdjMTF, 0, "G")
                RS = AdjMTF
                MtfRS(iWav, iFrq) = RS
                ' RMC and RMS are stored with the meridional adjustment, as RS is with the sagittal
                ' one, since the averaged meridional curve is built from them.
                AdjustMTF(iWav, Frequency, RMC, AdjMTF, 1, "G")
                MtfRMC(iWav, iFrq) = AdjMTF
                AdjustMTF(iWav, Frequency, RMS, AdjMTF, 1, "G")
                MtfRMS(iWav, iFrq) = AdjMTF

                ' RM is the modulus built from the unadjusted RMC and RMS, and is then adjusted
                ' itself.
                RM = Math.Sqrt(RMC * RMC + RMS * RMS)
                AdjustMTF(iWav, Frequency, RM, AdjMTF, 1, "G")
                RM = AdjMTF
                MtfRM(iWav, iFrq) = RM
            Next iFrq
        Next iWav


        'do the program of Average-MTF here
        TotalWgt = 0
        ' Dividing each weight by TotalWgt makes the weights of the traced wavelengths sum to 1.
        For iWav = iwStart To iwEnd
            TotalWgt += WaveWgt(iWav)
        Next iWav

        MtfFrequency(0) = 0#

        ' At zero frequency both directions are fixed at 1 for this field.
        MTFG(1, 0) = 1
        MTFG(2, 0) = 1
        MMTFG(iMTFfield, 1, 0) = MTFG(1, 0)
        MMTFG(iMTFfield, 2, 0) = MTFG(2, 0)


        For iFrq = 1 To MTFstepNbr
            MTFG(1, iFrq) = 0
            MTFG(2, iFrq) = 0

            AvRMC = 0
            AvRMS = 0
            AvRS = 0
            AvRM = 0
            AvRSw = 0
            For iWav = iwStart To iwEnd
                'weight total value
                'will be different by the 1.0# and the weight of each wave
                TtlWeight = WaveWgt(iWav) / TotalWgt

                '242A, 138Aのオリジナルコードではtotalwgtで割っている
                MTFG(1, iFrq) = MTFG(1, iFrq) + MtfRM(iWav, iFrq) * TtlWeight
                MTFG(2, iFrq) = MTFG(2, iFrq) + MtfRS(iWav, iFrq) * TtlWeight

                AvRMC = AvRMC + MtfRMC(iWav, iFrq) * TtlWeight
                AvRMS = AvRMS + MtfRMS(iWav, iFrq) * TtlWeight
                AvRS = AvRS + MtfRS(iWav, iFrq) * TtlWeight
            Next iWav
            AvRSw = AvRS
            ' The meridional average is the modulus of the weighted-mean cosine and sine, not the
            ' mean of the per-wavelength moduli. With equal weights, (0.6, 0.3) and (0.6, −0.3)
            ' give 0.6, whereas averaging the moduli would give about 0.67.
            AvRM = Math.Sqrt(AvRMC * AvRMC + AvRMS * AvRMS)
            MTFG(1, iFrq) = AvRM
            MTFG(2, iFrq) = AvRSw

            ' With TADexist 0 and RayObjYV 0, the meridional curve is replaced by the sagittal
            ' one.
            If TADexist = 0 And RayObjYV = 0 Then MTFG(1, iFrq) = MTFG(2, iFrq)

            MMTFG(iMTFfield, 1, iFrq) = MTFG(1, iFrq)
            MMTFG(iMTFfield, 2, iFrq) = MTFG(2, iFrq)
        Next iFrq

        'mouse cursor. wait cursor --> deffault cursor
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

        ' These are the same restorations as on the no-transmission exit, so callers always see
        ' the original NpupilDev.
        RayInterFace = 4
        NpupilDev = TransNbr
    End Sub
End Class
