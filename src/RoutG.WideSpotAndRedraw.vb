Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D

Partial Friend Class RoutG
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Samples the pupil only once, for wavelength 1, and keeps the sample coordinates in SpdWV1 so
    ''' that later wavelengths trace exactly the same pupil points.
    ''' </summary>
    Private Sub SPDplotWideV303()
        Dim x, r, csin, csout, YObj, XObj, ZObj As Double
        Dim i As Short
        Dim j As Short
        Dim DirCos, xr As Double
        Dim k As Short
        Dim K1 As Short
        Dim Ktotal, Knew, K2, K4, K5, K3, K10, K6 As Short
        Dim y, z As Double
        Dim JJ As Short
        Dim k7 As Short
        Dim KK1, KK2 As Single
        Dim KK3 As Single
        Dim xref1, yref1, r1, yin, xin, xrec, yrec As Double
        Dim yet As Double
        Dim yp, xp, zp As Double
        Dim DirLo, DirUp, dir, YCosOp As Double
        Dim DirOpposite As Double
        Dim XCosOp, YC, XC, TempDirCos, tempXcos, tempYcos As Double
        Dim TempSin, Rmax As Double
        Dim StartLocation, StartLocCos As Double
        Dim StepDirection1, StepDirection2 As Double
        Dim ycos As Double
        Dim TheNumber As String = ""
        Dim TypeOfRay As Short
        Dim wavelenpMode As Short
        Dim XX, WW As Double
        k7 = 0
        RayInterFace = 0
        ' NpupilDev is swapped for the spot sampling count during the trace and restored from
        ' iTemp at the end.
        Dim iTemp As Short = NpupilDev
        NpupilDev = NpupilSPD
        ' Converting the "/" result to Short rounds half to even, so 20 samples give 10 columns
        ' and 21 give 10 (10.5 rounds down), while 23 give 12.
        Dim Ksave As Short = NpupilDev / 2
        If Language = "ENG" Then

            Text = "Spot Diagram"
        Else

            Text = "スポットダイアグラム"
        End If
        '===============================================
        Cursor.Current = Cursors.WaitCursor
        YObj = DEFINI.RayObjYV * SCY0
        XObj = DEFINI.RayObjXV * SCY0
        ZObj = DEFINI.RayObjZV * SCY0
        ' When ray aiming is on and the object distance is at least 1e8 (treated as infinite), the
        ' object point is replaced by a height of TempObjHtRate on the y axis.
        If RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 1.0E+08 Then
            YObj = TempObjHtRate * SCY0
            XObj = 0.0# * SCY0
            ZObj = 0.0# * SCY0
        End If
        Nstop = ASTOP
        Dim wavenbr_start As Short = SPDwaveNbr
        K2 = 0
        K1 = 1
        K3 = 0
        '****** スポットの大きさを設定
        If RayAiming = 1 Then
            ' The grid step is chosen so that the pupil radius spans NpupilDev/2 steps; for
            ' example, Entr=5 and NpupilDev=10 give EntrDelta=1.
            Entr = DEFINI.Clap(ASTOP)
            EntrDelta = Entr / (NpupilDev * 0.5)
        ElseIf IncidentTelecen = 1 And ASTOP = 0 Then
            Entr = SAY1 * EntPupilScale
            EntrDelta = Entr / (NpupilDev * 0.5)
        ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
            Entr = SAY0 * EntPupilScale
            EntrDelta = Entr / (NpupilDev * 0.5)
        ElseIf ASTOP = 0 Then
            Entr = SAY1 * EntPupilScale
            EntrDelta = Entr / (NpupilDev * 0.5)
        Else
            Entr = SAY0 * EntPupilScale
            EntrDelta = Entr / (NpupilDev * 0.5)
        End If
        '********************************************************
        If RayAiming = 1 Then
        ElseIf AplanaticAiming = 1 And ObjNA > 0.1 Then
            ' Aplanatic aiming at high NA samples direction cosines between the lower and upper
            ' limits instead of pupil heights, with one cosine step per sample.
            DirOpposite = YcosLo
            dir = YcosUp
            YCosOp = XcosLo
            XCosOp = XcosUp
            TempDirCos = (dir - DirOpposite) / NpupilDev
            tempXcos = (XCosOp - YCosOp) / NpupilDev
        End If

        '============★★★★★========================================================

        iWave = 1

        '******開口が円の条件での処理開始  *******************************************
        K10 = 0
        K5 = 0
        If RayAiming = 1 Then
            ' Starting half a step below -Entr lets the first row land at -Entr+Δ/2; with Entr=5
            ' and Δ=1 the rows run from -4.5 to 4.5.
            yref = -Entr - EntrDelta * 0.5
        ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
            yref = -Entr - EntrDelta * 0.5
        Else
            StartLocation = DirOpposite - TempDirCos * 0.5
            StartLocCos = -tempXcos * 0.5
        End If

        Dim JJ0 As Short = NpupilDev
        For i = 1 To JJ0
            If RayAiming = 1 Then
                yref = yref + EntrDelta
                ' Each row restarts at -Δ/2, so its columns run from Δ/2 to (Ksave-0.5)Δ; only the
                ' positive-x half of the pupil is sampled.
                xref = -EntrDelta * 0.5
            ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                yref = yref + EntrDelta
                xref = -EntrDelta * 0.5
            Else
                StartLocation = StartLocation + TempDirCos
                StartLocCos = -tempXcos * 0.5
            End If
            Dim K0 As Short = Ksave
            For j = 1 To K0
                If RayAiming = 1 Then
                    xref = xref + EntrDelta
                    If xref > Entr Then Exit For
                ElseIf AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                    xref = xref + EntrDelta
                    If xref > Entr Then Exit For
                Else
                    StartLocCos = StartLocCos + tempXcos

                    If StartLocCos > XCosOp Then Exit For
                    ' r becomes the axial direction cosine sqrt(1-L²-M²); once L²+M² exceeds 1 no
                    ' real direction exists and the row ends.
                    r = 1.0 - (StartLocation ^ 2 + StartLocCos ^ 2)
                    If r < 0.0 Then Exit For
                    r = Math.Sqrt(r)
                    ' Flipping r when the object-to-pupil distance is negative keeps the projected
                    ' heights on the same side as the cosines.
                    If DEFINI.Th(0) + EntPupil < 0.0 Then r = -r
                    ' Projects the direction onto the pupil plane at distance Th(0)+EntPupil,
                    ' giving height = distance·L/N plus the object offset.
                    yref = (DEFINI.Th(0) + EntPupil) * StartLocation / r + YObj
                    xref = (DEFINI.Th(0) + EntPupil) * StartLocCos / r + XObj
                End If
                r = Math.Sqrt(xref * xref + yref * yref)
                ' Samples outside the circle of radius Entr jump to Label500 and are not counted,
                ' so K10 numbers only accepted samples.
                If r > Entr Then GoTo Label500
                K10 = K10 + 1
                If RayAiming = 1 Then
                    Knew = 0
                    x = yref
                    y = xref
                    ' The aimed pupil coordinates are returned relative to the chief-ray point
                    ' PlaneYeCt/PlaneXeCt.
                    If RayAimingEasy = 0 Then
                        RayStop(iWave, YObj, XObj, ZObj, x, y, Knew, K3)
                        yref = PlaneYe - PlaneYeCt
                        xref = PlaneXe - PlaneXeCt
                    Else
                        RayStopEasy(x, y, yref, xref, Knew)
                    End If

                    ' Columns 1-2 hold the aimed coordinates, 3-4 the original grid point and 5-6
                    ' the aiming error codes; the later wavelength passes reuse all of them.
                    SpdWV1(K10, 1) = yref
                    SpdWV1(K10, 2) = xref
                    SpdWV1(K10, 3) = x
                    SpdWV1(K10, 4) = y
                    SpdWV1(K10, 5) = IERRAY(1)
                    SpdWV1(K10, 6) = IERRAY(2)
                Else
                    ' Without aiming, the grid point serves both as the aimed and the original
                    ' coordinates, and no aiming error is recorded.
                    SpdWV1(K10, 1) = yref
                    SpdWV1(K10, 2) = xref
                    SpdWV1(K10, 3) = yref
                    SpdWV1(K10, 4) = xref
                    SpdWV1(K10, 5) = 0
                    SpdWV1(K10, 6) = 0
                End If
                ' Each sample is cleared before tracing so that a failed ray never keeps data from
                ' an earlier run.
                SpdMemory(K10, 0) = 0.0#
                IPupilMemory(K10) = 0
                SPDtran(K10, iWave) = 0.0#
                K2 = 1
                K4 = 0
                If RayAiming = 1 Then
                ElseIf IncidentTelecen = 1 Then
                    Xin = yref
                Else
                    Xin = yref
                End If
                OPDcalFlag = 0
                If RayAiming = 1 Then
                    ' TSKEW runs only when aiming left Knew at 0; afterwards yref/xref revert to
                    ' the grid point so that the pupil plot uses the stop grid.
                    If Knew = 0 Then
                        TSKEW(iWave, K2, YObj, XObj, ZObj, yref, xref, K1, K3)
                    End If
                    yref = x
                    xref = y
                Else
                    TSKEW(iWave, K2, YObj, XObj, ZObj, Xin, xref, K1, K3)
                End If
                ' On success, columns 3-4 hold the spot offset from the chief ray on Msurf, column
                ' 5 holds OPDval scaled by 1000 over the current wavelength, and columns 6-8 copy
                ' DataMemory columns 10-12.
                If IERRAY(1) = 0 Then
                    K5 = K5 + 1
                    SpdMemory(K10, 0) = 0.0#
                    SpdMemory(K10, 1) = yref
                    SpdMemory(K10, 2) = xref
                    SpdMemory(K10, 3) = DEFINI.DataMemory(Msurf, 1) - DEFINI.ChiefMemory(1)
                    SpdMemory(K10, 4) = DEFINI.DataMemory(Msurf, 2) - DEFINI.ChiefMemory(2)
                    SPDYsave(K10, iWave) = SpdMemory(K10, 3)
                    SPDXsave(K10, iWave) = SpdMemory(K10, 4)
                    SpdMemory(K10, 5) = OPDval * 1000.0# / WaveLen(CInt(WaveNbrV))
                    SpdMemory(K10, 6) = DEFINI.DataMemory(Msurf, 10)
                    SpdMemory(K10, 7) = DEFINI.DataMemory(Msurf, 11)
                    SpdMemory(K10, 8) = DEFINI.DataMemory(Msurf, 12)
                    PupilMemory(K10, 1) = yref
                    PupilMemory(K10, 2) = xref
                Else
                    ' On failure the sub-code goes into column 0, which SPDtran and SpdWV1 column
                    ' 0 then copy.
                    SpdMemory(K10, 0) = IERRAY(2)
                    IPupilMemory(K10) = IERRAY(2)
                    PupilMemory(K10, 1) = yref
                    PupilMemory(K10, 2) = xref
                End If
                SPDtran(K10, iWave) = SpdMemory(K10, 0)
                SpdWV1(K10, 0) = SpdMemory(K10, 0)
Label500:
            Next j
        Next i
        ' Nspdi counts all samples inside the circle and Nspdii counts those that traced, for
        ' wavelength 1.
        Nspdi = K10
        Nspdii = K5
        NSPDsave(iWave) = K10
        NSPDtran(iWave) = K5
        Npupili(1) = Nspdi
        Npupilii(1) = Nspdii
        PupilPosition = 0.0#
        PupilShift = 0.0#
        ' Sets the position and height offsets that the pupil diagram uses for the current aiming
        ' and stop mode.
        If RayAiming = 1 Then
            PupilPosition = EntPupil
            PupilShift = PlaneYeCt
        ElseIf IncidentTelecen = 1 And ASTOP = 0 Then
            PupilShift = YObj
        ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
            PupilPosition = EntPupil
            PupilShift = PlaneYeCt

        ElseIf ASTOP <> 0 Then
            PupilPosition = EntPupil
            PupilShift = PlaneYeCt

        End If
        PupilRadius = Entr
        '**********************************************************************************
        '**********************************************************************************
        '----------------------------

        If SPDwaveNbr = 1 Then PlotSPDbase()

        ' iWave is still 1 here, so the statistics describe the first wavelength.
        StatSpdData()


        If (SPDwaveNbr = 0) Then
            iwStart = 1
            iwEnd = DEFINI.Nwave
        Else
            iwStart = SPDwaveNbr
            iwEnd = SPDwaveNbr
        End If


        SPDR(0) = 0.0#
        SPDX(0) = 0.0#
        SPDY(0) = 0.0#
        ' WW0 sums the weights in the range; with weights 1, 2 and 1 it becomes 4, so wavelength 1
        ' adds a quarter of its values to index 0.
        Dim WW0 As Double = 0.0#
        For iWave = iwStart To iwEnd
            WW0 = WW0 + WaveWgt(iWave)
        Next iWave
        '------------------------------------
        For iWave = iwStart To iwEnd
            '---------------------------------------------------------
            If (iWave = 1) Then
                ' Wavelength 1 was already traced above, so this branch only plots it and
                ' accumulates the weighted totals.
                If SPDwaveNbr = 0 Or SPDwaveNbr = 1 Then PlotSPDdata()

                SPDR(0) = SPDR(0) + SPDR(iWave) * WaveWgt(iWave) / WW0
                SPDX(0) = SPDX(0) + SPDX(iWave) * WaveWgt(iWave) / WW0
                SPDY(0) = SPDY(0) + SPDY(iWave) * WaveWgt(iWave) / WW0

            ElseIf ((iWave = SPDwaveNbr) Or (SPDwaveNbr = 0)) Then


                K5 = 0
                ' Re-traces the first pass's Npupili(1) samples at this wavelength, reading the
                ' coordinates from SpdWV1 rather than building a new grid.
                For K10 = 1 To Npupili(1)
                    SpdMemory(K10, 0) = 0.0#

                    SPDtran(K10, iWave) = 0.0#
                    K2 = 1
                    K4 = 0

                    OPDcalFlag = 0

                    ' The current RayInterFace is saved and restored around each trace.
                    tempRayInterFace = RayInterFace
                    RayInterFace = 0
                    ' Samples whose aiming returned code 13 with sub-code 1 are not traced again;
                    ' copying those codes into IERRAY makes them count as failed.
                    If SpdWV1(K10, 5) = 13 And SpdWV1(K10, 6) = 1 Then
                        IERRAY(1) = SpdWV1(K10, 5)
                        IERRAY(2) = SpdWV1(K10, 6)
                    Else
                        yref = SpdWV1(K10, 1)
                        xref = SpdWV1(K10, 2)

                        '22 Feb2022 ノーマルスポットの計算と一致させる目的でSPDplot側もRayInterface=0 に変更


                        TSKEW(iWave, K2, YObj, XObj, ZObj, yref, xref, K1, K3)
                        ' As in the first pass, the stored grid point replaces the traced
                        ' coordinates for the pupil diagram.
                        yref = SpdWV1(K10, 3)
                        xref = SpdWV1(K10, 4)
                    End If
                    RayInterFace = tempRayInterFace
                    If IERRAY(1) = 0 Then
                        K5 = K5 + 1
                        SpdMemory(K10, 0) = 0.0#
                        SpdMemory(K10, 1) = yref
                        SpdMemory(K10, 2) = xref
                        SpdMemory(K10, 3) = DEFINI.DataMemory(Msurf, 1) - DEFINI.ChiefMemory(1)
                        SpdMemory(K10, 4) = DEFINI.DataMemory(Msurf, 2) - DEFINI.ChiefMemory(2)
                        SPDYsave(K10, iWave) = SpdMemory(K10, 3)
                        SPDXsave(K10, iWave) = SpdMemory(K10, 4)
                        SpdMemory(K10, 5) = OPDval * 1000.0# / WaveLen(CInt(WaveNbrV))
                        SpdMemory(K10, 6) = DEFINI.DataMemory(Msurf, 10)
                        SpdMemory(K10, 7) = DEFINI.DataMemory(Msurf, 11)
                        SpdMemory(K10, 8) = DEFINI.DataMemory(Msurf, 12)
                    Else
                        SpdMemory(K10, 0) = IERRAY(2)

                    End If
                    SPDtran(K10, iWave) = SpdMemory(K10, 0)
                Next K10
                Nspdi = Npupili(1)
                Nspdii = K5
                NSPDsave(iWave) = Npupili(1)
                NSPDtran(iWave) = K5
                ' Per-wavelength counts let PlotSPDdata and the statistics know how many samples
                ' belong to this iWave.
                Npupili(iWave) = Nspdi
                Npupilii(iWave) = Nspdii


                StatSpdData()
                ' A single selected wavelength is drawn immediately; when all wavelengths are
                ' selected, drawing waits until every wavelength is traced.
                If SPDwaveNbr <> 0 Then
                    PlotSPDbase()
                    PlotSPDdata()
                End If
            Else
                Npupili(iWave) = 0
                Npupilii(iWave) = 0
            End If
        Next iWave
        '
        If SPDwaveNbr = 0 Then

            ' All wavelengths share one base frame, and the loop variable iWave tells PlotSPDdata
            ' which stored set to draw.
            PlotSPDbase()
            For iWave = 1 To DEFINI.Nwave

                PlotSPDdata()
            Next iWave
        End If
        PlotStatSpd()
        ' XX and WW are never assigned, so the pupil routines receive zero.
        PlotPupilBase(XX, WW)
        PlotPupildata(XX, WW)
        Cursor.Current = Cursors.Default
        ' RayInterFace is left at 2 after the plot, and NpupilDev returns to the value it had on
        ' entry.
        RayInterFace = 2
        NpupilDev = iTemp
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Redraws the spot and pupil diagrams from the arrays filled by the last trace, after setting
    ''' the menu captions for the current Language.
    ''' </summary>
    Private Sub SingleSPDplot()
        If Language = "ENG" Then


            Text = "Spot Diagram"
            Close_Renamed.Text = "Close"
            SpdScaleMenu.Text = "Scale"
            PlotAiryDisk.Text = "Airy Disc"
            Copy2.Text = "Copy"
            Copy.Text = "Copy"
            CopyEnt.Text = "Aperture"
            CopySpot.Text = "Spot"
            CopyAll.Text = "All"
        Else

            Text = "スポットダイアグラム"
            Close_Renamed.Text = "閉じる"
            SpdScaleMenu.Text = "表示スケール"
            PlotAiryDisk.Text = "エアリーディスク半径"
            Copy2.Text = "コピー"
            Copy.Text = "コピー"
            CopyEnt.Text = "開口図"
            CopySpot.Text = "スポット図"
            CopyAll.Text = "両方"
        End If

        Dim x, r, csin, csout, YObj, XObj, ZObj As Double
        Dim i As Short
        Dim j As Short
        Dim DirCos, xr As Double
        Dim k As Short
        Dim K1 As Short
        Dim Ktotal, Knew, K2, K4, K5, K3, K10, K6 As Short
        Dim y, Xin, z As Double
        Dim JJ As Short
        Dim k7 As Short
        Dim KK1, KK2 As Single
        Dim KK3 As Single
        Dim xref, yref As Double
        Dim xref1, yref1, r1, yin, xrec, yrec As Double
        Dim yet As Double
        Dim yp, xp, zp As Double
        Dim DirLo, DirUp, dir, YCosOp As Double
        Dim DirOpposite As Double
        Dim XCosOp, YC, XC, TempDirCos, tempXcos, tempYcos As Double
        Dim TempSin, Rmax As Double
        Dim StartLocation, StartLocCos As Double
        Dim StepDirection1, StepDirection2 As Double
        Dim ycos As Double
        Dim TheNumber As String = ""
        Dim TypeOfRay As Short
        Dim wavelenpMode As Short

        ' PlotSPDdata reads the module-level iWave, so the loop selects each wavelength's stored
        ' spots in turn.
        If SPDwaveNbr = 0 Then
            PlotSPDbase()
            For iWave = 1 To DEFINI.Nwave
                PlotSPDdata()
            Next iWave
            PlotStatSpd()
            ' The local xref and yref are never assigned, so the pupil routines receive zero.
            PlotPupilBase(xref, yref)
            PlotPupildata(xref, yref)
        Else
            ' With one wavelength selected, the loop draws only when iWave matches SPDwaveNbr,
            ' leaving iWave at Nwave+1 when it finishes.
            PlotSPDbase()
            For iWave = 1 To DEFINI.Nwave
                If iWave = SPDwaveNbr Then
                    PlotSPDdata()
                End If
            Next iWave
            PlotStatSpd()
            PlotPupilBase(xref, yref)
            PlotPupildata(xref, yref)
        End If

    End Sub


End Class
