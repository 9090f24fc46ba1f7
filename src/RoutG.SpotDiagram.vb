' Builds a spot diagram by tracing a square grid of rays through a circular entrance pupil for one
' wavelength or for all of them. Each ray's pupil point, its image-plane offset from the chief
' ray, a scaled optical path difference and three further surface values go into the shared
' SpdMemory table. Wavelength 1 is always traced first, before the base plot and the statistics
' are drawn. Each other selected wavelength is then retraced over the same grid, and its
' statistics are folded into weight-averaged totals at index 0. ComAnalysis.NpupilDev is swapped
' for the spot-diagram grid size and put back on both the normal exit and the error exit.
Option Strict Off
Option Explicit On
Partial Friend Class RoutG
	Inherits System.Windows.Forms.Form

    Private Sub SPDplot()
        Dim FstartB, FendB, Sfl, delf, work, sumWgt, bxref, [byref] As Double
        Dim IRay, KK, SaveNpupilDev, ii, NextIXRef, NextIYRef, NextI, NextJ, jj As Short
        Dim FoldS As String
        KK = 0
        '#############################################################################################
        ComAnalysis.RayInterFace = 0
        SaveNpupilDev = ComAnalysis.NpupilDev
        ComAnalysis.NpupilDev = ComAnalysis.NpupilSPD
        '#############################################################################################

        On Error GoTo Err_Renamed

        If ComAnalysis.Language = "ENG" Then
            Me.Text = "Spot Diagram"
        Else
            Me.Text = "スポットダイアグラム"
        End If

        ' The OutP and OutQ controls stay hidden while the diagram draws, and a wait cursor covers
        ' the long trace.
        OutP.Visible = False
        OutQ.Visible = False
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        '####################################################################################################
        'Compute specified wavelength ray spot
        FstartB = DEFINI.RayObjYV * ComAnalysis.SCY0
        ' The three field inputs are all scaled by the same factor SCY0 before they are passed to
        ' every TSKEW call.
        Sfl = DEFINI.RayObjXV * ComAnalysis.SCY0
        delf = DEFINI.RayObjZV * ComAnalysis.SCY0

        DEFINI.Nstop = ComAnalysis.ASTOP
        IRay = ComAnalysis.SPDwaveNbr

        NextI = 0
        NextIXRef = 1
        NextIYRef = 0
        ' The pupil radius comes from SAY1 when ASTOP is 0 and from SAY0 otherwise, whatever the
        ' telecentric flag is. The grid step is the radius divided by half of NpupilDev. For
        ' example, Entr=10 and NpupilDev=20 give EntrDelta=1.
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

        '-------------------------
        iWave = 1 : ii = 0 : jj = 0

        ' Each coordinate is raised by one step before use, so rows start half a step inside the
        ' edge. With Entr=10 and step 1, y runs -9.5, -8.5 … 10.5, and the circle test drops 10.5.
        yref = -Entr - EntrDelta * 0.5
        While yref <= Entr
            yref = yref + EntrDelta
            ' x starts at +EntrDelta/2, so only x>0 pupil points are sampled, for example 0.5, 1.5
            ' … 9.5.
            xref = -EntrDelta * 0.5
            While xref <= Entr
                xref = xref + EntrDelta
                work = Math.Sqrt(xref * xref + yref * yref)
                ' Rows are numbered in scan order. Later wavelength passes walk the same grid in
                ' the same order, so a given ii refers to the same pupil point every time.
                If work <= Entr Then
                    ii = ii + 1
                    ' Column 0 is cleared first, so that 0 marks a good ray and any error code
                    ' written below marks a failed one.
                    ComAnalysis.SpdMemory(ii, 0) = 0.0#
                    ComAnalysis.IPupilMemory(ii) = 0
                    NextI = 1 : NextJ = 0

                    If ComAnalysis.IncidentTelecen = 1 Then
                        [byref] = yref
                    Else
                        [byref] = yref
                    End If

                    ' The current RayInterFace is saved and forced to 0 for the TSKEW call, then
                    ' restored straight after it, so the trace itself always runs in mode 0.
                    ComAnalysis.OPDcalFlag = 0
                    ComAnalysis.tempRayInterFace = ComAnalysis.RayInterFace
                    ComAnalysis.RayInterFace = 0

                    ' TSKEW traces one ray for wavelength iWave from the field point (FstartB,
                    ' Sfl, delf) through pupil point (yref, xref). Its results are read back from
                    ' IERRAY, DataMemory, ChiefMemory and OPDval.
                    ComAnalysis.TSKEW(iWave, NextI, FstartB, Sfl, delf, [byref], xref, NextIXRef, NextIYRef)

                    ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace

                    ' IERRAY(1)=0 means the ray got through. Columns 3 and 4 are its offset from
                    ' the chief ray at surface Msurf. Column 5 is OPDval*1000 divided by the
                    ' wavelength at index WaveNbrV.
                    If ComAnalysis.IERRAY(1) = 0 Then
                        jj = jj + 1

                        ComAnalysis.SpdMemory(ii, 1) = yref
                        ComAnalysis.SpdMemory(ii, 2) = xref
                        ComAnalysis.SpdMemory(ii, 3) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                        ComAnalysis.SpdMemory(ii, 4) = DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
                        ComAnalysis.SpdMemory(ii, 5) = ComAnalysis.OPDval * 1000.0 / ComAnalysis.WaveLen(DEFINI.WaveNbrV)
                        ComAnalysis.SpdMemory(ii, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                        ComAnalysis.SpdMemory(ii, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                        ComAnalysis.SpdMemory(ii, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)

                        ComAnalysis.PupilMemory(ii, 1) = yref
                        ComAnalysis.PupilMemory(ii, 2) = xref
                    Else
                        ' A failed ray keeps its error code in column 0 and in IPupilMemory. Its
                        ' pupil point is still stored, so the pupil plot can show where failures
                        ' occur.
                        ComAnalysis.SpdMemory(ii, 0) = ComAnalysis.IERRAY(2)
                        ComAnalysis.IPupilMemory(ii) = ComAnalysis.IERRAY(2)

                        ComAnalysis.PupilMemory(ii, 1) = yref
                        ComAnalysis.PupilMemory(ii, 2) = xref
                    End If
                End If
            End While
        End While
        ' The counts from the first pass are stored under wavelength index 1.
        Nspdi = ii
        Nspdii = jj
        ComAnalysis.Npupili(1) = Nspdi
        ComAnalysis.Npupilii(1) = Nspdii
        '#############################################################
        ComAnalysis.PupilPosition = 0.0#
        ComAnalysis.PupilShift = 0.0#
        ' A telecentric system with ASTOP 0 shifts the pupil plot by the field height FstartB. Any
        ' nonzero ASTOP uses EntPupil and PlaneYeCt. A non-telecentric system with ASTOP 0 keeps
        ' both values at zero.
        If ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP = 0 Then
            ComAnalysis.PupilShift = FstartB
        ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP <> 0 Then
            ComAnalysis.PupilPosition = ComAnalysis.EntPupil
            ComAnalysis.PupilShift = ComAnalysis.PlaneYeCt
        ElseIf ComAnalysis.ASTOP <> 0 Then
            ComAnalysis.PupilPosition = ComAnalysis.EntPupil
            ComAnalysis.PupilShift = ComAnalysis.PlaneYeCt
        End If
        ComAnalysis.PupilRadius = Entr
        PlotSPDbase()

        ' StatSpdData runs on the wavelength-1 rows still in SpdMemory, before any other pass
        ' overwrites them.
        Call StatSpdData()

        ' An SPDwaveNbr of 0 selects every wavelength from 1 to Nwave. Any other value selects
        ' only that one wavelength.
        If ComAnalysis.SPDwaveNbr = 0 Then
            iwStart = 1 : iwEnd = DEFINI.Nwave
        Else
            iwStart = ComAnalysis.SPDwaveNbr : iwEnd = ComAnalysis.SPDwaveNbr
        End If

        ' Index 0 collects the weight-averaged statistics. With weights 1, 2, 1 the sum is 4, so
        ' wavelength 2 counts for half of the result.
        ComAnalysis.SPDR(0) = 0.0#
        ComAnalysis.SPDX(0) = 0.0#
        ComAnalysis.SPDY(0) = 0.0#
        sumWgt = 0.0#
        For iWave = iwStart To iwEnd
            sumWgt = sumWgt + ComAnalysis.WaveWgt(iWave)
        Next iWave
        For iWave = iwStart To iwEnd
            ' Wavelength 1 reuses the first pass instead of retracing, and it is drawn only when
            ' it is the chosen wavelength or all wavelengths are chosen.
            If iWave = 1 Then
                If ComAnalysis.SPDwaveNbr = 1 Or ComAnalysis.SPDwaveNbr = 0 Then
                    PlotSPDdata()
                End If
                ComAnalysis.SPDR(0) = ComAnalysis.SPDR(0) + ComAnalysis.SPDR(iWave) * ComAnalysis.WaveWgt(iWave) / sumWgt
                ComAnalysis.SPDX(0) = ComAnalysis.SPDX(0) + ComAnalysis.SPDX(iWave) * ComAnalysis.WaveWgt(iWave) / sumWgt
                ComAnalysis.SPDY(0) = ComAnalysis.SPDY(0) + ComAnalysis.SPDY(iWave) * ComAnalysis.WaveWgt(iWave) / sumWgt
            ElseIf iWave = ComAnalysis.SPDwaveNbr Or ComAnalysis.SPDwaveNbr = 0 Then

                ' Each other wavelength retraces the same grid and overwrites SpdMemory row by
                ' row. PupilMemory and IPupilMemory are not written here, so the pupil plot keeps
                ' the data from wavelength 1.
                ii = 0 : jj = 0

                yref = -Entr - EntrDelta * 0.5
                While yref <= Entr
                    yref = yref + EntrDelta
                    xref = -EntrDelta * 0.5
                    While xref <= Entr
                        xref = xref + EntrDelta
                        work = Math.Sqrt(xref * xref + yref * yref)
                        If work <= Entr Then

                            ii = ii + 1
                            ComAnalysis.SpdMemory(ii, 0) = 0.0#
                            NextI = 1 : NextJ = 0

                            If ComAnalysis.IncidentTelecen = 1 Then
                                [byref] = yref
                            Else
                                [byref] = yref
                            End If

                            ComAnalysis.OPDcalFlag = 0
                            ComAnalysis.tempRayInterFace = ComAnalysis.RayInterFace
                            ComAnalysis.RayInterFace = 0

                            ComAnalysis.TSKEW(iWave, NextI, FstartB, Sfl, delf, [byref], xref, NextIXRef, NextIYRef)

                            ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace

                            If ComAnalysis.IERRAY(1) = 0 Then
                                jj = jj + 1

                                ComAnalysis.SpdMemory(ii, 1) = yref
                                ComAnalysis.SpdMemory(ii, 2) = xref
                                ComAnalysis.SpdMemory(ii, 3) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                                ComAnalysis.SpdMemory(ii, 4) = DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
                                ComAnalysis.SpdMemory(ii, 5) = ComAnalysis.OPDval * 1000.0 / ComAnalysis.WaveLen(DEFINI.WaveNbrV)
                                ComAnalysis.SpdMemory(ii, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                                ComAnalysis.SpdMemory(ii, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                                ComAnalysis.SpdMemory(ii, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)
                            Else
                                ComAnalysis.SpdMemory(ii, 0) = ComAnalysis.IERRAY(2)
                            End If
                        End If
                    End While
                End While
                Nspdi = ii
                Nspdii = jj
                ComAnalysis.Npupili(iWave) = Nspdi
                ComAnalysis.Npupilii(iWave) = Nspdii
                StatSpdData()
                ComAnalysis.SPDR(0) = ComAnalysis.SPDR(0) + ComAnalysis.SPDR(iWave) * ComAnalysis.WaveWgt(iWave) / sumWgt
                ComAnalysis.SPDX(0) = ComAnalysis.SPDX(0) + ComAnalysis.SPDX(iWave) * ComAnalysis.WaveWgt(iWave) / sumWgt
                ComAnalysis.SPDY(0) = ComAnalysis.SPDY(0) + ComAnalysis.SPDY(iWave) * ComAnalysis.WaveWgt(iWave) / sumWgt
                PlotSPDdata()
            Else
                ' Zero counts record that this wavelength was not traced.
                ComAnalysis.Npupili(iWave) = 0
                ComAnalysis.Npupilii(iWave) = 0
            End If
        Next iWave


        ' The overall statistics are drawn after every wavelength has added its share to index 0.
        Call PlotStatSpd()

        Call PlotPupilBase(FendB, bxref)
        Call PlotPupildata(FendB, bxref)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' Both exits leave RayInterFace at 2 rather than at the value it had on entry, and both
        ' put back the saved NpupilDev.
        ComAnalysis.RayInterFace = 2

        ComAnalysis.NpupilDev = SaveNpupilDev

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' On error the cursor and the shared settings are reset and file 9 is closed. Error 76 shows a
' path-not-found message along with FoldS, and any other error shows a generic message naming this
' procedure.
Err_Renamed:

        ComAnalysis.RayInterFace = 2
        ComAnalysis.NpupilDev = SaveNpupilDev
        KK = iWave

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        FileClose(9)

        If Err().Number = 76 Then
            MsgBox("パスが見つかりません。" & ControlChars.CrLf & FoldS, MsgBoxStyle.OkOnly, DEFINI.AppName)
        Else
            Dim Msg As String = "予期しないエラーが発生しました--SPDplot"
            MsgBox(Msg, MsgBoxStyle.OkOnly, DEFINI.AppName)
        End If
    End Sub

	
End Class
