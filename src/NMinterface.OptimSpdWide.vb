' Computes spot-diagram data for optimisation: it lays a square grid of sample points over the
' positive-x half of a circular pupil, traces each point through the lens and records its
' image-plane offset from the chief ray. A first pass at wavelength index 1 fills the pupil map
' (PupilMemory, IPupilMemory) and the ray counts. If no grid point falls inside the pupil, it
' reports failure with a huge radius. A second pass repeats the grid for wavelengths 1 to Nwave,
' or only iOptWave, and hands each wavelength's ray set to StatSpdData2. Results pass through
' module-level arrays that the tracing routines fill, so each trace must come before its
' DataMemory and OPDval reads.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module NMinterface

    Private Sub OptimSPDwide(ByRef NsaveFlg As Object, ByRef yobj As Object, ByRef xobj As Object, ByRef zobj As Object, ByRef SPDRout As Object, ByRef SPDYout As Object, ByRef SPDXout As Object, ByRef iOptWave As Object, ByRef iSPDError As Object)

        Dim tn1, sNm As String
        Dim i, j, k, Nspd As Short
        Dim NR, MM, Nstep, IMsave As Short
        Dim OoPL, RiPL, Ytx, OptNN, OptNNs As Double
        Dim K1, K2 As Short
        Dim Pit1, Pin1, Pox1, Pox2, Pix1, Pin As Double
        Dim Hyx As Double
        Dim Yobj0, Xobj0 As Double
        Dim vign As Short
        Dim Avex, Avey, Avel As Double
        Dim Wt1 As Double
        Dim Ykeep, Xkeep As Double
        Dim NaN1, NaN4 As Short
        Dim ioutR As Short
        Dim Nray, Ngood As Object

        ' Clearing the error code first means that a normal exit reports 0, that a grid with no
        ' rays inside the pupil reports 1, and that the handler reports the wavelength index in
        ' progress.
        iSPDError = 0
        RayInterFace = 0
        NpupilDev = NpupilSPD
        ' Half the grid size gives the column count; CShort rounds, so an odd NpupilSPD of 11
        ' gives 6 columns.
        NaN1 = CShort(NpupilDev / 2)

        ' シェルのエラートラップを設定
        On Error GoTo errjp
        Nstop = ASTOP

        NR = SPDwaveNbr
        Nstep = 0
        MM = 1
        IMsave = 0

        ' Ytx is the pupil radius, either the stop's clear aperture or the scaled entrance-pupil
        ' height, and OptNNs is the grid pitch 2*Ytx/N; with Ytx = 5 and N = 10 the pitch is 1.
        If RayAiming = 1 Then
            Ytx = Clap(ASTOP)
            OptNNs = Ytx / (0.5 * NpupilDev)
        Else
            Ytx = SAY0 * EntPupilScale
            OptNNs = Ytx / (0.5 * NpupilDev)
        End If

        If RayAiming = 1 Then
        Else
            'Optimized for incidence in the plane orthogonal to image plane
            If AplanaticAiming = 1 And ObjNA > 0.1 Then
                OoPL = YcosLo
                RiPL = YcosUp
                Pox1 = XcosLo
                Hyx = XcosUp
                OptNN = (RiPL - OoPL) / NpupilDev
                Pox2 = (Hyx - Pox1) / NpupilDev
            End If
        End If

        k = 1
        Nspd = 0
        NaN4 = 0

        ' Starting half a pitch below -Ytx puts the first row at cell centre -Ytx + pitch/2; with
        ' Ytx 5 and pitch 1 the rows run -4.5, -3.5, ... 4.5.
        If RayAiming = 1 Then
            Yobj0 = -Ytx - OptNNs * 0.5
        Else
            If (AplanaticAiming = 0) Or (ObjNA <= 0.1) Then
                Yobj0 = -Ytx - OptNNs * 0.5
            Else
                Pin1 = OoPL - OptNN * 0.5
                Pix1 = -Pox2 * 0.5
            End If
        End If

        For i = 1 To NpupilDev

            If RayAiming = 1 Then
                Yobj0 = Yobj0 + OptNNs
                ' Each row restarts x at -pitch/2, so the first column lands at +pitch/2 and only
                ' the positive-x half of the pupil is sampled, with columns 0.5, 1.5, ... 4.5 in
                ' the example.
                Xobj0 = -OptNNs * 0.5
            Else
                'Optimized for incidence in the plane orthogonal to image plane
                If (AplanaticAiming = 0) Or (ObjNA <= 0.1) Then
                    Yobj0 = Yobj0 + OptNNs
                    Xobj0 = -OptNNs * 0.5
                Else
                    Pin1 = Pin1 + OptNN
                    Pix1 = -Pox2 * 0.5
                End If
            End If

            For j = 1 To NaN1
                If RayAiming = 1 Then
                    Xobj0 = Xobj0 + OptNNs
                    ' Leaving the row once x passes the radius skips columns that would always
                    ' fail the circle test below.
                    If Xobj0 > Ytx Then Exit For
                Else
                    If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                        Xobj0 = Xobj0 + OptNNs
                        If Xobj0 > Ytx Then Exit For
                    Else
                        Pix1 = Pix1 + Pox2
                        If Pix1 > Hyx Then Exit For
                        ' Avel becomes the third direction cosine sqrt(1 - L^2 - M^2); a negative
                        ' value means the cosine pair lies off the unit sphere, so the rest of the
                        ' row is dropped.
                        Avel = 1 - (System.Math.Pow(Pin1, 2) + System.Math.Pow(Pix1, 2))
                        If Avel < 0 Then Exit For
                        Avel = System.Math.Sqrt(Avel)

                        ' The sign follows the signed distance Th(0)+EntPupil, so that dividing by
                        ' Avel projects the ray direction onto the pupil plane at that distance,
                        ' offset by the object point.
                        If Th(0) + EntPupil < 0 Then
                            Avel = -Avel
                        End If
                        Yobj0 = (Th(0) + EntPupil) * (Pin1) / Avel + yobj
                        Xobj0 = (Th(0) + EntPupil) * (Pix1) / Avel + xobj
                    End If
                End If

                ' Only points inside the circle of radius Ytx are numbered; in the example (4.5,
                ' 4.5) lies at 6.36 and is skipped, while (4.5, 0.5) at 4.53 is kept.
                Avel = System.Math.Sqrt(Xobj0 * Xobj0 + Yobj0 * Yobj0)
                If Avel <= Ytx Then
                    Nspd = Nspd + 1

                    If RayAiming = 1 Then
                        ioutR = 0
                        ' Ykeep and Xkeep hold the grid point itself, and Yobj0 and Xobj0 are
                        ' replaced by the stop-aimed coordinates relative to the chief ray's plane
                        ' centre.
                        Ykeep = Yobj0
                        Xkeep = Xobj0

                        If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
                            RayStop(1, yobj, xobj, zobj, Ykeep, Xkeep, ioutR, IMsave)
                            Yobj0 = PlaneYe - PlaneYeCt
                            Xobj0 = PlaneXe - PlaneXeCt
                        Else
                            RayStopEasy(Ykeep, Xkeep, Yobj0, Xobj0, ioutR)
                        End If

                        ' SpdWV1 records, per in-pupil point, both the aimed and the grid
                        ' coordinates and the two trace error codes as they stood after aiming.
                        SpdWV1(Nspd, 1) = Yobj0
                        SpdWV1(Nspd, 2) = Xobj0
                        SpdWV1(Nspd, 3) = Ykeep
                        SpdWV1(Nspd, 4) = Xkeep
                        SpdWV1(Nspd, 5) = IERRAY(1)
                        SpdWV1(Nspd, 6) = IERRAY(2)
                    End If

                    ' Zero is written first so that a point later vignetted or failed still has a
                    ' defined entry before its error code overwrites it.
                    SpdMemory(Nspd, 0) = 0
                    IPupilMemory(Nspd) = 0
                    SPDtran(Nspd, k) = 0

                    Nstep = 1
                    Pit1 = 0
                    If RayAiming <> 1 Then
                        If IncidentTelecen = 1 Then
                            Pin = Yobj0
                        Else
                            Pin = Yobj0
                        End If
                    End If

                    ' A nonzero vignetting result marks the ray as failed with code -1 on both
                    ' IERRAY entries, and the trace is skipped.
                    vign = VigCheck(Ytx, yobj, Ykeep, Xkeep)
                    If vign <> 0 Then
                        IERRAY(1) = -1
                        IERRAY(2) = -1
                        Yobj0 = Ykeep
                        Xobj0 = Xkeep
                    Else
                        OPDcalFlag = 0

                        If RayAiming = 1 Then
                            ' When ioutR is 0, the trace uses the stop-aimed coordinates; a point
                            ' the stop aiming refused is not traced and keeps its error codes.
                            ' Yobj0 and Xobj0 are then reset to the grid point, so the stored
                            ' pupil data refers to the grid.
                            If ioutR = 0 Then
                                TSKEW_forOptim(k, Nstep, yobj, xobj, zobj, Yobj0, Xobj0, MM, IMsave)
                            End If
                            Yobj0 = Ykeep
                            Xobj0 = Xkeep
                        Else
                            TSKEW_forOptim(k, Nstep, yobj, xobj, zobj, Pin, Xobj0, MM, IMsave)
                        End If
                    End If

                    ' IERRAY(1) = 0 means the trace succeeded; DataMemory row Msurf and OPDval
                    ' then hold that ray's results.
                    If IERRAY(1) = 0 Then
                        NaN4 = NaN4 + 1
                        SpdMemory(Nspd, 0) = 0
                        SpdMemory(Nspd, 1) = Yobj0
                        SpdMemory(Nspd, 2) = Xobj0
                        ' Image offsets are taken relative to ChiefMemory, so columns 3 and 4
                        ' measure spread about the chief ray rather than absolute position.
                        SpdMemory(Nspd, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
                        SpdMemory(Nspd, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
                        SPDYsave(Nspd, k) = SpdMemory(Nspd, 3)
                        SPDXsave(Nspd, k) = SpdMemory(Nspd, 4)
                        ' OPD is scaled by 1000 and divided by the wavelength at WaveNbrV, not at
                        ' k; for example OPDval 0.0005 with WaveLen 0.5 gives 1.
                        SpdMemory(Nspd, 5) = OPDval * 1000 / WaveLen(WaveNbrV)
                        SpdMemory(Nspd, 6) = DataMemory(Msurf, 10)
                        SpdMemory(Nspd, 7) = DataMemory(Msurf, 11)
                        SpdMemory(Nspd, 8) = DataMemory(Msurf, 12)
                        PupilMemory(Nspd, 1) = Yobj0
                        PupilMemory(Nspd, 2) = Xobj0

                        ' Saved arrays are indexed by NaN4, the count of good rays, so they stay
                        ' packed, while SpdMemory is indexed by Nspd and keeps gaps for failed
                        ' points.
                        If NsaveFlg <> 0 Then
                            SaveSPDY(NsaveFlg, k, NaN4) = DataMemory(Msurf, 1)
                            SaveSPDX(NsaveFlg, k, NaN4) = DataMemory(Msurf, 2)
                            SaveSPDL(NsaveFlg, k, NaN4) = DataMemory(Msurf, 10)
                            SaveSPDK(NsaveFlg, k, NaN4) = DataMemory(Msurf, 11)
                            SaveSPDM(NsaveFlg, k, NaN4) = DataMemory(Msurf, 12)
                        End If
                    Else
                        ' A failed point stores its error code in column 0, and with VigEval = 1
                        ' the pupil map marks it -1 whatever the code was.
                        SpdMemory(Nspd, 0) = IERRAY(2)
                        IPupilMemory(Nspd) = IERRAY(2)
                        If VigEval = 1 Then
                            IPupilMemory(Nspd) = -1
                        End If
                        PupilMemory(Nspd, 1) = Yobj0
                        PupilMemory(Nspd, 2) = Xobj0
                    End If

                    SPDtran(Nspd, k) = SpdMemory(Nspd, 0)
                End If
            Next j
        Next i

        ' NiSave is written even when NsaveFlg is 0, so row 0 always receives the first-pass
        ' good-ray count.
        Nray = Nspd
        Ngood = NaN4
        NSPDsave(k) = Nspd
        NSPDtran(k) = NaN4
        NiSave(NsaveFlg, k) = NaN4
        ' With no grid point inside the pupil, the routine stops before any wavelength loop and
        ' returns a radius of 1E+15, which any real spot beats in a minimisation.
        If Nray <= 0 Then
            iSPDError = 1
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            SPDRout = 1.0E+15
            Exit Sub
        End If

        ' An iOptWave of 0 covers every wavelength 1 to Nwave; otherwise only that index is
        ' traced.
        If iOptWave = 0 Then
            K1 = 1
            K2 = Nwave
        Else
            K1 = iOptWave
            K2 = iOptWave
        End If

        ' Only index 0 of the spot totals is cleared here; per-wavelength entries keep whatever
        ' they held until StatSpdData2 runs for that k.
        SPDR(0) = 0.0
        SPDX(0) = 0.0
        SPDY(0) = 0.0
        Wt1 = 0
        For k = K1 To K2
            Wt1 = Wt1 + WaveWgt(k)
        Next k

        'wave loop
        For k = K1 To K2
            ' Stop aiming depends on wavelength, so the chief ray is re-aimed for each k before
            ' its grid is traced.
            If RayAiming = 1 Then
                Avex = 0
                Avey = 0
                ChiefWV_forOptimRay(yobj, xobj, zobj, k, Avex, Avey, IMsave)
            End If

            ' The grid is rebuilt from scratch for every wavelength with the same geometry as the
            ' first pass, so Nspd numbers the same points at every k.
            Nspd = 0
            NaN4 = 0

            If RayAiming = 1 Then
                Yobj0 = -Ytx - OptNNs * 0.5
            Else
                If (AplanaticAiming = 0) Or (ObjNA <= 0.1) Then
                    Yobj0 = -Ytx - OptNNs * 0.5
                Else
                    Pin1 = OoPL - OptNN * 0.5
                    Pix1 = -Pox2 * 0.5
                    Avel = System.Math.Sqrt(1 - (System.Math.Pow(Pin1, 2) + System.Math.Pow(Pix1, 2)))
                    If Th(0) + EntPupil < 0 Then
                        Avel = -Avel
                    End If
                    Yobj0 = (Th(0) + EntPupil) * (Pin1) / Avel + yobj
                    Xobj0 = (Th(0) + EntPupil) * (Pix1) / Avel + xobj
                End If
            End If

            For i = 1 To NpupilDev

                If RayAiming = 1 Then
                    Yobj0 = Yobj0 + OptNNs
                    Xobj0 = -OptNNs * 0.5
                Else
                    'Optimized for incidence in the plane orthogonal to image plane
                    If (AplanaticAiming = 0) Or (ObjNA <= 0.1) Then
                        Yobj0 = Yobj0 + OptNNs
                        Xobj0 = -OptNNs * 0.5
                    Else
                        Pin1 = Pin1 + OptNN
                        Pix1 = -Pox2 * 0.5
                    End If
                End If

                For j = 1 To NaN1
                    If RayAiming = 1 Then
                        Xobj0 = Xobj0 + OptNNs
                        If Xobj0 > Ytx Then Exit For
                    Else
                        If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                            Xobj0 = Xobj0 + OptNNs
                            If Xobj0 > Ytx Then Exit For
                        Else
                            Pix1 = Pix1 + Pox2
                            If Pix1 > Hyx Then Exit For
                            Avel = 1 - (System.Math.Pow(Pin1, 2) + System.Math.Pow(Pix1, 2))
                            If Avel < 0 Then Exit For
                            Avel = System.Math.Sqrt(Avel)

                            If Th(0) + EntPupil < 0 Then
                                Avel = -Avel
                            End If
                            Yobj0 = (Th(0) + EntPupil) * (Pin1) / Avel + yobj
                            Xobj0 = (Th(0) + EntPupil) * (Pix1) / Avel + xobj
                        End If
                    End If

                    Avel = System.Math.Sqrt(Xobj0 * Xobj0 + Yobj0 * Yobj0)
                    If Avel <= Ytx Then
                        Nspd = Nspd + 1

                        If RayAiming = 1 Then
                            ioutR = 0
                            Ykeep = Yobj0
                            Xkeep = Xobj0

                            If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
                                ' Unlike the first pass, which aims with wavelength 1, this pass
                                ' aims each point at the current wavelength k.
                                RayStop(k, yobj, xobj, zobj, Ykeep, Xkeep, ioutR, IMsave)
                                Yobj0 = PlaneYe - PlaneYeCt
                                Xobj0 = PlaneXe - PlaneXeCt
                            Else
                                RayStopEasy(Ykeep, Xkeep, Yobj0, Xobj0, ioutR)
                            End If

                            SpdWV1(Nspd, 1) = Yobj0
                            SpdWV1(Nspd, 2) = Xobj0
                            SpdWV1(Nspd, 3) = Ykeep
                            SpdWV1(Nspd, 4) = Xkeep
                            SpdWV1(Nspd, 5) = IERRAY(1)
                            SpdWV1(Nspd, 6) = IERRAY(2)
                        End If

                        SpdMemory(Nspd, 0) = 0
                        SPDtran(Nspd, k) = 0

                        Nstep = 1
                        Pit1 = 0
                        If RayAiming <> 1 Then
                            If IncidentTelecen = 1 Then
                                Pin = Yobj0
                            Else
                                Pin = Yobj0
                            End If
                        End If

                        vign = VigCheck(Ytx, yobj, Ykeep, Xkeep)
                        If vign <> 0 Then
                            IERRAY(1) = -1
                            IERRAY(2) = -1
                            Yobj0 = Ykeep
                            Xobj0 = Xkeep
                        Else
                            OPDcalFlag = 0
                            ' RayInterFace is zeroed only for the duration of each trace and then
                            ' restored, so the setting seen by other code is unchanged after a
                            ' successful trace.
                            tempRayInterFace = RayInterFace
                            RayInterFace = 0

                            If RayAiming = 1 Then
                                If ioutR = 0 Then
                                    TSKEW_forOptim(k, Nstep, yobj, xobj, zobj, Yobj0, Xobj0, MM, IMsave)
                                End If
                                Yobj0 = Ykeep
                                Xobj0 = Xkeep
                            Else
                                TSKEW_forOptim(k, Nstep, yobj, xobj, zobj, Pin, Xobj0, MM, IMsave)
                            End If
                            RayInterFace = tempRayInterFace
                        End If

                        ' This pass refreshes only the spot and save arrays; PupilMemory and
                        ' IPupilMemory keep the first-pass pupil map.
                        If IERRAY(1) = 0 Then
                            NaN4 = NaN4 + 1
                            SpdMemory(Nspd, 0) = 0
                            SpdMemory(Nspd, 1) = Yobj0
                            SpdMemory(Nspd, 2) = Xobj0
                            SpdMemory(Nspd, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
                            SpdMemory(Nspd, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
                            SPDYsave(Nspd, k) = SpdMemory(Nspd, 3)
                            SPDXsave(Nspd, k) = SpdMemory(Nspd, 4)
                            SpdMemory(Nspd, 5) = OPDval * 1000 / WaveLen(WaveNbrV)
                            SpdMemory(Nspd, 6) = DataMemory(Msurf, 10)
                            SpdMemory(Nspd, 7) = DataMemory(Msurf, 11)
                            SpdMemory(Nspd, 8) = DataMemory(Msurf, 12)

                            If NsaveFlg <> 0 Then
                                SaveSPDY(NsaveFlg, k, NaN4) = DataMemory(Msurf, 1)
                                SaveSPDX(NsaveFlg, k, NaN4) = DataMemory(Msurf, 2)
                                SaveSPDL(NsaveFlg, k, NaN4) = DataMemory(Msurf, 10)
                                SaveSPDK(NsaveFlg, k, NaN4) = DataMemory(Msurf, 11)
                                SaveSPDM(NsaveFlg, k, NaN4) = DataMemory(Msurf, 12)
                            End If
                        Else
                            SpdMemory(Nspd, 0) = IERRAY(2)
                        End If

                        SPDtran(Nspd, k) = SpdMemory(Nspd, 0)
                    End If
                Next j
            Next i

            ' The counts for this wavelength overwrite those of the first pass, and Npupili and
            ' Npupilii hold the in-pupil and good-ray totals per k.
            NiSave(NsaveFlg, k) = NaN4
            NSPDsave(k) = Nspd
            NSPDtran(k) = NaN4
            Nray = Nspd
            Ngood = NaN4
            Npupili(k) = Nray
            Npupilii(k) = Ngood
            ' StatSpdData2 receives the in-pupil count, not the good-ray count, together with the
            ' selected and current wavelength indices.
            StatSpdData2(iOptWave, k, Nray)
        Next k

        ' The result comes from the combined entry 0 when all wavelengths were traced, or from the
        ' single wavelength's own entry otherwise.
        If iOptWave = 0 Then
            SPDRout = SPDR(0)
            SPDXout = SPDX(0)
            SPDYout = SPDY(0)
        Else
            SPDRout = SPDR(iOptWave)
            SPDXout = SPDX(iOptWave)
            SPDYout = SPDY(iOptWave)
        End If
        ' Saving into slot NsaveFlg keeps the spot result of each stored configuration apart from
        ' the others.
        If NsaveFlg <> 0 Then
            SaveSPDR(NsaveFlg) = SPDRout
            SaveSPDRy(NsaveFlg) = SPDYout
            SaveSPDRx(NsaveFlg) = SPDXout
        End If

        Exit Sub

' The handler reports the wavelength index reached, restores the default cursor and closes file
' number 9 before showing a message.
errjp:
        iSPDError = k

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        FileClose(9)
        ' Visual Basic run-time error 76 means "path not found", and the message then shows the
        ' path held in tn1; any other error shows a generic message naming this routine.
        If Err.Number = 76 Then
            MsgBox("パスが見つかりません。" & vbNewLine & tn1, MsgBoxStyle.OkOnly, AppName)
        Else
            sNm = "予期しないエラーが発生しました--OptimSPDwide"
            MsgBox(sNm, MsgBoxStyle.OkOnly, AppName)
        End If
    End Sub

End Module
