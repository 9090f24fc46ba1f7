' Computes a point spread intensity by tracing a square grid of pupil rays for each selected
' wavelength and summing their unit phasors at a grid of image offsets. The routine picks its path
' from RayInterFace and sizes the pupil and plot arrays. It traces the positive-x half of the
' pupil through TSKEW and stores each surviving ray in SpdMemory and OpdMemory. It then either
' hands wavelength k to PSPin_FFT2 or evaluates intensities directly through CalcOpd. The direct
' path writes coordinates into Xdatb and Xdata and weighted intensities into Ydata, summed over
' wavelengths at fixed indices, and Pspread_MTF follows unless RayInterFace is 5 or 51.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Math
Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Results leave through shared fields: Nspdi and Nspdii per wavelength, the pupil maps, and
    ''' for the direct path Xdatb, Xdata, Ydata and NOBS. An early Exit Sub on a missing ray or an
    ''' OPD error leaves these partly filled.
    ''' </summary>
    Private Sub Pspread()
        '振幅計算法による点像強度分布を計算するサブルーチン（PSPin_FFT2としたほうがbetter) 20180801


        If RayInterFace = 5 Then
            FFT2flag = 0
        ElseIf RayInterFace = 51 Then
            FFT2flag = 1
        ElseIf RayInterFace = 6 Then
            FFT2flag = 0
        ElseIf RayInterFace = 61 Then
            FFT2flag = 1
        Else
            FFT2flag = 2
        End If


        Dim ix As Short
        Dim iy As Short
        Dim iyc As Short

        ' The pupil is split into 32 cells across. The row loop below yields 32 rows and the
        ' column loop 16 traced columns, so the maps are sized NpupilDev.
        NpupilDev = 32 '瞳面分割数(2018.7.31)

        Dim Ndev As Short
        ' Ndev = 16. Traced columns fill from Ndev + 1 upward and their mirrors from Ndev
        ' downward, so the two halves meet in the middle of the 1..32 range.
        Ndev = NpupilDev / 2

        Dim Nfft2d As Short
        Nfft2d = NpupilDev * 2

        Dim Ncy0 As Short
        Ncy0 = 0


        '2019.12.23追加(vb.net)
        ReDim WorkX(NpupilDev)
        ReDim WorkY(NpupilDev)

        ReDim WaveMap(NpupilDev, NpupilDev)
        ReDim AmpMap(NpupilDev, NpupilDev)


        ReDim PointTemp(Nfft2d, NpupilDev)
        ReDim PointSpread(NpupilDev, NpupilDev)

        Dim Pi As Double
        Pi = 3.14159265358979
        RoutG.Text = "点像強度分布"

        ' Image grid: NfftGrid = 64, NimgGrid = 63 and NimgGrid2 = (63 - 1) / 2 = 31, so the
        ' direct path samples 31 steps each side of the centre, 63 by 63 points in all.
        NfftGrid = NpupilDev * 2
        NimgGrid = NfftGrid - 1
        NfftGrid2 = NfftGrid / 2
        NimgGrid2 = (NimgGrid - 1) / 2


        Cursor.Current = Cursors.WaitCursor

        Dim Yobj As Double
        Dim Xobj As Double
        Dim Zobj As Double

        ' Object coordinates are scaled by SCY0. Yobj and Xobj also shift the pupil grid when
        ' IncidentTelecen is 1.
        Yobj = RayObjYV * SCY0

        Xobj = RayObjXV * SCY0
        Zobj = RayObjZV * SCY0

        Nstop = ASTOP
        Dim Image As Short
        Image = SPDwaveNbr

        Dim Minit As Short
        Minit = 0
        Dim Mpath As Short

        Dim Isurfa As Short
        Isurfa = 1

        Dim Mspd As Short
        Mspd = 0

        Dim Xstop, Zstop As Double
        ' Xstop is the radius that clips the grid and Zstop the cell pitch, two radii over 32
        ' cells. For example, Xstop = 5 gives Zstop = 0.3125.
        If ASTOP = 0 Then
            Xstop = SAY1 * EntPupilScale
            Zstop = Xstop * 2 / NpupilDev
        Else
            Xstop = SAY0 * EntPupilScale
            Zstop = Xstop * 2 / NpupilDev
        End If


        ' SPDwaveNbr = 0 takes every wavelength. Any other value runs only that wavelength index.
        If SPDwaveNbr = 0 Then
            iwStart = 1 : iwEnd = Nwave
        Else
            iwStart = SPDwaveNbr : iwEnd = SPDwaveNbr
        End If

        ' TotalWgt sums the weights of the wavelengths that will run, so each wavelength adds
        ' WaveWgt(k) / TotalWgt of its intensity and the totals form a weighted mean. Example:
        ' weights 1 and 3 with intensities 0.8 and 0.6 give 0.8 * 0.25 + 0.6 * 0.75 = 0.65.
        TotalWgt = 0
        Dim k As Short
        For k = iwStart To iwEnd
            TotalWgt = TotalWgt + WaveWgt(k)
        Next k


        ' Cells that stay outside the aperture or fail to trace keep amplitude 0.
        For iy = 1 To NpupilDev
            For ix = 1 To NpupilDev
                AmpMap(iy, ix) = 0
                WaveMap(iy, ix) = 0
            Next ix
        Next iy


        Dim Mamp As Short
        Dim iamp As Short
        Dim jamp As Short

        ' Zeroes the plot buffers before the direct path adds into Ydata at fixed indices. The
        ' first loop advances Mamp 32 + 31 * 64 = 2016 times and the second 31 * 64 = 1984 more,
        ' 4000 entries, enough for the 3969 points written later.
        Mamp = 0

        For iamp = 0 To NimgGrid2
            Xdatb(Mamp) = 0
            For jamp = 0 To NimgGrid2
                Mamp = Mamp + 1
                Xdata(Mamp) = 0
                Ydata(Mamp) = 0
                YFdata(Mamp) = 0

                If iamp <> 0 Then
                    Mamp = Mamp + 1
                    Xdatb(Mamp) = 0
                    Xdata(Mamp) = 0
                    Ydata(Mamp) = 0
                    YFdata(Mamp) = 0
                End If
            Next jamp
        Next iamp
        For iamp = 1 To NimgGrid2
            Xdatb(Mamp) = 0
            For jamp = 0 To NimgGrid2
                Mamp = Mamp + 1
                Xdata(Mamp) = 0
                Ydata(Mamp) = 0
                YFdata(Mamp) = 0

                'PANEL,2012.2.20追加
                If iamp <> 0 Then
                    Mamp = Mamp + 1
                    Xdatb(Mamp) = 0
                    Xdata(Mamp) = 0
                    Ydata(Mamp) = 0
                    YFdata(Mamp) = 0
                End If

            Next jamp
        Next iamp

        Dim OPDint As Double
        Dim OPDintW As Double
        Dim OPDintP As Double
        Dim OpdW As Double

        OPDint = 0

        Dim n As Integer

        Dim Ypos As Double
        Dim YwrkC As Double
        Dim Xmin, Xwrk As Double
        Dim Mpupil, Jrefe As Integer
        ' Each wavelength traces the grid again. Mpupil and Jrefe restart at 0, and SpdMemory and
        ' OpdMemory are overwritten from index 1.
        For k = iwStart To iwEnd
            OPDintW = 0
            Mpupil = 0
            Jrefe = 0
            ' Rows start half a cell below -Xstop and step by Zstop, so rays sit at cell centres.
            ' With Xstop = 1 and Zstop = 1/16, rows run from -0.96875 to 0.96875, 32 rows. With
            ' IncidentTelecen = 1 the grid is shifted by Yobj, and WorkY keeps the position
            ' relative to it.
            If IncidentTelecen = 1 Then
                Ypos = Yobj - Xstop - Zstop / 2
            Else
                Ypos = -Xstop - Zstop / 2
            End If

            ix = 0
            Do While Ypos < Xstop - Zstop + If(IncidentTelecen = 1, Yobj, 0.0)
                Ypos = Ypos + Zstop
                If IncidentTelecen = 1 Then
                    ' Columns likewise start at -Zstop / 2, so only the positive half is traced.
                    ' With Zstop = 1/16 they run 1/32, 3/32 ... 31/32, 16 columns, written to iy =
                    ' 17..32.
                    Xmin = Xobj - Zstop / 2
                Else
                    Xmin = -Zstop / 2
                End If

                ix = ix + 1
                iy = Ndev

                iyc = Ndev + 1
                If IncidentTelecen = 1 Then
                    WorkY(ix) = Ypos - Yobj
                Else
                    WorkY(ix) = Ypos
                End If




                Do While Xmin < Xstop - Zstop + If(IncidentTelecen = 1, Xobj, 0.0)
                    Xmin = Xmin + Zstop

                    If IncidentTelecen = 1 Then
                        ' Xwrk is the radial distance from the grid centre. Cells beyond Xstop are
                        ' not traced, so the grid is clipped to a circle.
                        Xwrk = Sqrt((Xmin - Xobj) ^ 2 + (Ypos - Yobj) ^ 2)

                    Else
                        Xwrk = Sqrt(Xmin * Xmin + Ypos * Ypos)

                    End If

                    iy = iy + 1

                    WaveMap(ix, iy) = 0
                    If IncidentTelecen = 1 Then
                        WorkX(iy) = Xmin - Xobj
                    Else
                        WorkX(iy) = Xmin
                    End If

                    ' Jrefe counts every cell inside the circle. Mpupil counts only rays whose
                    ' IERRAY(1) comes back 0 from TSKEW, and only those are stored, so Mpupil <=
                    ' Jrefe.
                    If Xwrk <= Xstop Then
                        Jrefe = Jrefe + 1
                        Minit = 1 : Mpath = 0
                        Call TSKEW(k, Minit, Yobj, Xobj, Zobj, Ypos, Xmin, Isurfa, Mspd)

                        If IERRAY(1) = 0 Then

                            Mpupil = Mpupil + 1

                            ' Each SpdMemory row holds the pupil position, the MSurf position
                            ' relative to ChiefMemory, OPDval, and DataMemory columns 10 to 12 at
                            ' MSurf. The row index Mpupil is the one later passed to CalcOpd.
                            SpdMemory(Mpupil, 0) = 0 '2018.6.30
                            SpdMemory(Mpupil, 1) = Ypos
                            SpdMemory(Mpupil, 2) = Xmin
                            '2015.7.27
                            SpdMemory(Mpupil, 3) = DataMemory(MSurf, 1) - ChiefMemory(1)
                            SpdMemory(Mpupil, 4) = DataMemory(MSurf, 2) - ChiefMemory(2)
                            SpdMemory(Mpupil, 5) = OPDval
                            SpdMemory(Mpupil, 6) = DataMemory(MSurf, 10)
                            SpdMemory(Mpupil, 7) = DataMemory(MSurf, 11)
                            SpdMemory(Mpupil, 8) = DataMemory(MSurf, 12)

                            ' OpdMemory keeps DataMemory columns from surfaces MSurf - 1 and MSurf
                            ' for the same ray index, so MSurf must be at least 1 for MSurf - 1 to
                            ' be a valid row.
                            OpdMemory(Mpupil, 0) = DataMemory(MSurf, 0)
                            OpdMemory(Mpupil, 1) = DataMemory(MSurf - 1, 1)
                            OpdMemory(Mpupil, 2) = DataMemory(MSurf - 1, 2)
                            OpdMemory(Mpupil, 3) = DataMemory(MSurf - 1, 3)
                            OpdMemory(Mpupil, 4) = DataMemory(MSurf - 1, 10)
                            OpdMemory(Mpupil, 5) = DataMemory(MSurf - 1, 11)
                            OpdMemory(Mpupil, 6) = DataMemory(MSurf - 1, 12)

                            OpdMemory(Mpupil, 7) = DataMemory(MSurf, 1)
                            OpdMemory(Mpupil, 8) = DataMemory(MSurf, 2)
                            OpdMemory(Mpupil, 9) = DataMemory(MSurf, 3)

                            OpdMemory(Mpupil, 10) = DataMemory(MSurf - 1, 6) '2019.12.23

                            OpdMemory(Mpupil, 11) = DataMemory(MSurf, 6)

                            WaveMap(ix, iy) = OPDval
                            AmpMap(ix, iy) = 1
                        Else
                        End If
                    End If

                    ' iyc moves down as iy moves up, so column 17 mirrors to 16, 18 to 15, and 32
                    ' to 1.
                    iyc = iyc - 1
                    ' The mirror column takes the traced value. SpdMemory holds only the traced
                    ' half, so the direct sums below off the y axis add each ray's mirror at -x.
                    WaveMap(ix, iyc) = WaveMap(ix, iy)
                    AmpMap(ix, iyc) = AmpMap(ix, iy)
                    If IncidentTelecen = 1 Then
                        WorkX(iyc) = -(Xmin - Xobj)
                    Else
                        WorkX(iyc) = -Xmin

                    End If
                    '
                Loop
            Loop

            ' Nspdi(k) records the cells inside the aperture and Nspdii(k) the rays that passed.
            ' The direct path below loops over Nspdii(k).
            Nspdi(k) = Jrefe
            Nspdii(k) = Mpupil

            ' Dividing each squared sum by n = Mpupil squared normalises the intensity so that
            ' rays all in phase give 1. For example, 100 rays with equal OPD give a sum of 100,
            ' and 100^2 / 10000 = 1. With no rays, n is 0, the division is skipped and the
            ' intensity stays 0. Sums that add the mirror rays hold 2 * Mpupil terms and divide
            ' by 4 * n.
            n = Mpupil * Mpupil

            ' FFT2flag 1 does nothing here and drops to PSPin_FFT2(k) below. Flags 0 and 2 run the
            ' direct amplitude sum.
            If FFT2flag = 1 Then

            Else  '電場計算による展開関数(InterFace=4)　2018.6.4.
                Dim UmpRE, UmpIM, WampN As Double
                Dim UmpRE2, UmpIM2 As Double
                Dim str As String
                ' Wave number from WaveLen(k) scaled by 0.001, so phase = WampN * OPD. Example:
                ' WaveLen 500 gives 0.5 and WampN = 4 * Pi, about 12.57, so an OPD of 0.125 gives
                ' a phase of Pi / 2.
                WampN = 2 * Pi / (WaveLen(k) * 0.001)

                UmpRE = 0
                UmpIM = 0

                ' With no surviving ray for this wavelength, the message appears and the routine
                ' ends at once. Later wavelengths and Pspread_MTF then do not run.
                If Nspdii(k) <= 0 Then
                    str = "全系透過光線がありません（波長" & k & ")(pspread)"
                    MsgBox(str, MsgBoxStyle.OkOnly, AppName)
                    Exit Sub
                Else
                    For Mpupil = 1 To Nspdii(k)

                        ' Central intensity is the squared magnitude of the summed phasors of
                        ' OPDval. The code gives each mirror ray the same OPD as its traced ray,
                        ' as WaveMap shows, so adding the mirrors would double the sum and leave
                        ' the normalised value unchanged.
                        UmpRE = UmpRE + Cos(WampN * SpdMemory(Mpupil, 5))
                        UmpIM = UmpIM + Sin(WampN * SpdMemory(Mpupil, 5))


                    Next Mpupil
                End If
                If n > 0 Then
                    UmpRE = UmpRE ^ 2 / (n)
                    UmpIM = UmpIM ^ 2 / (n)
                End If

                OPDintW = UmpRE + UmpIM
                OPDint = OPDint + OPDintW * WaveWgt(k) / TotalWgt

                Dim xs, ys As Double
                ' Patchdel spaces the 31 samples so the last lands at PatchHalfInt. For example,
                ' PatchHalfInt = 0.031 gives Patchdel = 0.001.
                Patchdel = PatchHalfInt / NimgGrid2
                ' Mamp restarts at 1 for each wavelength and the loops visit points in the same
                ' order, so an index marks the same sample for every wavelength. Index 1 is the
                ' centre and takes OPDint, which already holds the weighted total so far.
                Mamp = 1
                Xdatb(Mamp) = 0
                Xdata(Mamp) = 0
                Ydata(Mamp) = OPDint

                xs = 0

                ' Samples on the +y axis, with xs = 0. Only the traced half is summed over n,
                ' because at xs = 0 a mirror term equals its traced term and the full sum over 4 *
                ' n gives the same value.
                For iamp = 1 To NimgGrid2
                    ys = iamp * Patchdel
                    Mamp = Mamp + 1

                    UmpRE2 = 0
                    UmpIM2 = 0

                    If Nspdii(k) <= 0 Then
                        str = "全系透過光線がありません（波長" & k & ")(pspread)"
                        MsgBox(str, MsgBoxStyle.OkOnly, AppName)
                    Else
                        For Mpupil = 1 To Nspdii(k)

                            ' CalcOpd gives the OPD of stored ray Mpupil toward image offset (ys,
                            ' xs). A nonzero ImageOpdError afterwards ends the whole routine with
                            ' Ydata only partly summed.
                            OpdW = CalcOpd(Mpupil, ys, xs)

                            If ImageOpdError <> 0 Then
                                Exit Sub
                            End If


                            UmpRE2 = UmpRE2 + Cos(WampN * OpdW)
                            UmpIM2 = UmpIM2 + Sin(WampN * OpdW)

                        Next Mpupil
                    End If
                    If n > 0 Then
                        UmpRE2 = UmpRE2 ^ 2 / (n)
                        UmpIM2 = UmpIM2 ^ 2 / (n)
                    End If

                    OPDintP = UmpRE2 + UmpIM2
                    ' Xdatb holds the y coordinate and Xdata the x coordinate of each sample.
                    Xdatb(Mamp) = ys
                    Xdata(Mamp) = xs

                    YwrkC = Ydata(Mamp) + OPDintP * WaveWgt(k) / TotalWgt
                    Ydata(Mamp) = YwrkC

                    ' With Yobj = 0, the y-axis value is also written to the x-axis point at the
                    ' same distance. This replaces the x-axis loop that is skipped below.
                    If Yobj = 0 Then
                        Mamp = Mamp + 1
                        Xdatb(Mamp) = 0
                        Xdata(Mamp) = ys
                        Ydata(Mamp) = YwrkC
                    End If
                Next iamp
                For iamp = 1 To NimgGrid2
                    ' Samples on the -y axis, handled like the +y loop.
                    ys = -iamp * Patchdel

                    Mamp = Mamp + 1

                    UmpRE2 = 0
                    UmpIM2 = 0

                    If Nspdii(k) <= 0 Then
                        str = "全系透過光線がありません（波長" & k & ")(pspread)"
                        MsgBox(str, MsgBoxStyle.OkOnly, AppName)
                    Else
                        For Mpupil = 1 To Nspdii(k)
                            OpdW = CalcOpd(Mpupil, ys, xs)

                            If ImageOpdError <> 0 Then
                                Exit Sub
                            End If

                            UmpRE2 = UmpRE2 + Cos(WampN * OpdW)
                            UmpIM2 = UmpIM2 + Sin(WampN * OpdW)

                        Next Mpupil
                    End If


                    If n > 0 Then
                        UmpRE2 = UmpRE2 ^ 2 / (n)
                        UmpIM2 = UmpIM2 ^ 2 / (n)
                    End If

                    OPDintP = UmpRE2 + UmpIM2
                    Xdatb(Mamp) = ys
                    Xdata(Mamp) = xs

                    YwrkC = Ydata(Mamp) + OPDintP * WaveWgt(k) / TotalWgt
                    Ydata(Mamp) = YwrkC

                    If Yobj = 0 Then
                        Mamp = Mamp + 1
                        Xdatb(Mamp) = 0
                        Xdata(Mamp) = ys
                        Ydata(Mamp) = YwrkC
                    End If
                Next iamp

                ' Off-axis objects get their own x-axis samples. Each sum covers the traced rays
                ' at (ys, xs) and (ys, -xs), 2 * Mpupil terms, hence 4 * n. The result is even in
                ' xs, so one evaluation fills both the +xs and -xs points.
                If Yobj <> 0 Then
                    ys = 0
                    For jamp = 1 To NimgGrid2
                        Mamp = Mamp + 1
                        xs = jamp * Patchdel

                        UmpRE2 = 0
                        UmpIM2 = 0


                        If Nspdii(k) <= 0 Then
                            str = "全系透過光線がありません（波長" & k & ")(pspread)"
                            MsgBox(str, MsgBoxStyle.OkOnly, AppName)
                        Else
                            For Mpupil = 1 To Nspdii(k)

                                OpdW = CalcOpd(Mpupil, ys, xs)

                                If ImageOpdError <> 0 Then
                                    Exit Sub
                                End If

                                UmpRE2 = UmpRE2 + Cos(WampN * OpdW)
                                UmpIM2 = UmpIM2 + Sin(WampN * OpdW)

                                ' The mirror ray at -x meets (ys, xs) as the traced ray meets (ys, -xs).
                                OpdW = CalcOpd(Mpupil, ys, -xs)
                                If ImageOpdError <> 0 Then
                                    Exit Sub
                                End If
                                UmpRE2 = UmpRE2 + Cos(WampN * OpdW)
                                UmpIM2 = UmpIM2 + Sin(WampN * OpdW)

                            Next Mpupil
                        End If

                        If n > 0 Then
                            UmpRE2 = UmpRE2 ^ 2 / (4 * n)
                            UmpIM2 = UmpIM2 ^ 2 / (4 * n)
                        End If


                        OPDintP = UmpRE2 + UmpIM2
                        Xdatb(Mamp) = ys
                        Xdata(Mamp) = xs

                        YwrkC = Ydata(Mamp) + OPDintP * WaveWgt(k) / TotalWgt
                        Ydata(Mamp) = YwrkC


                        Mamp = Mamp + 1
                        Xdatb(Mamp) = ys
                        Xdata(Mamp) = -xs
                        Ydata(Mamp) = YwrkC

                    Next jamp
                    '2020.2.23  end of  If Yobj <> 0 then

                End If

                ' Quadrant samples for ys > 0, then ys < 0 below, each filling a +xs and a -xs
                ' point from one evaluation. For either Yobj case the count is 1 + 62 on the y
                ' axis + 62 on the x axis + 2 * 2 * 31 * 31 = 3969, which is 63 * 63.
                For iamp = 1 To NimgGrid2
                    ys = iamp * Patchdel
                    For jamp = 1 To NimgGrid2
                        Mamp = Mamp + 1
                        xs = jamp * Patchdel

                        UmpRE2 = 0
                        UmpIM2 = 0

                        If Nspdii(k) <= 0 Then
                            str = "全系透過光線がありません（波長" & k & ")(pspread)"
                            MsgBox(str, MsgBoxStyle.OkOnly, AppName)
                        Else
                            For Mpupil = 1 To Nspdii(k)

                                OpdW = CalcOpd(Mpupil, ys, xs)

                                If ImageOpdError <> 0 Then
                                    Exit Sub
                                End If

                                UmpRE2 = UmpRE2 + Cos(WampN * OpdW)
                                UmpIM2 = UmpIM2 + Sin(WampN * OpdW)

                                ' The mirror ray at -x meets (ys, xs) as the traced ray meets (ys, -xs).
                                OpdW = CalcOpd(Mpupil, ys, -xs)
                                If ImageOpdError <> 0 Then
                                    Exit Sub
                                End If
                                UmpRE2 = UmpRE2 + Cos(WampN * OpdW)
                                UmpIM2 = UmpIM2 + Sin(WampN * OpdW)

                            Next Mpupil
                        End If

                        If n > 0 Then
                            UmpRE2 = UmpRE2 ^ 2 / (4 * n)
                            UmpIM2 = UmpIM2 ^ 2 / (4 * n)
                        End If

                        OPDintP = UmpRE2 + UmpIM2
                        Xdatb(Mamp) = ys
                        Xdata(Mamp) = xs

                        YwrkC = Ydata(Mamp) + OPDintP * WaveWgt(k) / TotalWgt
                        Ydata(Mamp) = YwrkC

                        Mamp = Mamp + 1
                        Xdatb(Mamp) = ys
                        Xdata(Mamp) = -xs
                        Ydata(Mamp) = YwrkC

                    Next jamp
                Next iamp

                For iamp = 1 To NimgGrid2
                    ys = -iamp * Patchdel
                    For jamp = 1 To NimgGrid2
                        Mamp = Mamp + 1
                        xs = jamp * Patchdel

                        UmpRE2 = 0
                        UmpIM2 = 0

                        If Nspdii(k) <= 0 Then
                            str = "全系透過光線がありません（波長" & k & ")(pspread)"
                            MsgBox(str, MsgBoxStyle.OkOnly, AppName)
                        Else
                            For Mpupil = 1 To Nspdii(k)

                                OpdW = CalcOpd(Mpupil, ys, xs)

                                If ImageOpdError <> 0 Then
                                    Exit Sub
                                End If

                                UmpRE2 = UmpRE2 + Cos(WampN * OpdW)
                                UmpIM2 = UmpIM2 + Sin(WampN * OpdW)

                                ' The mirror ray at -x meets (ys, xs) as the traced ray meets (ys, -xs).
                                OpdW = CalcOpd(Mpupil, ys, -xs)
                                If ImageOpdError <> 0 Then
                                    Exit Sub
                                End If
                                UmpRE2 = UmpRE2 + Cos(WampN * OpdW)
                                UmpIM2 = UmpIM2 + Sin(WampN * OpdW)

                            Next Mpupil
                        End If

                        If n > 0 Then
                            UmpRE2 = UmpRE2 ^ 2 / (4 * n)
                            UmpIM2 = UmpIM2 ^ 2 / (4 * n)
                        End If

                        OPDintP = UmpRE2 + UmpIM2
                        Xdatb(Mamp) = ys
                        Xdata(Mamp) = xs

                        YwrkC = Ydata(Mamp) + OPDintP * WaveWgt(k) / TotalWgt
                        Ydata(Mamp) = YwrkC

                        Mamp = Mamp + 1
                        Xdatb(Mamp) = ys
                        Xdata(Mamp) = -xs
                        Ydata(Mamp) = YwrkC

                    Next jamp
                Next iamp

                ' NOBS and the range NDPstat..NDPend mark the filled plot points, 3969 by the
                ' count above.
                NOBS = Mamp
                NDPstat = 1
                NDPend = NOBS

                ' Continue For moves to the next wavelength and skips the FFT step below, so for
                ' flags 0 and 2 the direct sums are the whole result.
                Continue For
            End If

            If FFT2flag = 1 Then
                ' PSPin_FFT2 gets wavelength k right after its rays are traced, while SpdMemory
                ' and the maps still hold that wavelength.
                PSPin_FFT2(k)
            Else
                FFTtest()
            End If

        Next k '波長ループ

        ' RayInterFace 5 and 51 stop at the point spread. Other values go on to Pspread_MTF after
        ' all wavelengths finish.
        If RayInterFace = 5 Or RayInterFace = 51 Then Exit Sub

        Pspread_MTF()

    End Sub
End Class
