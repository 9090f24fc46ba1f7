' Builds a spot diagram for one object point: it lays a square grid over the entrance pupil, keeps
' the points inside the pupil radius, traces each with ComAnalysis.TSKEW, and stores image offsets
' from the chief ray together with a status code in shared ComAnalysis arrays. Pupil points are
' spaced evenly in pupil coordinates, or evenly in direction cosines when aplanatic aiming is on
' and ObjNA exceeds 0.1. Wavelength 1 is traced first. Other wavelengths are traced again only if
' SPDwaveNbr selects them, or if it is 0, which means all. The shared pupil grid count is swapped
' in on entry and put back at the end.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Friend Class RoutG
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Only the non-negative X half of the pupil is sampled, since each inner loop starts one half
    ''' step above zero. Counts, plot state and wavelength-weighted averages are left in ComAnalysis
    ''' for the plot routines called at the end.
    ''' </summary>
    Private Sub SPDplotAplanatic()

        Dim i, PolAngle, R As Short
        Dim DELran, XYD, ZZI As Double
        Dim EntrY, theta, Xav, Yav, Zav, XYslope, Xslope, Yslope As Double
        Dim Rad As Double
        Dim minrad As Short
        Dim K, J, L, savNpupil As Short
        Dim XNOW, YNOW As Double
        Dim Xi As Double
        Dim KK As Short

        Dim KNT As Short
        Dim savGRIDrayFlag As Short = Nothing

        Dim Jmin As Short
        Dim Jmax As Short
        Dim Lwork As Short
        Dim FieldMaxY, FieldMinY As Double
        Dim FieldMaxX, FieldMinX As Double
        Dim FieldFractY, FieldFractX As Double
        Dim KNT2 As Short

        Dim YcosLow, YcosUpp, XcosLow, XcosUpp As Double
        Dim deltYcos, deltXcos As Double
        Dim YREFap, XREFap As Double

        savGRIDrayFlag = 0
        ' RayInterFace is 0 while wavelength 1 is traced and is set to 2 before returning.
        ComAnalysis.RayInterFace = 0

        ' The general pupil grid count is saved so the spot grid size NpupilSPD can be used here.
        ' It is restored at the end. minrad is the column limit of the half pupil; the Short
        ' conversion rounds half to even, so 21 gives 10 and 23 gives 12.
        savNpupil = ComAnalysis.NpupilDev
        ComAnalysis.NpupilDev = ComAnalysis.NpupilSPD
        minrad = ComAnalysis.NpupilDev / 2

        If ComAnalysis.Language = "ENG" Then
            Me.Text = "Spot Diagram"
        Else
            Me.Text = "スポットダイアグラム"
        End If

        Cursor.Current = Cursors.WaitCursor

        ' INDEXofVIGSET becomes the first of the five vignetting slots whose object height equals
        ' the current one. It stays 0 when vignetting evaluation is off, when the object height is
        ' zero, or when no slot matches.
        ComAnalysis.INDEXofVIGSET = 0
        If (ComAnalysis.VigEval = 1) Then
            For K = 1 To 5
                If (DEFINI.RayObjYV <> 0 And ComAnalysis.VigObjV(K) = DEFINI.RayObjYV) Then
                    ComAnalysis.INDEXofVIGSET = K
                    Exit For
                End If
            Next K
        End If
        ' Object coordinates are scaled by SCY0. EntrY and Xav also offset the aimed pupil points
        ' in aplanatic mode.
        EntrY = DEFINI.RayObjYV * ComAnalysis.SCY0
        Xav = DEFINI.RayObjXV * ComAnalysis.SCY0
        Zav = DEFINI.RayObjZV * ComAnalysis.SCY0
        DEFINI.Nstop = ComAnalysis.ASTOP
        J = ComAnalysis.SPDwaveNbr
        Jmax = 0
        Jmin = 1
        L = 0

        ' The telecentric test does not change the result. Entr comes from SAY1 when the stop is
        ' surface 0 and from SAY0 otherwise, times EntPupilScale. EntrDelta splits the diameter
        ' into NpupilDev steps; for example, Entr = 5 with 20 steps gives 0.5.
        If ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP = 0 Then
            Entr = ComAnalysis.SAY1 * ComAnalysis.EntPupilScale
            EntrDelta = Entr / (0.5 * ComAnalysis.NpupilDev)
        ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP <> 0 Then
            Entr = ComAnalysis.SAY0 * ComAnalysis.EntPupilScale
            EntrDelta = Entr / (0.5 * ComAnalysis.NpupilDev)
        ElseIf ComAnalysis.ASTOP = 0 Then
            Entr = ComAnalysis.SAY1 * ComAnalysis.EntPupilScale
            EntrDelta = Entr / (0.5 * ComAnalysis.NpupilDev)
        Else
            Entr = ComAnalysis.SAY0 * ComAnalysis.EntPupilScale
            EntrDelta = Entr / (0.5 * ComAnalysis.NpupilDev)
        End If

        ' In aplanatic mode the grid is spaced in direction cosines. Each cosine range is split
        ' into NpupilDev steps.
        If (ComAnalysis.AplanaticAiming = 1) And (ComAnalysis.ObjNA > 0.1) Then

            YcosLow = ComAnalysis.YcosLo
            YcosUpp = ComAnalysis.YcosUp
            XcosLow = ComAnalysis.XcosLo
            XcosUpp = ComAnalysis.XcosUp
            deltYcos = (YcosUpp - YcosLow) / ComAnalysis.NpupilDev
            deltXcos = (XcosUpp - XcosLow) / ComAnalysis.NpupilDev
        End If

        iWave = 1
        K = 0
        KK = 0
        ' Each start value is half a step below the first cell so the first increment lands on a
        ' cell centre. With Entr = 5 and a step of 0.5, rows run from -4.75 to 4.75.
        If (ComAnalysis.AplanaticAiming = 0) Or (ComAnalysis.ObjNA <= 0.1) Then
            yref = -Entr - EntrDelta * 0.5
        Else
            YREFap = YcosLow - deltYcos * 0.5
            XREFap = -deltXcos * 0.5

        End If

        ' Each outer pass is one pupil row in Y. The column start is reset to half a step below
        ' zero, so the first column lies at +half step.
        For KNT = 1 To ComAnalysis.NpupilDev
            If (ComAnalysis.AplanaticAiming = 0) Or (ComAnalysis.ObjNA <= 0.1) Then
                yref = yref + EntrDelta
                xref = -EntrDelta * 0.5
            Else
                YREFap = YREFap + deltYcos
                XREFap = -deltXcos * 0.5
            End If
            For KNT2 = 1 To minrad
                If (ComAnalysis.AplanaticAiming = 0) Or (ComAnalysis.ObjNA <= 0.1) Then
                    xref = xref + EntrDelta
                    ' Columns stop once X passes the pupil radius, or in aplanatic mode once the X
                    ' cosine passes XcosUpp.
                    If (Xref > Entr) Then Exit For
                Else
                    XREFap = XREFap + deltXcos
                    If (XREFap > XcosUpp) Then Exit For

                    ' XNOW is the third direction cosine, sqrt(1 - L² - M²). A negative value
                    ' means the cosine pair is not a real direction, and the rest of the row is
                    ' skipped.
                    XNOW = 1.0 - (YREFap ^ 2 + XREFap ^ 2)
                    If (XNOW < 0.0#) Then
                        Exit For
                    Else
                        XNOW = Math.Sqrt(XNOW)
                        ' The sign follows the object-to-pupil distance Th(0) + EntPupil, so the
                        ' ratio below lands on the same side of the axis as the direction.
                        If (DEFINI.Th(0) + ComAnalysis.EntPupil < 0.0) Then XNOW = -XNOW
                        ' The direction is projected onto the pupil plane at that distance and
                        ' shifted by the object position. For example, a distance of 10 with L =
                        ' 0.3 and M = 0 gives 10·0.3/0.954 ≈ 3.14 plus EntrY.
                        yref = (DEFINI.Th(0) + ComAnalysis.EntPupil) * YREFap / XNOW + EntrY
                        xref = (DEFINI.Th(0) + ComAnalysis.EntPupil) * XREFap / XNOW + Xav
                    End If
                End If


                ' Only points whose radius from the origin is at most Entr become rays. K counts
                ' these points, and KK counts those traced without error.
                YNOW = Math.Sqrt(xref * xref + yref * yref)
                If (YNOW <= Entr) Then
                    K = K + 1
                    ComAnalysis.SpdMemory(K, 0) = 0
                    ComAnalysis.IPupilMemory(K) = 0
                    ComAnalysis.SPDtran(K, iWave) = 0
                    Jmax = 1
                    Lwork = 0

                    If ComAnalysis.IncidentTelecen = 1 Then
                        theta = yref
                    Else
                        theta = yref
                    End If

                    ComAnalysis.OPDcalFlag = 0
                    ' A nonzero VigCheck result marks the ray as vignetted with status -1, and no
                    ' trace is run. Otherwise TSKEW traces it and sets IERRAY.
                    If NMinterface.VigCheck(Entr, EntrY, yref, xref) <> 0 Then
                        ComAnalysis.IERRAY(1) = -1
                        ComAnalysis.IERRAY(2) = -1
                    Else

                        Call ComAnalysis.TSKEW(iWave, Jmax, EntrY, Xav, Zav, theta, Xref, Jmin, L)

                    End If

                    If ComAnalysis.IERRAY(1) = 0 Then
                        KK = KK + 1
                        ComAnalysis.SpdMemory(K, 0) = 0
                        ComAnalysis.SpdMemory(K, 1) = yref
                        ComAnalysis.SpdMemory(K, 2) = xref
                        ' Image coordinates at surface Msurf are stored relative to the chief ray.
                        ' They are copied into the per-wavelength save arrays.
                        ComAnalysis.SpdMemory(K, 3) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                        ComAnalysis.SpdMemory(K, 4) = DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
                        ComAnalysis.SPDYsave(K, iWave) = ComAnalysis.SpdMemory(K, 3)
                        ComAnalysis.SPDXsave(K, iWave) = ComAnalysis.SpdMemory(K, 4)
                        ' OPDval is multiplied by 1000 and divided by the wavelength of WaveNbrV,
                        ' not of iWave. Columns 6–8 copy DataMemory columns 10–12 at Msurf.
                        ComAnalysis.SpdMemory(K, 5) = ComAnalysis.OPDval * 1000.0# / ComAnalysis.WaveLen(DEFINI.WaveNbrV)
                        ComAnalysis.SpdMemory(K, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                        ComAnalysis.SpdMemory(K, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                        ComAnalysis.SpdMemory(K, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)
                        ComAnalysis.PupilMemory(K, 1) = yref
                        ComAnalysis.PupilMemory(K, 2) = xref

                    Else
                        ' A failed ray keeps its error code in column 0 and the pupil memory, so
                        ' the plots can tell it apart from good rays. Its pupil position is still
                        ' recorded.
                        ComAnalysis.SpdMemory(K, 0) = ComAnalysis.IERRAY(2)
                        ComAnalysis.IPupilMemory(K) = ComAnalysis.IERRAY(2)
                        ComAnalysis.PupilMemory(K, 1) = yref
                        ComAnalysis.PupilMemory(K, 2) = xref
                    End If
                    ComAnalysis.SPDtran(K, iWave) = ComAnalysis.SpdMemory(K, 0)

                End If

            Next KNT2

        Next KNT

        ' Wavelength 1 counts are stored at index 1. The pupil counts Npupili and Npupilii are
        ' written here.
        Nspdi = K
        Nspdii = KK
        ComAnalysis.NSPDsave(iWave) = K
        ComAnalysis.NSPDtran(iWave) = KK
        ComAnalysis.Npupili(1) = Nspdi
        ComAnalysis.Npupilii(1) = Nspdii

        ' Pupil placement for the pupil plot: telecentric with stop 0 shifts by EntrY, and any
        ' nonzero stop uses EntPupil and PlaneYeCt. Non-telecentric with stop 0 leaves both at
        ' zero.
        ComAnalysis.PupilPosition = 0.0#
        ComAnalysis.PupilShift = 0.0#

        If ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP = 0 Then
            ComAnalysis.PupilShift = EntrY
        ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP <> 0 Then
            ComAnalysis.PupilPosition = ComAnalysis.EntPupil
            ComAnalysis.PupilShift = ComAnalysis.PlaneYeCt
        ElseIf ComAnalysis.ASTOP <> 0 Then
            ComAnalysis.PupilPosition = ComAnalysis.EntPupil
            ComAnalysis.PupilShift = ComAnalysis.PlaneYeCt
        End If
        ComAnalysis.PupilRadius = Entr

        If ComAnalysis.SPDwaveNbr = 1 Then
            PlotSPDbase()
        End If

        StatSpdData()

        ' SPDwaveNbr = 0 selects all Nwave wavelengths; any other value selects only that
        ' wavelength.
        If ComAnalysis.SPDwaveNbr = 0 Then
            iwStart = 1
            iwEnd = DEFINI.Nwave
        Else
            iwStart = ComAnalysis.SPDwaveNbr
            iwEnd = ComAnalysis.SPDwaveNbr
        End If

        ComAnalysis.SPDR(0) = 0.0#
        ComAnalysis.SPDX(0) = 0.0#
        ComAnalysis.SPDY(0) = 0.0#

        Dim SumWgt As Double = 0.0#

        ' Weights of the selected wavelengths are summed to normalise the averages at index 0. For
        ' example, weights 1, 2, 1 give wavelength 1 a share of 0.25.
        For iWave = iwStart To iwEnd
            SumWgt = SumWgt + ComAnalysis.WaveWgt(iWave)
        Next iWave

        For iWave = iwStart To iwEnd
            ' Wavelength 1 was already traced above, so it is not traced again. Here it is only
            ' plotted if it was selected alone, and its weighted RMS values are added into index
            ' 0.
            If iWave = 1 Then
                If ComAnalysis.SPDwaveNbr = 1 Then
                    PlotSPDdata()
                End If
                ComAnalysis.SPDR(0) = ComAnalysis.SPDR(0) + ComAnalysis.SPDR(iWave) * ComAnalysis.WaveWgt(iWave) / SumWgt
                ComAnalysis.SPDX(0) = ComAnalysis.SPDX(0) + ComAnalysis.SPDX(iWave) * ComAnalysis.WaveWgt(iWave) / SumWgt
                ComAnalysis.SPDY(0) = ComAnalysis.SPDY(0) + ComAnalysis.SPDY(iWave) * ComAnalysis.WaveWgt(iWave) / SumWgt
            ElseIf iWave = ComAnalysis.SPDwaveNbr Or ComAnalysis.SPDwaveNbr = 0 Then


                ' Retrace for another selected wavelength uses the same grid rules as the first
                ' pass. PupilMemory and IPupilMemory are written only in the first pass, so the
                ' pupil plot shows wavelength 1.
                K = 0
                KK = 0
                If (ComAnalysis.AplanaticAiming = 0) Or (ComAnalysis.ObjNA <= 0.1) Then
                    yref = -Entr - EntrDelta * 0.5
                Else
                    YREFap = YcosLow - deltYcos * 0.5
                    XREFap = -deltXcos * 0.5
                    XNOW = Math.Sqrt(1.0 - (YREFap ^ 2 + XREFap ^ 2))
                    If (DEFINI.Th(0) + ComAnalysis.EntPupil < 0.0) Then XNOW = -XNOW
                    yref = (DEFINI.Th(0) + ComAnalysis.EntPupil) * YREFap / XNOW + EntrY
                    xref = (DEFINI.Th(0) + ComAnalysis.EntPupil) * XREFap / XNOW + Xav
                End If

                For KNT = 1 To ComAnalysis.NpupilDev
                    If (ComAnalysis.AplanaticAiming = 0) Or (ComAnalysis.ObjNA <= 0.1) Then
                        yref = yref + EntrDelta
                        xref = -EntrDelta * 0.5
                    Else
                        YREFap = YREFap + deltYcos
                        XREFap = -deltXcos * 0.5
                    End If
                    For KNT2 = 1 To minrad
                        If (ComAnalysis.AplanaticAiming = 0) Or (ComAnalysis.ObjNA <= 0.1) Then
                            xref = xref + EntrDelta
                            If (Xref > Entr) Then Exit For
                        Else
                            XREFap = XREFap + deltXcos
                            If (XREFap > XcosUpp) Then Exit For

                            XNOW = 1.0 - (YREFap ^ 2 + XREFap ^ 2)
                            If (XNOW < 0.0#) Then
                                Exit For
                            Else
                                XNOW = Math.Sqrt(XNOW)
                                If (DEFINI.Th(0) + ComAnalysis.EntPupil < 0.0) Then XNOW = -XNOW
                                yref = (DEFINI.Th(0) + ComAnalysis.EntPupil) * YREFap / XNOW + EntrY
                                xref = (DEFINI.Th(0) + ComAnalysis.EntPupil) * XREFap / XNOW + Xav
                            End If
                        End If


                        YNOW = Math.Sqrt(xref * xref + yref * yref)
                        If YNOW <= Entr Then
                            K = K + 1

                            ComAnalysis.SpdMemory(K, 0) = 0
                            ComAnalysis.SPDtran(K, iWave) = 0

                            Jmax = 1
                            Lwork = 0

                            If ComAnalysis.IncidentTelecen = 1 Then
                                theta = yref
                            Else
                                theta = yref
                            End If

                            ComAnalysis.OPDcalFlag = 0
                            If NMinterface.VigCheck(Entr, EntrY, yref, xref) <> 0 Then
                                ComAnalysis.IERRAY(1) = -1
                                ComAnalysis.IERRAY(2) = -1
                                ' The retrace stores pupil coordinates for vignetted rays as well.
                                ComAnalysis.SpdMemory(K, 1) = yref
                                ComAnalysis.SpdMemory(K, 2) = xref
                            Else

                                ' RayInterFace is forced to 0 around each trace and then restored
                                ' from tempRayInterFace.
                                ComAnalysis.tempRayInterFace = ComAnalysis.RayInterFace
                                ComAnalysis.RayInterFace = 0

                                Call ComAnalysis.TSKEW(iWave, Jmax, EntrY, Xav, Zav, theta, Xref, Jmin, L)

                                ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace


                            End If
                            If ComAnalysis.IERRAY(1) = 0 Then
                                KK = KK + 1
                                ComAnalysis.SpdMemory(K, 0) = 0
                                ComAnalysis.SpdMemory(K, 1) = yref
                                ComAnalysis.SpdMemory(K, 2) = xref
                                ComAnalysis.SpdMemory(K, 3) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                                ComAnalysis.SpdMemory(K, 4) = DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
                                ComAnalysis.SPDYsave(K, iWave) = ComAnalysis.SpdMemory(K, 3)
                                ComAnalysis.SPDXsave(K, iWave) = ComAnalysis.SpdMemory(K, 4)
                                ComAnalysis.SpdMemory(K, 5) = ComAnalysis.OPDval * 1000.0# / ComAnalysis.WaveLen(DEFINI.WaveNbrV)
                                ComAnalysis.SpdMemory(K, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                                ComAnalysis.SpdMemory(K, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                                ComAnalysis.SpdMemory(K, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)

                            Else
                                ComAnalysis.SpdMemory(K, 0) = ComAnalysis.IERRAY(2)
                            End If
                            ComAnalysis.SPDtran(K, iWave) = ComAnalysis.SpdMemory(K, 0)

                        End If

                    Next KNT2

                Next KNT

                ' Counts are stored per wavelength and statistics are recomputed. With a single
                ' selected wavelength the spot plot is redrawn here.
                Nspdi = K
                Nspdii = KK
                ComAnalysis.NSPDsave(iWave) = K
                ComAnalysis.NSPDtran(iWave) = KK
                ComAnalysis.Npupili(iWave) = Nspdi
                ComAnalysis.Npupilii(iWave) = Nspdii
                StatSpdData()
                If ComAnalysis.SPDwaveNbr <> 0 Then
                    PlotSPDbase()
                    PlotSPDdata()
                End If
            Else
                ComAnalysis.Npupili(iWave) = 0
                ComAnalysis.Npupilii(iWave) = 0
            End If

        Next iWave



        ' In all-wavelength mode the base is drawn once. iWave is a class field, and it is set
        ' before each PlotSPDdata call.
        If ComAnalysis.SPDwaveNbr = 0 Then
            PlotSPDbase()
            For iWave = 1 To DEFINI.Nwave
                PlotSPDdata()
            Next iWave
        End If

        PlotStatSpd()

        Dim pudmin, pudmax, dummy, DUM1, DUM2 As Double

        ' pudmin and pudmax are passed from the pupil base plot to the pupil data plot.
        PlotPupilBase(pudmin, pudmax)

        PlotPupildata(pudmin, pudmax)

        Cursor.Current = Cursors.Default
        ' RayInterFace is set to 2 and NpupilDev is put back so later analyses use their own grid
        ' size.
        ComAnalysis.RayInterFace = 2
        ComAnalysis.NpupilDev = savNpupil

        Cursor.Current = Cursors.Default

    End Sub


End Class
