' Computes a geometric MTF for the current object point and handles editing of the
' object-coordinate and wavelength text boxes. GMTFAplanatic traces a chief ray and then a grid
' over half the entrance pupil. It stores each surviving ray's transverse deviation from the chief
' ray in SpdMemory. It then averages cosines and sines of those deviations at each frequency step,
' weights the per-wavelength results into MTFG, and copies them into MMTFG for field iMTFfield. It
' temporarily replaces NpupilDev with NpupilSPD and restores it on both exits. The handlers save
' old text in Tag on Enter, move focus on arrow keys, pass typed characters to InpFloat, and on
' the Enter key or Leave reparse the text with Val into a fixed 16-character form.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Leaves NoTransFlag at 0 and fills MtfRS, MtfRM, MtfRMC and MtfRMS for each wavelength, then
    ''' the weighted MTFG curves. It sets the flag to 1 and returns early when a wavelength has no
    ''' ray reaching the image.
    ''' </summary>
    Private Sub GMTFAplanatic(ByRef NoTransFlag As Short)
        'NoTransFlag = 1 IF NOT ENOUGH RAYS PASSES THROUGH SYSTEM,   NO MEANING MTF DATA
        NoTransFlag = 0
        Dim xpd, r, NAO, DeltaTh As Double
        Dim Jpupil, Lpupil, n, ZRd As Short

        n = 0
        Dim ZPI As Double = 3.14159265358979
        Dim SaveNpupilDev As Integer
        SaveNpupilDev = NpupilDev
        NpupilDev = NpupilSPD


        ' The sagittal loop runs only ZRd columns, covering the half of the pupil with positive
        ' Zco; NpupilDev 20 gives ZRd 10.
        ZRd = NpupilDev / 2
        RayInterFace = 0
        If Language = "ENG" Then
            RoutG.Text = "Geometric MTF"
        Else
            RoutG.Text = "幾何光学的MTF"
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' These object offsets, scaled by SCY0, are also added to the aimed pupil coordinates in
        ' the aplanatic branch.
        Dim CenterYo As Double = RayObjYV * SCY0
        Dim CenterXo As Double = RayObjXV * SCY0
        Dim CenterZo As Double = RayObjZV * SCY0
        Nstop = ASTOP
        '----DETERMINE Zero Deviation Ray
        Dim ii As Short
        Dim iChief As Short
        Dim RayCounter As Integer
        Dim iw, j, ipp As Short
        ii = 0
        Dim ISKY As Short
        iChief = 1
        ISKY = 0


        Dim PupilMapRad As Double
        Dim rmrdo As Double
        ' rmrdo is the pupil radius, taken from SAY1 when ASTOP is 0 and from SAY0 otherwise,
        ' times EntPupilScale. PupilMapRad is the grid pitch, set so that NpupilDev cells span the
        ' diameter: rmrdo 10 and NpupilDev 20 give a pitch of 1.
        If ASTOP = 0 Then
            rmrdo = SAY1 * EntPupilScale
            PupilMapRad = rmrdo / (0.5 * NpupilDev)
        Else
            rmrdo = SAY0 * EntPupilScale
            PupilMapRad = rmrdo / (0.5 * NpupilDev)
        End If
        '   INPUT RAY DATA BETWEEN SPECIFIC PUPIL
        'image space aplanatic ray aiming
        Dim Ycoa, Ycob, Ycoi As Double
        Dim Xcoa, Xcob, Xcoi As Double
        Dim Yco, Zco As Double
        ' Aplanatic aiming applies only when AplanaticAiming is 1 and ObjNA exceeds 0.1. The grid
        ' then steps in direction cosines between the Lo and Up limits, with NpupilDev steps
        ' across each range.
        If (AplanaticAiming = 1 And ObjNA > 0.1) Then
            Ycoa = YcosLo
            Ycob = YcosUp
            Xcoa = XcosLo
            Xcob = XcosUp
            Ycoi = (Ycob - Ycoa) / NpupilDev
            Xcoi = (Xcob - Xcoa) / NpupilDev

        End If
        If SPDwaveNbr = 0 Then
            iwStart = 1
            iwEnd = Nwave
        Else
            iwStart = 1
            iwEnd = 1
        End If
        NAO = ImgNA
        Dim Nspi As Short
        Dim NspiSave As Short
        Dim riv, riu, ri As Double
        Dim OBJCV, OBJCU As Double
        iWaveCutOff = 1
        ' CutOffFrq is the largest 2·NA/λ over the wavelengths in use, with the wavelength scaled
        ' by 0.001; iWaveCutOff records which wavelength gave it. For example, NA 0.25 and
        ' wavelength 0.5 give 2·0.25/0.0005 = 1000. The same cutoff is then applied to every
        ' wavelength in the frequency loop.
        If SPDwaveNbr = 0 Then
            iwStart = 1
            iwEnd = Nwave
            CutOffFrq = 0.0#
            For j = 1 To Nwave
                Dim CutOffFrqJ As Double
                CutOffFrqJ = 2 * NAO / (WaveLen(j) * 0.001)
                If CutOffFrqJ > CutOffFrq Then
                    iWaveCutOff = j
                    CutOffFrq = CutOffFrqJ
                End If

            Next
        Else
            iwStart = 1
            iwEnd = 1
            iWaveCutOff = 1
            CutOffFrq = 2 * NAO / (WaveLen(iWaveCutOff) * 0.001)
        End If

        For iw = iwStart To iwEnd

            DyMax(iw) = 0
            DxMax(iw) = 0.0#
            ii = 1

            ' The chief ray is traced first with zero pupil offsets; riv and riu keep its
            ' coordinates at surface Msurf only when IERRAY(1) reports no error.
            TSKEW(iw, ii, CenterYo, CenterXo, CenterZo, 0.0#, 0.0#, iChief, ISKY)
            If IERRAY(1) = 0 Then
                riv = Ray(Msurf, 1)
                riu = Ray(Msurf, 2)


            End If
            Nspi = 0
            NspiSave = 0
            '-DETERMINE ZERO DEVIATION RAY
            If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                Yco = -rmrdo - PupilMapRad * 0.5
            Else
                OBJCV = Ycoa - Ycoi * 0.5
                OBJCU = -Xcoi * 0.5
                r = System.Math.Sqrt(1.0# - (OBJCV ^ 2 + OBJCU ^ 2))
                If Th(0) + EntPupil < 0.0# Then
                    r = -r
                End If
                Yco = (Th(0) + EntPupil) * OBJCV / r + CenterYo
                Zco = (Th(0) + EntPupil) * OBJCU / r + CenterXo
            End If
            For Jpupil = 1 To NpupilDev
                If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                    Yco = Yco + PupilMapRad
                    ' Columns start at minus half a pitch, so the first increment gives plus half
                    ' a pitch; with pitch 1 and ZRd 10, Zco runs from 0.5 to 9.5.
                    Zco = -PupilMapRad * 0.5
                Else
                    OBJCV = OBJCV + Ycoi
                    OBJCU = -Xcoi * 0.5
                    r = System.Math.Sqrt(1.0# - (OBJCV ^ 2 + OBJCU ^ 2))
                    If Th(0) + EntPupil < 0.0# Then
                        r = -r
                    End If
                    Yco = (Th(0) + EntPupil) * OBJCV / r + CenterYo
                    Zco = (Th(0) + EntPupil) * OBJCU / r + CenterXo
                End If
                For Lpupil = 1 To ZRd
                    If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                        Zco = Zco + PupilMapRad
                    Else
                        OBJCU = OBJCU + Xcoi
                        ' The row stops once the sagittal cosine passes its upper limit, or once
                        ' the two cosines would exceed a unit vector and the square root would
                        ' have no real value.
                        If OBJCU > Xcob Then
                            Exit For
                        End If
                        'pythagorian calculation
                        r = 1.0# - (OBJCV ^ 2 + OBJCU ^ 2)
                        If r < 0.0# Then
                            Exit For
                        End If
                        r = System.Math.Sqrt(r)
                        If Th(0) + EntPupil < 0.0# Then
                            r = -r
                        End If
                        Yco = (Th(0) + EntPupil) * OBJCV / r + CenterYo
                        Zco = (Th(0) + EntPupil) * OBJCU / r + CenterXo
                    End If

                    ' Only grid points within radius rmrdo are traced. Nspi counts the rays
                    ' attempted and NspiSave counts those traced without error, so rows stay dense
                    ' with no gaps for failed rays.
                    ri = System.Math.Sqrt(Zco * Zco + Yco * Yco)
                    If ri <= rmrdo Then
                        Nspi += 1
                        ii = 1
                        TSKEW(iw, ii, CenterYo, CenterXo, CenterZo, Yco, Zco, iChief, ISKY)
                        If IERRAY(1) = 0 Then
                            NspiSave += 1
                            ' Row layout: 1-2 hold the pupil coordinates and 3-4 the transverse
                            ' deviations from ChiefMemory at Msurf, which are the phase inputs of
                            ' the MTF sums. 5 holds OPDval and 6-8 hold further DataMemory values
                            ' at Msurf.
                            SpdMemory(NspiSave, 0) = 0
                            SpdMemory(NspiSave, 1) = Yco
                            SpdMemory(NspiSave, 2) = Zco
                            SpdMemory(NspiSave, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
                            SpdMemory(NspiSave, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
                            SpdMemory(NspiSave, 5) = OPDval
                            SpdMemory(NspiSave, 6) = DataMemory(Msurf, 10)
                            SpdMemory(NspiSave, 7) = DataMemory(Msurf, 11)
                            SpdMemory(NspiSave, 8) = DataMemory(Msurf, 12)


                        End If
                    End If


                    ' At each grid step this checks the most recently saved row, so DyMax and
                    ' DxMax end as the largest absolute deviations over all saved rays.
                    If System.Math.Abs(SpdMemory(NspiSave, 3)) > DyMax(iw) Then DyMax(iw) = System.Math.Abs(SpdMemory(NspiSave, 3))
                    If System.Math.Abs(SpdMemory(NspiSave, 4)) > DxMax(iw) Then DxMax(iw) = System.Math.Abs(SpdMemory(NspiSave, 4))

                Next Lpupil


            Next Jpupil

            Nspdi(iw) = Nspi
            Nspdii(iw) = NspiSave
            ' When no ray is saved, the routine restores NpupilDev, the cursor and RayInterFace,
            ' closes file 9 and returns with NoTransFlag 1. Wavelengths after this one are not
            ' computed.
            If NspiSave <= 0 Then
                If Language = "ENG" Then
                    MsgBox("No rays transmitted through whole system (Wavlength#" & CStr(iw) & ") ", MsgBoxStyle.OkOnly, AppName)
                Else

                    MsgBox("透過光線がありません(波長番号 " & CStr(iw) & ") ", MsgBoxStyle.OkOnly, AppName)
                End If
                NoTransFlag = 1
                RayInterFace = 4
                NpupilDev = SaveNpupilDev
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                FileClose(9)
                Exit Sub
            End If
            Dim sumI0, sumI, Coef, fnu, WDOPD As Double
            Dim WSSC, WSSS, wavenumber, ff0, sumWSSC, sumWSSS, SSC, SSS, Itotal As Double
            Dim NN, NM, NMM As Short
            Dim Rho1, CosTheta, SinTheta, aa As Double
            Dim RMS2, RMS1 As Double
            Dim sxp, syp, RefthRMS As Double
            Dim cosT, sint As Double
            Dim cc1, cc2, sp, PI, Lambdametric, RRR As Double
            Dim YY1 As Double
            Dim MtfAdj As Double
            Dim jp As Short
            Frequency = 0
            sp = 2 * ImgNA / (WaveLen(iw) * 0.001)
            ' Step k uses frequency k·MTFfrqInterval for k = 1 to MTFstepNbr, recorded in
            ' MtfFrequency; the accumulators are reset at each step.
            For iFrq = 1 To MTFstepNbr
                Frequency = Frequency + MTFfrqInterval
                MtfFrequency(iFrq) = Frequency
                RSw = 0
                RS = 0
                RSC = 0
                RSS = 0
                RMC = 0
                RMS = 0
                RM = 0
                ' At or above the cutoff, MtfRS, MtfRM, MtfRMC and MtfRMS are set to zero, and
                ' AdjustMTF is not applied.
                If Frequency >= CutOffFrq Then
                    MtfRS(iw, iFrq) = 0
                    MtfRM(iw, iFrq) = 0
                    MtfRMC(iw, iFrq) = 0
                    MtfRMS(iw, iFrq) = 0
                    GoTo EndIFrq
                End If
                If Nspdii(iw) <= 0 Then
                    Dim AnnounceText As String
                    If Language = "ENG" Then
                        AnnounceText = "No rays transmitted through whole system (Wavlength#" & CStr(iw) & ")"
                    Else
                        AnnounceText = "全系透過光線がありません（波長番号 " & CStr(iw) & ")"
                    End If
                    MsgBox(AnnounceText, MsgBoxStyle.OkOnly, AppName)

                Else

                    '--------------------------------------------------Geometrical calculation
                    '       computation of GMTF

                    For ipp = 1 To Nspdii(iw)
                        'Sine condition tangential and sagittal components are calculated
                        RSC = RSC + 2 * System.Math.Cos(2 * ZPI * Frequency * SpdMemory(ipp, 4))

                        RMC = RMC + 2 * System.Math.Cos(2 * ZPI * Frequency * SpdMemory(ipp, 3))
                        RMS = RMS + 2 * System.Math.Sin(2 * ZPI * Frequency * SpdMemory(ipp, 3))
                    Next ipp
                    ' Dividing the sums of 2·cos by 2N gives mean cosines. RSC is the sagittal
                    ' real part, from the column 4 deviations; RMC and RMS are the tangential real
                    ' and imaginary parts, from column 3. For example, deviations 0 and 0.25 at
                    ' frequency 2 give cos 0 and cos π, so the mean is 0.
                    RSC = RSC / (Nspdii(iw) * 2.0#)

                    RMC = RMC / (Nspdii(iw) * 2.0#)
                    RMS = RMS / (Nspdii(iw) * 2.0#)
                End If


                ' The sagittal value uses only the real part, while the tangential RM is the
                ' modulus √(RMC²+RMS²). Both pass through AdjustMTF, mode 0 for sagittal and 1 for
                ' tangential, before storage; RMC and RMS are stored unadjusted.
                RS = RSC

                AdjustMTF(iw, Frequency, RS, MtfAdj, 0, "G")
                RS = MtfAdj
                MtfRS(iw, iFrq) = RS
                MtfRMC(iw, iFrq) = RMC
                MtfRMS(iw, iFrq) = RMS
                RM = Math.Sqrt(RMC * RMC + RMS * RMS)
                AdjustMTF(iw, Frequency, RM, MtfAdj, 1, "G")
                RM = MtfAdj
                MtfRM(iw, iFrq) = RM


EndIFrq:     Next iFrq
        Next iw


        '-------------------------------------------------GEOMETRIC MTF
        '-----------THIS CALCULATION IS CARRIED OUT EVEN WHEN REF-SPHERE IS SELECTED

        TotalWgt = 0
        ' TotalWgt sums WaveWgt only over the computed range, so with a single selected wavelength
        ' the normalised weight is 1.
        For iw = iwStart To iwEnd
            TotalWgt = TotalWgt + WaveWgt(iw)
        Next iw
        '--------data to be plotted for geometry MTF

        MtfFrequency(0) = 0
        ' Zero frequency is fixed at MTF 1 in both directions.
        MTFG(1, 0) = 1
        MTFG(2, 0) = 1
        MMTFG(iMTFfield, 1, 0) = MTFG(1, 0)
        MMTFG(iMTFfield, 2, 0) = MTFG(2, 0)
        Dim sumtemp, sumtempC, sumtempS As Double
        Dim GMTFR As Double
        sumtempC = 0.0#
        sumtemp = 0.0#
        For iFrq = 1 To MTFstepNbr
            MTFG(1, iFrq) = 0
            MTFG(2, iFrq) = 0
            sumtempC = 0
            sumtempS = 0
            sumtemp = 0
            For iw = iwStart To iwEnd
                ' MTFG(1) is tangential and MTFG(2) sagittal, each a weighted mean of the adjusted
                ' per-wavelength values.
                GMTFR = WaveWgt(iw) / TotalWgt
                MTFG(1, iFrq) = MTFG(1, iFrq) + MtfRM(iw, iFrq) * GMTFR
                MTFG(2, iFrq) = MTFG(2, iFrq) + MtfRS(iw, iFrq) * GMTFR
                sumtempC = sumtempC + MtfRMC(iw, iFrq) * GMTFR
                sumtempS = sumtempS + MtfRMS(iw, iFrq) * GMTFR
                sumtemp = sumtemp + MtfRS(iw, iFrq) * GMTFR
            Next iw
            ' With more than one wavelength, the tangential curve becomes the modulus of the
            ' weighted cosine and sine sums, so phases combine before the modulus is taken. This
            ' value uses the unadjusted RMC and RMS. Two equal weights with (C,S) = (0.5,0.5) and
            ' (0.5,-0.5) give 0.5, not the 0.707 mean of the two moduli. The sagittal value is
            ' unchanged, since sumtemp equals MTFG(2).
            If iwEnd > 1 Then
                Dim RefthRMS As Double = sumtemp
                Dim GMTFpp As Double = Math.Sqrt(sumtempC * sumtempC + sumtempS * sumtempS)
                MTFG(1, iFrq) = GMTFpp
                MTFG(2, iFrq) = RefthRMS
            End If
            ' With TADexist 0 and object height RayObjYV 0, the tangential curve is set equal to
            ' the sagittal one.
            If TADexist = 0 And RayObjYV = 0.0# Then
                MTFG(1, iFrq) = MTFG(2, iFrq)
            End If
            MMTFG(iMTFfield, 1, iFrq) = MTFG(1, iFrq)
            MMTFG(iMTFfield, 2, iFrq) = MTFG(2, iFrq)
        Next iFrq
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default


        '----------For ray retrievel
        RayInterFace = 4
        ' Restores the NpupilDev value that was replaced by NpupilSPD at the start.
        NpupilDev = SaveNpupilDev
    End Sub

    Private Sub RayObjX_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayObjX.Click
        ' Selecting all the text on click makes typing replace the whole value.
        RayObjX.SelectAll()
        Exit Sub
    End Sub

    Private Sub RayObjX_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayObjX.Enter
        ' Tag keeps the text as it was on entry.
        RayObjX.Tag = RayObjX.Text
        RayObjX.SelectAll()
        Exit Sub
    End Sub
    Private Sub RayObjX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayObjX.KeyDown


        Dim KeyCode As Short = e.KeyCode
        ' Integer division by &H10000 shifts the modifier bits of KeyData down, giving the bits 1,
        ' 2 and 4 for Shift, Control and Alt.
        Dim Shift As Short = e.KeyData \ &H10000

        ' Left and Right move between coordinate boxes only when EvalInterFace is 7; Down always
        ' goes to Parm1Box; any other key is marked handled.
        If KeyCode = System.Windows.Forms.Keys.Left Then
            If EvalInterFace = 7 Then RayObjY.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            If EvalInterFace = 7 Then RayObjZ.Focus()

        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            Parm1Box.Focus()
        Else
            e.Handled = True
        End If

    End Sub

    Private Sub RayObjX_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayObjX.Leave
        TempText = ""
        ' Val reads only the leading numeric part, so empty or non-numeric text becomes 0.
        RayObjXV = Val(RayObjX.Text)
        ' Zero prints in fixed form; magnitudes at or above 1e5 or below 1e-5 use exponent form;
        ' all others get six decimals.
        If Math.Abs(RayObjXV) = 0.0# Then
            RayObjX.Text = VB6.Format(RayObjXV, "0.000000")
        ElseIf Math.Abs(RayObjXV) >= 100000.0# Or Math.Abs(RayObjXV) < 0.00001 Then
            RayObjX.Text = VB6.Format(RayObjXV, "0.000000E+00")
        Else
            RayObjX.Text = VB6.Format(RayObjXV, "#####0.000000")
        End If
        ' The sixteen @ placeholders right-align the text in a 16-character field, so "1.500000"
        ' gets eight leading spaces.
        RayObjX.Text = VB6.Format(RayObjX.Text, "@@@@@@@@@@@@@@@@")

    End Sub

    Private Sub RayObjY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayObjY.Click
        RayObjY.SelectAll()
    End Sub

    Private Sub RayObjY_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayObjY.Enter
        RayObjY.Tag = RayObjY.Text
        RayObjY.SelectAll()
    End Sub

    Private Sub RayObjY_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayObjY.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Left has no action in this box.
        If KeyCode = System.Windows.Forms.Keys.Left Then

        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            If EvalInterFace = 7 Then RayObjX.Focus()

        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            Parm1Box.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub RayObjY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayObjY.KeyPress
        ' The Enter key reformats the text; any other character goes to InpFloat. Both branches
        ' set KeyAscii to 0, so the raw character is never inserted and the text is reselected
        ' afterwards.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim RayObjYW As Double
        Select Case VB.Chr(KeyAscii)
            Case vbCr
                TempText = ""
                RayObjYW = Val(RayObjY.Text)
                If RayObjYW = 0.0# Then
                    RayObjY.Text = VB6.Format(RayObjYW, "0.000000")
                ElseIf Math.Abs(RayObjYW) >= 100000.0# Or Math.Abs(RayObjYW) < 0.00001 Then
                    RayObjY.Text = VB6.Format(RayObjYW, "0.000000E+00")
                Else
                    RayObjY.Text = VB6.Format(RayObjYW, "#####0.000000")
                End If
                RayObjY.Text = VB6.Format(RayObjY.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(RayObjY, 15, VB.Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            RayObjY.SelectAll()
        End If
    End Sub


    Private Sub RayObjY_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayObjY.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Escape puts back the text saved in Tag by RayObjY_Enter.
            RayObjY.Text = RayObjY.Tag
            RayObjY.SelectAll()
        End If
    End Sub

    Private Sub RayObjY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayObjY.Leave
        Dim RayObjYW As Double
        TempText = ""
        ' The parsed value stays in the local variable and the text only; unlike the X and Z Leave
        ' handlers, no shared field is updated.
        RayObjYW = Val(RayObjY.Text)
        If RayObjYW = 0.0# Then
            RayObjY.Text = VB6.Format(RayObjYW, "0.000000")
        ElseIf Math.Abs(RayObjYW) >= 100000.0# Or Math.Abs(RayObjYW) < 0.00001 Then
            RayObjY.Text = VB6.Format(RayObjYW, "0.000000E+00")
        Else
            RayObjY.Text = VB6.Format(RayObjYW, "#####0.000000")
        End If
        RayObjY.Text = VB6.Format(RayObjY.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub RayObjZ_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayObjZ.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Left Then
            If EvalInterFace = 7 Then RayObjX.Focus()

        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            ' Right moves on to RayObjY4.
            If EvalInterFace = 7 Then RayObjY4.Focus()

        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            Parm1Box.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub RayObjZ_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayObjZ.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case VB.Chr(KeyAscii)
            Case vbCr
                TempText = ""
                RayObjZV = Val(RayObjZ.Text)
                If RayObjZV = 0.0# Then
                    RayObjZ.Text = VB6.Format(RayObjZV, "0.000000")
                ElseIf Math.Abs(RayObjZV) >= 100000.0# Or Math.Abs(RayObjZV) < 0.00001 Then
                    RayObjZ.Text = VB6.Format(RayObjZV, "0.000000E+00")
                Else
                    RayObjZ.Text = VB6.Format(RayObjZV, "#####0.000000")
                End If
                RayObjZ.Text = VB6.Format(RayObjZ.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                ' Characters go to InpFloat as in the Y box but with argument 16, and the box is
                ' not reselected afterwards.
                InpFloat(RayObjZ, 16, VB.Chr(KeyAscii), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub RayObjZ_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayObjZ.Leave
        TempText = ""
        ' Formatted the same way as the X box, with RayObjZV updated from the text.
        RayObjZV = Val(RayObjZ.Text)
        If RayObjZV = 0.0# Then
            RayObjZ.Text = VB6.Format(RayObjZV, "0.000000")
        ElseIf Math.Abs(RayObjZV) >= 100000.0# Or Math.Abs(RayObjZV) < 0.00001 Then
            RayObjZ.Text = VB6.Format(RayObjZV, "0.000000E+00")
        Else
            RayObjZ.Text = VB6.Format(RayObjZV, "#####0.000000")
        End If
        RayObjZ.Text = VB6.Format(RayObjZ.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub SPDwaveNbrBox_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SPDwaveNbrBox.Click
        SPDwaveNbrBox.SelectAll()
    End Sub

    Private Sub SPDwaveNbrBox_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SPDwaveNbrBox.Enter
        ' The entry text is saved in Tag as for the coordinate boxes.
        SPDwaveNbrBox.Tag = SPDwaveNbrBox.Text
        SPDwaveNbrBox.SelectAll()
    End Sub


End Class
