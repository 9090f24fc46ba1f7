' Plots tangential and sagittal MTF curves onto the DrawT bitmap, and traces a grid of pupil rays
' to find the peak and valley optical path difference for each wavelength. PlotGMTFdata reads rows
' 1 and 2 of MTFG against MtfFrequency, draws a "T" or "S" marker at each frequency, and fills
' Xpltemp/Ypltemp, which AkimaPlot_DrawT then reads to draw the curve. OPDcheckWide sets
' RayInterFace to 0 while it traces and keeps each ray's result in SpdMemory. It fills
' PeakOpdCheck, ValleyOpdCheck and PVopdCheck per wavelength. It restores RayInterFace and the
' cursor on each of its four exits, and sets NoTransFlag to 1 when a wavelength has no ray that
' got through.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class GraphReport
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Draws onto DrawT.Image and first creates a bitmap the size of the client area if there is
	''' none, so the markers and curves stay on that bitmap.
	''' </summary>
	Private Sub PlotGMTFdata()

        Dim y, SAx1, SAy1, SAx2, SAy2 As Double
        Dim PDSAx2st, PDSAy2st As Single
        Dim PDtext As String
        Dim PDtextSizeH, PDtextSizeW As Single

        'グラフィック
        If DrawT.Image Is Nothing Then DrawT.Image = New Bitmap(DrawT.ClientRectangle.Width, DrawT.ClientRectangle.Height)
        ' Calls below draw into the bitmap, not straight onto the screen; this Graphics, the font
        ' and the brush are disposed at the end.
        Dim gr As Graphics = Graphics.FromImage(DrawT.Image)

        'フォント
        Dim fnt As New Font("ＭＳ 明朝", 8, FontStyle.Regular)

        'ブラシ（黒）
        Dim brs As New SolidBrush(Color.Black)

        '文字列のサイズを計測するためのSizeF構造体
        Dim sizeF As New SizeF

        Dim i As Short


        'Tangential
        SAx2 = as_xzero
        ' Screen y is as_yzero minus value times as_ysca, so larger MTF sits higher: as_yzero=300,
        ' as_ysca=200, MTF 0.5 gives y=200.
        SAy2 = as_yzero - MTFG(1, 0) * as_ysca
        ' Slot 1 holds the zero-frequency point from column 0; the loop fills slots 2 to
        ' MTFstepNbr+1, which is the count passed to AkimaPlot_DrawT.
        Xpltemp(1) = 0 : Ypltemp(1) = MTFG(1, 0)
        For i = 1 To MTFstepNbr
            SAx1 = as_xzero + MtfFrequency(i) * as_xsca
            ' RayInterFace 4, and 7 with MMTFtyp 1, plot the absolute MTF value, and both
            ' RayAiming values give the same result; 6, 61, and 7 with MMTFtyp 2, plot the signed
            ' value. When no branch matches, SAy1 keeps its earlier value.
            If RayInterFace = 4 And RayAiming = 0 Then
                SAy1 = as_yzero - Math.Abs(MTFG(1, i)) * as_ysca
            ElseIf RayInterFace = 4 And RayAiming = 1 Then
                SAy1 = as_yzero - Math.Abs(MTFG(1, i)) * as_ysca
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
                SAy1 = as_yzero - MTFG(1, i) * as_ysca
            ElseIf RayInterFace = 7 And MMTFtyp(iMTFfield) = 1 And RayAiming = 0 Then
                SAy1 = as_yzero - Math.Abs(MTFG(1, i)) * as_ysca
            ElseIf RayInterFace = 7 And MMTFtyp(iMTFfield) = 1 And RayAiming = 1 Then
                SAy1 = as_yzero - Math.Abs(MTFG(1, i)) * as_ysca
            ElseIf RayInterFace = 7 And MMTFtyp(iMTFfield) = 2 Then
                SAy1 = as_yzero - MTFG(1, i) * as_ysca
            End If

            SAx2 = SAx1 : SAy2 = SAy1
            '文字列の幅を取得
            PDtext = "T"
            ' The letter is measured so it can be centred on the data point.
            sizeF = gr.MeasureString(PDtext, fnt)

            '幅と高さを取得
            PDtextSizeW = sizeF.Width
            PDtextSizeH = sizeF.Height

            ' Centring subtracts half the text size; for example, SAx1=100 with a width of 10
            ' starts the letter at x=95.
            PDSAx2st = CType(SAx1 - PDtextSizeW * 0.5#, Single)
            PDSAy2st = CType(SAy1 - PDtextSizeH * 0.5#, Single)

            ' Outside mode 7 the tangential marker is dark green. In mode 7 the colour follows
            ' iMTFfield 1 to 5 so the fields can be told apart, and any other field index draws no
            ' marker.
            If RayInterFace <> 7 Then
                gr.DrawString(PDtext, fnt, Brushes.DarkGreen, PDSAx2st, PDSAy2st)
            Else
                Select Case iMTFfield
                    Case 1
                        gr.DrawString(PDtext, fnt, Brushes.DarkBlue, PDSAx2st, PDSAy2st)
                    Case 2
                        gr.DrawString(PDtext, fnt, Brushes.DarkMagenta, PDSAx2st, PDSAy2st)
                    Case 3
                        gr.DrawString(PDtext, fnt, Brushes.DarkGreen, PDSAx2st, PDSAy2st)
                    Case 4
                        gr.DrawString(PDtext, fnt, Brushes.DarkOrange, PDSAx2st, PDSAy2st)
                    Case 5
                        gr.DrawString(PDtext, fnt, Brushes.DarkCyan, PDSAx2st, PDSAy2st)
                End Select
            End If

            ' The curve data use the same branch choice as the marker position, but in MTF units
            ' rather than pixels.
            Xpltemp(i + 1) = MtfFrequency(i)
            If RayInterFace = 4 And RayAiming = 0 Then
                Ypltemp(i + 1) = Math.Abs(MTFG(1, i))
            ElseIf RayInterFace = 4 And RayAiming = 1 Then
                Ypltemp(i + 1) = Math.Abs(MTFG(1, i))
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
                Ypltemp(i + 1) = MTFG(1, i)
            ElseIf RayInterFace = 7 And MMTFtyp(iMTFfield) = 1 And RayAiming = 0 Then
                Ypltemp(i + 1) = Math.Abs(MTFG(1, i))
            ElseIf RayInterFace = 7 And MMTFtyp(iMTFfield) = 1 And RayAiming = 1 Then
                Ypltemp(i + 1) = Math.Abs(MTFG(1, i))
            ElseIf RayInterFace = 7 And MMTFtyp(iMTFfield) = 2 Then
                Ypltemp(i + 1) = MTFG(1, i)
            End If
        Next i
        ' Draws the tangential curve from Xpltemp/Ypltemp. It must run before the sagittal loop,
        ' which overwrites those arrays.
        AkimaPlot_DrawT(1, 1, MTFstepNbr + 1)

        'Sagittal
        SAx2 = as_xzero
        ' The sagittal pass repeats the tangential steps with row 2 of MTFG.
        SAy2 = as_yzero - MTFG(2, 0) * as_ysca
        Xpltemp(1) = 0 : Ypltemp(1) = MTFG(2, 0)
        For i = 1 To MTFstepNbr
            SAx1 = as_xzero + MtfFrequency(i) * as_xsca
            If RayInterFace = 4 And RayAiming = 0 Then
                SAy1 = as_yzero - Math.Abs(MTFG(2, i)) * as_ysca
            ElseIf RayInterFace = 4 And RayAiming = 1 Then
                SAy1 = as_yzero - Math.Abs(MTFG(2, i)) * as_ysca
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
                SAy1 = as_yzero - MTFG(2, i) * as_ysca
            ElseIf RayInterFace = 7 And MMTFtyp(iMTFfield) = 1 And RayAiming = 0 Then
                SAy1 = as_yzero - Math.Abs(MTFG(2, i)) * as_ysca
            ElseIf RayInterFace = 7 And MMTFtyp(iMTFfield) = 1 And RayAiming = 1 Then
                SAy1 = as_yzero - Math.Abs(MTFG(2, i)) * as_ysca
            ElseIf RayInterFace = 7 And MMTFtyp(iMTFfield) = 2 Then
                SAy1 = as_yzero - MTFG(2, i) * as_ysca
            End If
            SAx2 = SAx1 : SAy2 = SAy1

            '文字列の幅を取得
            PDtext = "S"
            sizeF = gr.MeasureString(PDtext, fnt)

            '幅と高さを取得
            PDtextSizeW = sizeF.Width
            PDtextSizeH = sizeF.Height

            PDSAx2st = CType(SAx1 - PDtextSizeW * 0.5#, Single)
            PDSAy2st = CType(SAy1 - PDtextSizeH * 0.5#, Single)

            If RayInterFace <> 7 Then
                ' Outside mode 7 the sagittal marker is magenta. In mode 7 it takes the same
                ' per-field colour as the tangential marker, so only the letter tells the two
                ' apart.
                gr.DrawString(PDtext, fnt, Brushes.Magenta, PDSAx2st, PDSAy2st)
            Else
                Select Case iMTFfield
                    Case 1
                        gr.DrawString(PDtext, fnt, Brushes.DarkBlue, PDSAx2st, PDSAy2st)
                    Case 2
                        gr.DrawString(PDtext, fnt, Brushes.DarkMagenta, PDSAx2st, PDSAy2st)
                    Case 3
                        gr.DrawString(PDtext, fnt, Brushes.DarkGreen, PDSAx2st, PDSAy2st)
                    Case 4
                        gr.DrawString(PDtext, fnt, Brushes.DarkOrange, PDSAx2st, PDSAy2st)
                    Case 5
                        gr.DrawString(PDtext, fnt, Brushes.DarkCyan, PDSAx2st, PDSAy2st)
                End Select
            End If


            Xpltemp(i + 1) = MtfFrequency(i)
            If RayInterFace = 4 And RayAiming = 0 Then
                Ypltemp(i + 1) = Math.Abs(MTFG(2, i))
            ElseIf RayInterFace = 4 And RayAiming = 1 Then
                Ypltemp(i + 1) = Math.Abs(MTFG(2, i))
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
                Ypltemp(i + 1) = MTFG(2, i)
            ElseIf RayInterFace = 7 And MMTFtyp(iMTFfield) = 1 And RayAiming = 0 Then
                Ypltemp(i + 1) = Math.Abs(MTFG(2, i))
            ElseIf RayInterFace = 7 And MMTFtyp(iMTFfield) = 1 And RayAiming = 1 Then
                Ypltemp(i + 1) = Math.Abs(MTFG(2, i))
            ElseIf RayInterFace = 7 And MMTFtyp(iMTFfield) = 2 Then
                Ypltemp(i + 1) = MTFG(2, i)
            End If
        Next i
        ' The first argument differs from the tangential call (5 instead of 1); the point count is
        ' the same.
        AkimaPlot_DrawT(5, 1, MTFstepNbr + 1)
        brs.Dispose()
        fnt.Dispose()
        gr.Dispose()

    End Sub
    ''' <summary>
    ''' Lays a square grid over the pupil and traces each wavelength with nonzero weight through
    ''' TSKEW, keeping OPD extremes per wavelength. NoTransFlag returns 1 only when a wavelength has
    ''' no ray that got through.
    ''' </summary>
    Private Sub OPDcheckWide(ByRef NoTransFlag As Object)

        Dim y0, y1, x1 As Double
        Dim j, k, m, kc As Short
        Dim iim, NRD As Integer
        Dim P1, P2, P0 As Double
        Dim FocusAdjX As Double
        Dim DexNfft, SAx2, SAy2 As Double

        Dim NgridH As Short
        Dim NFFTIM0 As Integer
        Dim Nngrid As Short
        Dim Nnh As Integer
        Dim TT, Dexpitch As Double
        Dim KOSAA, [ERROR] As Double
        Dim ntyp, j1 As Short
        Dim NSS3 As Integer
        Dim rwav As Double
        Dim ntest, ERRSTOP As Short
        Dim str As String
        Dim hh As Double
        Dim kk As Double
        Dim ValleyOpdTemp, peakOpdTemp, PVopddiv2 As Double
        Dim peakOpdNoZero, ValleyOpdNoZero As Double
        Dim m0, m1 As Short
        Dim TotalSpotRayNbrXWV As Integer
        Dim ss1 As Short
        Dim iWave As Short

        Dim NFFT2 As Short 'NFFTの1/2の値（座標の単位などに用いる）

        Dim NssReturn As Short

        ' Math.Round rounds halves to even: NFFTGrid=64 gives NFFT2=32 and NgridH=16, while
        ' NFFTGrid=66 gives NFFT2=33 and NgridH=Round(16.5)=16.
        NFFT2 = CType(Math.Round(NFFTGrid / 2), Short)

        NgridH = CType(Math.Round(NFFT2 / 2), Short)

        ' Starts at 0 so callers see success unless the no-ray branch below sets it.
        NoTransFlag = 0

        Dim XobjC As Double
        Dim YobjC As Double
        Dim ZobjC As Double
        Dim pi, pix2 As Double

        Dim SaveRayInterFace As Short
        Dim SaveImageOpdError As Short

        Dim StepRingRay As Short                                                 'ステップ二乗リングRay=1
        Dim DiffBeforeTemp As Double                                               '前光線の光路差
        StepRingRay = 0


        pi = 3.14159265358979
        pix2 = 2 * pi

        ' The trace runs with RayInterFace 0. The saved value is needed for the message check
        ' after the loop and is put back before every exit.
        SaveRayInterFace = RayInterFace
        RayInterFace = 0

        ' Cleared here; each wavelength seeds them again from its first ray that got through.
        PeakOpd = 0.0#
        ValleyOpd = 0.0#


        ' Set after RayInterFace is saved, so the handler can always restore it.
        On Error GoTo ErrorHandler

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The object X coordinate comes from RayObjYV and Y from RayObjXV, each scaled by SCY0.
        XobjC = RayObjYV * SCY0
        YobjC = RayObjXV * SCY0
        ZobjC = RayObjZV * SCY0

        ' With ray aiming on and an object distance magnitude of at least 1e8, the object point
        ' becomes TempObjHtRate on X and zero on Y and Z.
        If RayAiming = 1 And Math.Abs(Th(0)) >= 0.1E+9 Then
            XobjC = TempObjHtRate * SCY0
            YobjC = 0.0# * SCY0
            ZobjC = 0.0# * SCY0
        End If

        Nstop = ASTOP
        m0 = 1
        ss1 = 1
        NssReturn = 0


        ' TT is the pupil radius and Dexpitch the grid step: TT=5 and NFFT2=32 give 5/16=0.3125,
        ' so 32 steps span the full diameter of 10.
        If RayAiming = 1 Then
            TT = Clap(ASTOP)
            Dexpitch = TT / (0.5 * NFFT2)
        Else
            If ASTOP = 0 Then
                TT = SAY1 * EntPupilScale
                Dexpitch = TT / (0.5 * NFFT2)
            Else
                TT = SAY0 * EntPupilScale
                Dexpitch = TT / (0.5 * NFFT2)
            End If
        End If
        hh = Dexpitch
        kk = Dexpitch

        If RayAiming = 1 Then
        Else
            ' In aplanatic mode the grid is stepped in direction cosines. hh and kk are the steps
            ' from the centre cosine to the upper limit, split over NgridH cells.
            If AplanaticAiming = 1 And ObjNA > 0.1 Then
                P1 = YcosLo
                P2 = YcosUp
                P0 = XcosLo
                y0 = XcosUp
                hh = (P2 - YcosCen) / NgridH
                kk = (y0 - XcosCen) / NgridH
            End If
        End If
        ' SPDwaveNbr 0 traces all Nwave wavelengths; any other value traces only wavelength 1.
        If SPDwaveNbr = 0 Then
            j = 1
            m = Nwave
        Else
            j = 1
            m = 1
        End If
        peakOpdTemp = 0
        ValleyOpdTemp = 0
        m1 = 1
        ' The chief ray of wavelength 1 is traced once up front. With aiming on, ChiefTraceWV
        ' retraces it for each wavelength.
        Call ChiefTrace(XobjC, YobjC, ZobjC, m1, 0.0#, 0.0#, NssReturn)
        For iWave = j To m
            If RayAiming = 1 Then
                peakOpdTemp = 0
                ValleyOpdTemp = 0
                Call ChiefTraceWV(XobjC, YobjC, ZobjC, iWave, peakOpdTemp, ValleyOpdTemp, NssReturn)
            End If
            ' Wavelengths with zero weight are skipped and keep 0 in all three check arrays.
            PeakOpdCheck(iWave) = 0
            ValleyOpdCheck(iWave) = 0
            PVopdCheck(iWave) = 0
            If WaveWgt(iWave) = 0 Then Continue For

            NRD = 0
            iim = 0

            ' Starting half a pitch below -TT makes the first step land at -TT+Dexpitch/2, so
            ' samples fall at cell centres. Telecentric input shifts the grid by the object X.
            If RayAiming = 1 Then
                FocusAdjX = -TT - Dexpitch * 0.5
            Else
                If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                    If IncidentTelecen = 1 Then
                        FocusAdjX = (XobjC - TT - Dexpitch * 0.5)
                    Else
                        FocusAdjX = (-TT - Dexpitch * 0.5)
                    End If
                Else
                    ' The aplanatic start sits half a cosine step below the lower limit P1, for
                    ' the same centring.
                    KOSAA = P1 - hh * 0.5
                    [ERROR] = -kk * 0.5
                End If
            End If

            j1 = 0
            ' The outer loop runs NFFT2 times over j1, one grid row each.
            Do Until j1 + 1 > NFFT2
                If RayAiming = 1 Then
                    FocusAdjX = FocusAdjX + Dexpitch
                    y1 = -Dexpitch * 0.5
                Else
                    If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                        FocusAdjX = FocusAdjX + Dexpitch
                        If IncidentTelecen = 1 Then
                            y1 = (YobjC - Dexpitch * 0.5)
                        Else
                            y1 = (-Dexpitch * 0.5)
                        End If
                    Else
                        KOSAA = KOSAA + hh
                        [ERROR] = -kk * 0.5
                        ' The third direction cosine comes from the unit-length rule, with its
                        ' sign set by the side of the entrance pupil. If the two cosines square to
                        ' more than 1, Sqrt yields NaN, and since NaN <= TT is false that point is
                        ' not traced.
                        DexNfft = Math.Sqrt(1 - (KOSAA ^ 2 + [ERROR] ^ 2))
                        If Th(0) + EntPupil < 0 Then
                            DexNfft = -DexNfft
                        End If
                        FocusAdjX = (Th(0) + EntPupil) * KOSAA / DexNfft + XobjC
                        y1 = (Th(0) + EntPupil) * [ERROR] / DexNfft + YobjC
                    End If
                End If
                j1 = j1 + 1
                ' k runs from NgridH to NFFT2-1, so NFFT2=32 and NgridH=16 give 16 columns
                ' starting half a pitch from zero: only the positive-y half of the pupil is
                ' sampled.
                k = NgridH
                kc = NgridH + 1
                Do Until k + 1 > NFFT2
                    If RayAiming = 1 Then
                        y1 = y1 + Dexpitch
                    Else
                        If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                            y1 = y1 + Dexpitch
                        Else
                            [ERROR] = [ERROR] + kk
                            DexNfft = Math.Sqrt(1 - (KOSAA ^ 2 + [ERROR] ^ 2))
                            If Th(0) + EntPupil < 0 Then
                                DexNfft = -DexNfft
                            End If
                            FocusAdjX = (Th(0) + EntPupil) * KOSAA / DexNfft + XobjC
                            y1 = (Th(0) + EntPupil) * [ERROR] / DexNfft + YobjC
                        End If
                    End If
                    ' Only points within radius TT of the grid centre (the object point when
                    ' telecentric) are traced, and iim numbers them.
                    If IncidentTelecen = 1 Then
                        x1 = Math.Sqrt((y1 - YobjC) ^ 2 + (FocusAdjX - XobjC) ^ 2)
                    Else
                        x1 = Math.Sqrt(y1 * y1 + FocusAdjX * FocusAdjX)
                    End If
                    k = k + 1
                    If x1 <= TT Then
                        iim = iim + 1

                        ' With aiming on, RayStop or RayStopEP turns the grid point into aimed
                        ' start coordinates. The grid point is kept in SAx2/SAy2 and restored
                        ' after TSKEW so stepping continues on the grid.
                        If RayAiming = 1 Then
                            ERRSTOP = 0
                            SAx2 = FocusAdjX : SAy2 = y1
                            If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
                                Call RayStop(iWave, XobjC, YobjC, ZobjC, SAx2, SAy2, ERRSTOP, NssReturn)
                                FocusAdjX = PlaneYe - PlaneYeCt
                                y1 = PlaneXe - PlaneXeCt
                            Else
                                Call RayStopEP(SAx2, SAy2, FocusAdjX, y1, ERRSTOP)
                            End If
                            ' SpdWV1 caches, per ray index, the aimed and grid coordinates and
                            ' both error codes.
                            SpdWV1(iim, 1) = FocusAdjX
                            SpdWV1(iim, 2) = y1
                            SpdWV1(iim, 3) = SAx2
                            SpdWV1(iim, 4) = SAy2
                            SpdWV1(iim, 5) = IERRAY(1)
                            SpdWV1(iim, 6) = IERRAY(2)
                        End If
                        ' -99 marks a ray not yet classified. It is replaced by 0 on success or by
                        ' IERRAY(2) on failure.
                        SpdMemory(iim, 0) = -99.0#
                        NssReturn = 0
                        RayInterFace = 0
                        If RayAiming = 1 Then
                            If ERRSTOP = 0 Then
                                Call TSKEW(iWave, m0, XobjC, YobjC, ZobjC, FocusAdjX, y1, ss1, NssReturn)
                            End If
                            FocusAdjX = SAx2 : y1 = SAy2
                        Else
                            If RayAiming = 1 And iWave <> 1 Then
                                If SpdWV1(iim, 5) = 13.0# And SpdWV1(iim, 6) = 1.0# Then
                                    IERRAY(1) = SpdWV1(iim, 5)
                                    IERRAY(2) = SpdWV1(iim, 6)
                                Else
                                    FocusAdjX = SpdWV1(iim, 1)
                                    y1 = SpdWV1(iim, 2)
                                    Call TSKEW(iWave, m0, XobjC, YobjC, ZobjC, FocusAdjX, y1, ss1, NssReturn)
                                    FocusAdjX = SpdWV1(iim, 3)
                                    y1 = SpdWV1(iim, 4)
                                End If
                            Else
                                Call TSKEW(iWave, m0, XobjC, YobjC, ZobjC, FocusAdjX, y1, ss1, NssReturn)
                            End If
                        End If

                        ' An OPD error aborts the whole check, leaving this and later wavelengths
                        ' at 0 and NoTransFlag at 0.
                        If ImageOpdError <> 0 Then
                            RayInterFace = SaveRayInterFace
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            Exit Sub
                        End If

                        ' IERRAY(1)=0 means the ray got through. Columns 1-2 hold start
                        ' coordinates, or grid indices in aplanatic mode, columns 3-4 the image
                        ' position relative to the chief ray, column 5 the OPD, and columns 6-8
                        ' DataMemory columns 10-12.
                        If IERRAY(1) = 0 Then
                            NRD = NRD + 1

                            '１番目（一番北東）のRayをコピーする
                            SpdMemory(iim, 0) = 0.0#
                            SpdMemory(iim, 1) = FocusAdjX : SpdMemory(iim, 2) = y1
                            If RayAiming = 1 Then
                            Else
                                If AplanaticAiming = 1 And ObjNA > 0.1 Then
                                    SpdMemory(iim, 1) = j1
                                    SpdMemory(iim, 2) = k - NgridH
                                End If
                            End If
                            SpdMemory(iim, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
                            SpdMemory(iim, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
                            SpdMemory(iim, 5) = OPDval
                            SpdMemory(iim, 6) = DataMemory(Msurf, 10)
                            SpdMemory(iim, 7) = DataMemory(Msurf, 11)
                            SpdMemory(iim, 8) = DataMemory(Msurf, 12)
                            ' NRD is reset per wavelength, so the first ray that gets through
                            ' seeds both extremes: OPDs 0.2, -0.1 and 0.3 give peak 0.3, valley
                            ' -0.1 and PV 0.4.
                            If NRD = 1 Then
                                PeakOpd = OPDval
                                ValleyOpd = OPDval
                            Else
                                If PeakOpd < OPDval Then PeakOpd = OPDval
                                If ValleyOpd > OPDval Then ValleyOpd = OPDval
                            End If
                        Else
                            '描写のパス不良
                            SpdMemory(iim, 0) = IERRAY(2)
                        End If
                    End If
                Loop
            Loop

            TotalSpotRayNbrXWV = iim
            NSS3 = NRD
            ' With no ray through for this wavelength, the routine stops, and later wavelengths
            ' are not traced. The message is skipped when the saved mode is 7.
            If NSS3 <= 0 Then
                NoTransFlag = 1
                If SaveRayInterFace <> 7 Then
                    MsgBox("透過光線がありません(opdcheckwide)", , AppName)
                End If
                RayInterFace = SaveRayInterFace
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
            PeakOpdCheck(iWave) = PeakOpd
            ValleyOpdCheck(iWave) = ValleyOpd
            PVopdCheck(iWave) = PeakOpd - ValleyOpd

        Next iWave
        Nnh = 0
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        RayInterFace = SaveRayInterFace
        Exit Sub

' Restores the mode and cursor, closes file 9, and shows an English or Japanese message depending
' on Language.
ErrorHandler:
        RayInterFace = SaveRayInterFace
        rwav = iWave
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        FileClose(9)
        If Language = "ENG" Then
            MsgBox("Unexpected error.--RayEval1--" + "OPDcheckWide", , AppName)
        Else
            MsgBox("予期しないエラーが発生しました--RayEval1-" + "OPDcheckWide", , AppName)
        End If
        Exit Sub

    End Sub
End Class
