' Builds sampled point spread functions for one wavelength and turns them into modulation transfer
' curves. PSPin_FFT2 converts the pupil wavefront map to phase, takes a 2-D FFT and lays the
' centred intensity on a regular grid. Kirchhoff instead sums one phasor per traced ray at each
' point of a square image grid, and fills part of that grid by mirror symmetry. Both leave their
' samples in the shared lists Xdata (x position), Xdatb (y position) and Ydata (intensity), with
' NOBS, NDPstat and NDPend marking the filled range. Pspread_MTF reads those lists, so it must run
' after one of them, and it stores its curves in ComAnalysis.MTFG.
Option Strict Off
Option Explicit On

Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form
	
	'Strehl used array of Wave designation
	'Wave
	'Amp
    'Spot Diagram
    'MTF

	Private Sub PSPin_FFT2(ByRef iWave As Object)
		
		Dim ImgDel, ImgPickUp, HalfNpupilDev As Short
		Dim ifft1, i, j, ipupil As Short
		Dim M As Integer
		Dim NDPmax, K As Short
		
		'FFT Multiplied Pi and divided by lambda
		
		'波長係数乗ずると、回折に対する波長による広がりの補正が実現できる
		
		HalfNpupilDev = ComAnalysis.NpupilDev / 2
		
		
		' Multiplying by 2π/(WaveLen*0.001) turns each wavefront value into a phase. The map is
		' scaled in place, so a second call without refilling WaveMap would scale it again.
		For ifft1 = 1 To ComAnalysis.NpupilDev
			For i = 1 To ComAnalysis.NpupilDev
				WaveMap(ifft1, i) = WaveMap(ifft1, i) * 2 * LibSpline.Pi() / (ComAnalysis.WaveLen(iWave) * 0.001)
			Next 
		Next 
		
		' As the squaring below reads it, FFT2D returns the real parts in rows 1 to NpupilDev and
		' the imaginary parts in rows NpupilDev+1 to 2*NpupilDev.
		ComAnalysis.PointTemp = FFTs.FFT2D(WaveMap, AmpMap)
		
		K = ComAnalysis.NpupilDev * 2
		For ifft1 = 1 To ComAnalysis.NpupilDev
			For i = 1 To ComAnalysis.NpupilDev
				' Real squared plus imaginary squared gives the intensity, written back over the
				' real half of PointTemp.
				ComAnalysis.PointTemp(ifft1, i) = (ComAnalysis.PointTemp(ifft1, i)) ^ 2 + (ComAnalysis.PointTemp(ComAnalysis.NpupilDev + ifft1, i)) ^ 2
			Next 
		Next 
		
		NDPmax = ComAnalysis.NpupilDev
        For ifft1 = 1 To ComAnalysis.NpupilDev
            For i = 1 To ComAnalysis.NpupilDev
                ' Swaps the halves in both directions so that zero frequency moves to the grid
                ' centre. With NpupilDev = 64, output row 1 reads row 33, and output row 33 reads
                ' row 1.
                ComAnalysis.PointSpread(ifft1, i) = ComAnalysis.PointTemp(((ifft1 + NDPmax / 2) - 1) Mod NDPmax + 1, ((i + NDPmax / 2) - 1) Mod NDPmax + 1)
                ComAnalysis.PointSpread(ifft1, i) = (ComAnalysis.PointSpread(ifft1, i))
            Next
        Next


        ' With NfftGrid = 64 this gives NimgGrid = 63 and NimgGrid2 = 31, the half width of the
        ' grid that Kirchhoff samples.
        ComAnalysis.NimgGrid = ComAnalysis.NfftGrid - 1
		ComAnalysis.NimgGrid2 = (ComAnalysis.NimgGrid - 1) / 2
		
		' Sample positions start at -PatchHalfInt and advance in equal steps of
		' IntensityPatch/(NpupilDev-1). Row positions go to WorkY and column positions go to
		' WorkX.
		ComAnalysis.PatchDel = ComAnalysis.IntensityPatch / (ComAnalysis.NpupilDev - 1)
		For ifft1 = 1 To ComAnalysis.NpupilDev
			WorkY(ifft1) = -ComAnalysis.PatchHalfInt + (ifft1 - 1) * ComAnalysis.PatchDel
		Next 
        For i = 1 To ComAnalysis.NpupilDev
            WorkX(i) = -ComAnalysis.PatchHalfInt + (i - 1) * ComAnalysis.PatchDel
        Next
        ' Flattens the grid row by row into the shared lists. The limit is 65536 entries, a 256 by
        ' 256 grid; past it the method warns and leaves without updating NOBS.
        M = 0
        For ifft1 = 1 To ComAnalysis.NpupilDev
            For i = 1 To ComAnalysis.NpupilDev
                M = M + 1
                If M > 65536 Then
                    If ComAnalysis.Language = "ENG" Then
                        MsgBox("Nbr Of Aperture Division exceeds the limit.")
                    Else
                        MsgBox("瞳分割数が制限を超えます")
                    End If
                    Exit Sub
                End If
                Xdata(M) = WorkX(i)
                Xdatb(M) = WorkY(ifft1)
                Ydata(M) = ComAnalysis.PointSpread(ifft1, i)
                YFdata(M) = 0.0#
            Next
        Next
        ' NOBS and the range NDPstat to NDPend tell later steps how many samples are valid.
        NOBS = M
        NDPstat = 1
        NDPend = NOBS
    End Sub

    ''' <summary>
    ''' Computes the intensity at each image point by summing cos and sin of the wave number times
    ''' each ray's path difference, squaring both sums and dividing by NSPDii2, then weighting by
    ''' WaveWgt(iWave)/TotalWgt. The grid has 2*NimgGrid2+1 points per side with a step of
    ''' PatchHalfInt/NimgGrid2, so NimgGrid2 = 31 gives 63*63 = 3969 samples. Points with X&lt;0 are
    ''' never computed; each X&gt;0 value is copied to -X.
    ''' </summary>
    Private Sub Kirchhoff(ByRef iWave As Object, ByRef NSPDii2 As Object, ByRef TotalWgt As Object)

        Dim Pi As Double = 3.14159265358979
        ' i is Short, so the sample count (2*NimgGrid2+1)^2 has to stay below 32768, which means
        ' NimgGrid2 can be at most 90.
        Dim i, j, M As Short
        Dim im, jm As Short
        Dim K, Wk, tpik As Double
        Dim SumCos, SumSin, Sum1, Sum2 As Double
        Dim Imax, Imin, ImgDel, ImgPickUp As Short
        Dim iOpd As Short
        Dim YOBS As Double
        Dim Yp, Xp, Opd As Double
        Dim CosP, SinP As Double


        tpik = 2.0# * Pi / (ComAnalysis.WaveLen(iWave) * 0.001)

        CosP = 0.0#
        SinP = 0.0#

        ' With no rays, the method warns and returns before touching the lists, so NOBS keeps its
        ' earlier value.
        If ComAnalysis.Nspdii(iWave) <= 0 Then
            Dim msg As String
            msg = "全系透過光線がありません（波長" & iWave & ")"
            MsgBox(msg, , AppName)
            Exit Sub
        Else
            For iOpd = 1 To ComAnalysis.Nspdii(iWave)
                ' The centre point reads each ray's path directly from column 5 of SpdMemory. The
                ' off-centre points get their paths from CalcOpd.
                CosP = CosP + System.Math.Cos(tpik * ComAnalysis.SpdMemory(iOpd, 5))
                SinP = SinP + System.Math.Sin(tpik * ComAnalysis.SpdMemory(iOpd, 5))
            Next
            ' Example: three rays that all have zero path give CosP = 3 and SinP = 0, so K =
            ' 9/NSPDii2.
            CosP = System.Math.Pow(CosP, 2) / NSPDii2
            SinP = System.Math.Pow(SinP, 2) / NSPDii2
        End If
        K = CosP + SinP
        ' YOBS is a fresh local starting at 0, so it ends up holding just the weighted centre
        ' intensity.
        YOBS = YOBS + K * ComAnalysis.WaveWgt(iWave) / TotalWgt
        ComAnalysis.PatchDel = ComAnalysis.PatchHalfInt / ComAnalysis.NimgGrid2
        i = 1
        Xdatb(i) = 0.0#
        Xdata(i) = 0.0#
        Ydata(i) = YOBS
        Xp = 0.0#
        For im = 1 To ComAnalysis.NimgGrid2
            Yp = im * ComAnalysis.PatchDel
            i = i + 1
            SumCos = 0.0#
            SumSin = 0.0#

            If ComAnalysis.Nspdii(iWave) <= 0 Then
                Dim msg As String
                msg = "全系透過光線がありません（波長" & iWave & ")"
                MsgBox(msg, , AppName)
            Else
                For iOpd = 1 To ComAnalysis.Nspdii(iWave)
                    Opd = CalcOpd(iOpd, Yp, Xp)
                    ' A CalcOpd error leaves the method at once. The lists then hold a mix of new
                    ' and old samples, and NOBS keeps its previous value.
                    If ComAnalysis.ImageOpdError <> 0 Then Exit Sub
                    SumCos = SumCos + System.Math.Cos(tpik * Opd)
                    SumSin = SumSin + System.Math.Sin(tpik * Opd)
                Next
            End If
            If NSPDii2 > 0 Then
                SumCos = System.Math.Pow(SumCos, 2) / NSPDii2
                SumSin = System.Math.Pow(SumSin, 2) / NSPDii2
            End If

            Sum1 = SumCos + SumSin
            Xdatb(i) = Yp
            Xdata(i) = Xp
            Sum2 = Sum1 * ComAnalysis.WaveWgt(iWave) / TotalWgt
            Ydata(i) = Sum2

            ' Wk is never assigned in this method and stays 0, so this branch always runs. Each
            ' Y-axis value is also stored on the X axis at the same distance, and the X-axis pass
            ' further down does not run.
            If Wk = 0.0# Then
                i = i + 1
                Xdatb(i) = 0.0#
                Xdata(i) = Yp
                Ydata(i) = Sum2
            End If
        Next


        ' Negative Y axis, evaluated the same way as the positive one.
        For im = 1 To ComAnalysis.NimgGrid2
            Yp = -im * ComAnalysis.PatchDel
            i = i + 1
            SumCos = 0.0#
            SumSin = 0.0#

            If ComAnalysis.Nspdii(iWave) <= 0 Then
                Dim msg As String
                msg = "全系透過光線がありません（波長" & iWave & ")"
                MsgBox(msg, , AppName)
            Else
                For iOpd = 1 To ComAnalysis.Nspdii(iWave)
                    Opd = CalcOpd(iOpd, Yp, Xp)
                    If ComAnalysis.ImageOpdError <> 0 Then Exit Sub

                    SumCos = SumCos + System.Math.Cos(tpik * Opd)
                    SumSin = SumSin + System.Math.Sin(tpik * Opd)
                Next
            End If

            If NSPDii2 > 0 Then
                SumCos = System.Math.Pow(SumCos, 2) / NSPDii2
                SumSin = System.Math.Pow(SumSin, 2) / NSPDii2
            End If

            Sum1 = SumCos + SumSin
            Xdatb(i) = Yp
            Xdata(i) = Xp
            Sum2 = Sum1 * ComAnalysis.WaveWgt(iWave) / TotalWgt
            Ydata(i) = Sum2

            If Wk = 0.0# Then
                i = i + 1
                Xdatb(i) = 0.0#
                Xdata(i) = Yp
                Ydata(i) = Sum2
            End If
        Next

        ' This pass would sample the positive X axis directly, but it is skipped while Wk is 0.
        If Wk <> 0.0# Then
            Yp = 0.0#
            For jm = 1 To ComAnalysis.NimgGrid2
                i = i + 1
                Xp = jm * ComAnalysis.PatchDel
                SumCos = 0.0#
                SumSin = 0.0#

                If ComAnalysis.Nspdii(iWave) <= 0 Then
                    Dim msg As String
                    msg = "全系透過光線がありません（波長" & iWave & ")"
                    MsgBox(msg, , AppName)
                Else
                    For iOpd = 1 To ComAnalysis.Nspdii(iWave)
                        Opd = CalcOpd(iOpd, Yp, Xp)
                        If ComAnalysis.ImageOpdError <> 0 Then Exit Sub

                        SumCos = SumCos + System.Math.Cos(tpik * Opd)
                        SumSin = SumSin + System.Math.Sin(tpik * Opd)
                    Next
                End If

                If NSPDii2 > 0 Then
                    SumCos = System.Math.Pow(SumCos, 2) / NSPDii2
                    SumSin = System.Math.Pow(SumSin, 2) / NSPDii2
                End If

                Sum1 = SumCos + SumSin
                Xdatb(i) = Yp
                Xdata(i) = Xp
                Sum2 = Sum1 * ComAnalysis.WaveWgt(iWave) / TotalWgt
                Ydata(i) = Sum2

                i = i + 1
                Xdatb(i) = Yp
                Xdata(i) = -Xp
                Ydata(i) = Sum2
            Next jm
        End If


        ' Upper half plane: each point with X>0 is computed once and also stored at -X with the
        ' same value.
        For im = 1 To ComAnalysis.NimgGrid2
            Yp = im * ComAnalysis.PatchDel
            For jm = 1 To ComAnalysis.NimgGrid2
                i = i + 1
                Xp = jm * ComAnalysis.PatchDel
                SumCos = 0.0#
                SumSin = 0.0#

                If ComAnalysis.Nspdii(iWave) <= 0 Then
                    Dim msg As String
                    msg = "全系透過光線がありません（波長" & iWave & ")"
                    MsgBox(msg, , AppName)
                Else
                    For iOpd = 1 To ComAnalysis.Nspdii(iWave)
                        Opd = CalcOpd(iOpd, Yp, Xp)
                        If ComAnalysis.ImageOpdError <> 0 Then Exit Sub

                        SumCos = SumCos + System.Math.Cos(tpik * Opd)
                        SumSin = SumSin + System.Math.Sin(tpik * Opd)
                    Next
                End If

                If NSPDii2 > 0 Then
                    SumCos = System.Math.Pow(SumCos, 2) / NSPDii2
                    SumSin = System.Math.Pow(SumSin, 2) / NSPDii2
                End If

                Sum1 = SumCos + SumSin
                Xdatb(i) = Yp
                Xdata(i) = Xp

                Sum2 = Sum1 * ComAnalysis.WaveWgt(iWave) / TotalWgt
                Ydata(i) = Sum2

                i = i + 1
                Xdatb(i) = Yp
                Xdata(i) = -Xp
                Ydata(i) = Sum2
            Next
        Next


        ' Lower half plane, filled the same way as the upper one.
        For im = 1 To ComAnalysis.NimgGrid2

            Yp = -im * ComAnalysis.PatchDel
            For jm = 1 To ComAnalysis.NimgGrid2
                i = i + 1
                Xp = jm * ComAnalysis.PatchDel
                SumCos = 0.0#
                SumSin = 0.0#

                If ComAnalysis.Nspdii(iWave) <= 0 Then
                    Dim msg As String
                    msg = "全系透過光線がありません（波長" & iWave & ")"
                    MsgBox(msg, , AppName)
                Else
                    For iOpd = 1 To ComAnalysis.Nspdii(iWave)
                        Opd = CalcOpd(iOpd, Yp, Xp)
                        If ComAnalysis.ImageOpdError <> 0 Then Exit Sub

                        SumCos = SumCos + System.Math.Cos(tpik * Opd)
                        SumSin = SumSin + System.Math.Sin(tpik * Opd)
                    Next
                End If

                If NSPDii2 > 0 Then
                    SumCos = System.Math.Pow(SumCos, 2) / NSPDii2
                    SumSin = System.Math.Pow(SumSin, 2) / NSPDii2
                End If

                Sum1 = SumCos + SumSin
                Xdatb(i) = Yp
                Xdata(i) = Xp

                Sum2 = Sum1 * ComAnalysis.WaveWgt(iWave) / TotalWgt
                Ydata(i) = Sum2

                i = i + 1
                Xdatb(i) = Yp
                Xdata(i) = -Xp
                Ydata(i) = Sum2
            Next
        Next

        ' i now counts every stored sample, 1 + 4*NimgGrid2 + 4*NimgGrid2^2; with NimgGrid2 = 31
        ' that is 3969.
        NOBS = i
        NDPstat = 1
        NDPend = NOBS

    End Sub

    ''' <summary>
    ''' Transforms the shared samples at MTFstepNbr frequencies, dividing by the total intensity. RS
    ''' keeps only the absolute cosine sum over the X positions. RM is the modulus of the cosine and
    ''' sine sums over the Y positions.
    ''' </summary>
    Private Sub Pspread_MTF()
        Dim SumY, Sx, SMC, SMS As Double
        Dim i, M, Nobs1 As Short

        'PS法は全空間にわたりデータがあるため、一意的に１次元の空間周波数スペクトルが計算できる
        If ComAnalysis.RayInterFace = 6 Then
            ' If the total intensity is zero, the divisions below give infinite or NaN results.
            SumY = 0
            Nobs1 = NOBS
            For i = 1 To Nobs1
                SumY = SumY + Ydata(i)
            Next i

            Frequency = 0
            ' The frequencies are MTFfrqInterval times the step number; with an interval of 10,
            ' the third step is 30.
            For iFrq = 1 To ComAnalysis.MTFstepNbr
                Frequency = Frequency + ComAnalysis.MTFfrqInterval
                ComAnalysis.MtfFrequency(iFrq) = Frequency
                RSw = 0
                RS = 0
                RMC = 0
                RMS = 0
                RM = 0
                Dim Npobs As Short
                Npobs = NOBS
                For M = 1 To Npobs
                    RS = RS + Ydata(M) * System.Math.Cos(2 * LibSpline.Pi() * Frequency * Xdata(M))
                    RMC = RMC + Ydata(M) * System.Math.Cos(2 * LibSpline.Pi() * Frequency * Xdatb(M))
                    RMS = RMS + Ydata(M) * System.Math.Sin(2 * LibSpline.Pi() * Frequency * Xdatb(M))
                Next M

                ' RS loses its sign through Abs. RMC and RMS keep their signs so that RM can
                ' combine them.
                RS = System.Math.Abs(RS) / SumY
                RMC = RMC / SumY
                RMS = RMS / SumY
                RM = System.Math.Sqrt(RMC * RMC + RMS * RMS)
                MtfRS(0, iFrq) = RS
                MtfRMC(0, iFrq) = RMC
                MtfRMS(0, iFrq) = RMS
                MtfRM(0, iFrq) = RM
            Next iFrq
        ElseIf ComAnalysis.RayInterFace = 61 Then
        End If

        ' Only RayInterFace = 6 refreshes the MtfR arrays; for any other value, MTFG takes
        ' whatever those arrays held before. Index 0 is set to 1, which matches the division by
        ' SumY at zero frequency.
        ComAnalysis.MtfFrequency(0) = 0
        ComAnalysis.MTFG(1, 0) = 1
        ComAnalysis.MTFG(2, 0) = 1
        For iFrq = 1 To ComAnalysis.MTFstepNbr
            ComAnalysis.MTFG(1, iFrq) = MtfRM(0, iFrq)
            ComAnalysis.MTFG(2, iFrq) = MtfRS(0, iFrq)
        Next iFrq

        ' Restores the default cursor once the curves are stored.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

End Class
