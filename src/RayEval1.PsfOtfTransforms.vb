' Computes the point spread function (PSF) and the transfer function for one wavelength, by two
' routes: direct summation of pupil phasors, and 2-D FFT. The direct route runs Exe_DirectPSF保存
' first, which fills ComAnalysis.PointSpreadTemp and the grid spacing (PatchDel, PatchHalfInt);
' Exe_DirectOTF then reads both. In the FFT route, Exe_FFT2forPSF fills ComAnalysis.PointSpread,
' and Exe_FFT2forOTF transforms that array and overwrites it. Each wavelength's contribution is
' added into PointSpread, YCdata or the Mtf arrays, weighted by WaveWgt(iWave)/TotalWgt, and none
' of these routines clears those accumulators. A pass with AberrationFree = 1 records
' FreeIntensity; later FFT passes with AberrationFree = 0 divide by it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form
	




    ''' <summary>
    ''' Builds the PSF on an NimgGrid square patch. For each image point it sums unit phasors
    ''' exp(i·k·OPD) over every pupil sample whose AmpMap value is nonzero. Only the left columns
    ''' and the centre column are computed; the right half is then mirrored from them. The result is
    ''' also flattened into the DEFINI arrays.
    ''' </summary>
    Private Sub Exe_DirectPSF保存(ByRef iWave As Object)
        Dim Pi As Double
        ' These two arrays hold the real (cosine) and imaginary (sine) phasor sums for each image
        ' point.
        Dim PSFcos(ComAnalysis.NimgGrid, ComAnalysis.NimgGrid) As Double
        Dim PSFval As Double
        Dim PSFsin(ComAnalysis.NimgGrid, ComAnalysis.NimgGrid) As Double
        Pi = 3.14159265358979
        ' PointSpreadTemp is reallocated on every call, so it holds this wavelength alone;
        ' PointSpread keeps the weighted sum across calls.
        ReDim ComAnalysis.PointSpreadTemp(ComAnalysis.NimgGrid, ComAnalysis.NimgGrid)
        ReDim WaveMapTemp(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        Dim OPD, WaveNum As Double
        Dim ObsCnt, Cnt As Integer
        Dim XX, YY As Double
        Dim jm, jn, ii, jj As Integer
        Dim ResumeFlag As Integer = 0
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' After any runtime error, the handler at L2 reports it, sets ResumeFlag and resumes at
        ' the statement after the one that failed, so the loops carry on.
        On Error GoTo L2
        For ii = 1 To ComAnalysis.NimgGrid
            For jj = 1 To ComAnalysis.NimgGrid
                ComAnalysis.PointSpreadTemp(ii, jj) = 0
            Next jj
        Next ii
        For jm = 1 To ComAnalysis.NfftGrid
            For jn = 1 To ComAnalysis.NfftGrid
                If ComAnalysis.AberrationFree <> 0 Then
                    WaveMapTemp(jm, jn) = 0
                Else
                    WaveMapTemp(jm, jn) = WaveMap(jm, jn)
                End If
            Next jn
        Next jm
        ' With no patch size set, the spacing is WaveLen(iWaveCutOff)·0.001·FNBY/2, because
        ' NpupilDev cancels out. For example, 550 → 0.55·4/2 = 1.1 when FNBY is 4. Otherwise the
        ' patch IntensityPatch spans NimgGrid−1 intervals.
        If ComAnalysis.IntensityPatch = 0 Then
            ComAnalysis.PatchDel = ComAnalysis.WaveLen(ComAnalysis.iWaveCutOff) * 0.001 * ComAnalysis.FNBY * ComAnalysis.NpupilDev / (ComAnalysis.NpupilDev * 2)
        Else
            ComAnalysis.PatchDel = ComAnalysis.IntensityPatch / (ComAnalysis.NimgGrid - 1)
        End If
        ' With NimgGrid = 5, NimgGrid2 = 2 and PatchDel = 1.1, WorkX is −2.2, −1.1, 0, 1.1, 2.2.
        ' WorkY runs the other way, so row 1 is the top (+Y).
        ComAnalysis.PatchHalfInt = ComAnalysis.PatchDel * ComAnalysis.NimgGrid2
        For ii = 1 To ComAnalysis.NimgGrid
            WorkY(ii) = ComAnalysis.PatchHalfInt - (ii - 1) * ComAnalysis.PatchDel
        Next ii
        For jj = 1 To ComAnalysis.NimgGrid
            WorkX(jj) = -ComAnalysis.PatchHalfInt + (jj - 1) * ComAnalysis.PatchDel
        Next jj
        ' Wave number 2π/λ, using the same 0.001 scaling of WaveLen as the phase term.
        WaveNum = 2 * Pi / (ComAnalysis.WaveLen(iWave) * 0.001)
        ResumeFlag = 0
        For ii = 1 To ComAnalysis.NimgGrid
            YY = WorkY(ii)
            ' Only columns up to the centre (NimgGrid2+1) are evaluated; the loop at 103 fills the
            ' rest by symmetry in X.
            For jj = 1 To ComAnalysis.NimgGrid2 + 1
                XX = WorkX(jj)
                PSFcos(ii, jj) = 0
                PSFsin(ii, jj) = 0
                ' The wavefront is reset for every image point, so the tilt added for the previous
                ' point is not carried over.
                For jm = 1 To ComAnalysis.NfftGrid
                    For jn = 1 To ComAnalysis.NfftGrid
                        WaveMapTemp(jm, jn) = If(ComAnalysis.AberrationFree <> 0, 0, WaveMap(jm, jn))
                    Next jn
                Next jm
                Cnt = 0
                For jm = 1 To ComAnalysis.NfftGrid
                    For jn = 1 To ComAnalysis.NfftGrid
                        If AmpMap(jm, jn) <> 0 Then
                            ' After an error has been resumed, the first pupil sample processed
                            ' here shows a one-off diagnostic, then clears the flag.
                            If ResumeFlag <> 0 Then
                                MsgBox("jm, jn, i =" & jm & "  " & jn & "  " & Cnt, MsgBoxStyle.OkOnly)
                                MsgBox("ResumeFlag = " & ResumeFlag, MsgBoxStyle.OkOnly)
                                ResumeFlag = 0
                            End If
                            ' The linear tilt that moves the evaluation point to (XX, YY) is the
                            ' exit-pupil coordinate dotted with the image coordinate, divided by
                            ' the reference sphere radius SphereImR.
                            OPD = (ExitY(jm, jn) * YY + ExitX(jm, jn) * XX) / ComAnalysis.SphereImR
                            WaveMapTemp(jm, jn) = If(ComAnalysis.AberrationFree <> 0, 0, WaveMap(jm, jn)) + OPD
                        End If
                    Next jn
                Next jm
                MatrixOut_Array("WaveMapTemp")
                ' The PSF value is the squared magnitude of the phasor sum over the sampled pupil
                ' points.
                For jm = 1 To ComAnalysis.NfftGrid
                    For jn = 1 To ComAnalysis.NfftGrid
                        If AmpMap(jm, jn) <> 0 Then
                            Cnt = Cnt + 1
                            OPD = WaveMapTemp(jm, jn)
                            PSFcos(ii, jj) = PSFcos(ii, jj) + System.Math.Cos(WaveNum * OPD)
                            PSFsin(ii, jj) = PSFsin(ii, jj) + System.Math.Sin(WaveNum * OPD)
                        End If
                    Next jn
                Next jm
                ' Dividing by Cnt² makes equal phases give 1. For example, 100 samples all at OPD
                ' 0 give cos sum 100 and sin sum 0, so 10000/10000 = 1.
                If Cnt > 0 Then
                    PSFval = PSFcos(ii, jj) ^ 2 + PSFsin(ii, jj) ^ 2
                    PSFval = PSFval / Cnt ^ 2
                    ComAnalysis.PointSpreadTemp(ii, jj) = PSFval
                    ComAnalysis.PointSpread(ii, jj) = ComAnalysis.PointSpread(ii, jj) + PSFval * ComAnalysis.WaveWgt(iWave) / TotalWgt
                Else
                    PSFval = 0
                    ComAnalysis.PointSpreadTemp(ii, jj) = PSFval
                    ComAnalysis.PointSpread(ii, jj) = ComAnalysis.PointSpread(ii, jj) + PSFval * ComAnalysis.WaveWgt(iWave) / TotalWgt
                End If
            Next jj
        Next ii
        ' Column NimgGrid+1−jj gets column jj, for example 5←1 and 4←2 when NimgGrid is 5. This
        ' applies to both this wavelength's map and the running sum.
        For ii = 1 To ComAnalysis.NimgGrid
            For jj = 1 To ComAnalysis.NimgGrid2
                ComAnalysis.PointSpreadTemp(ii, ComAnalysis.NimgGrid + 1 - jj) = ComAnalysis.PointSpreadTemp(ii, jj)
                ComAnalysis.PointSpread(ii, ComAnalysis.NimgGrid + 1 - jj) = ComAnalysis.PointSpread(ii, jj)
            Next jj
        Next ii
        ' The aberration-free pass stores the accumulated peak at the patch centre as
        ' FreeIntensity.
        If ComAnalysis.AberrationFree = 1 Then
            ComAnalysis.FreeIntensity = ComAnalysis.PointSpread(ComAnalysis.NimgGrid2 + 1, ComAnalysis.NimgGrid2 + 1)
        End If
        ' The grid is flattened row by row into DEFINI, one entry per point. The routine quits
        ' with a message once more than 65536 points would be written.
        ObsCnt = 0
        For ii = 1 To ComAnalysis.NimgGrid
            For jj = 1 To ComAnalysis.NimgGrid
                ObsCnt = ObsCnt + 1
                If ObsCnt > 65536 Then
                    If ComAnalysis.Language = "ENG" Then
                        MsgBox("Nbr of Aperture Division exceeds the limit.", MsgBoxStyle.OkOnly)
                    Else
                        MsgBox("瞳分割数が制限を超えます", MsgBoxStyle.OkOnly)
                    End If
                    Exit Sub
                End If
                ' The Y coordinate is taken from the row mirrored about the centre, NimgGrid+1−ii.
                DEFINI.Xdatb(ObsCnt) = WorkY(ComAnalysis.NimgGrid + 1 - ii)
                DEFINI.Xdata(ObsCnt) = WorkX(jj)
                DEFINI.Ydata(ObsCnt) = ComAnalysis.PointSpreadTemp(ii, jj)
                DEFINI.YCdata(ObsCnt) = DEFINI.YCdata(ObsCnt) + DEFINI.Ydata(ObsCnt) * (ComAnalysis.WaveWgt(iWave) / TotalWgt)
                DEFINI.YFdata(ObsCnt) = 0
            Next jj
        Next ii
        DEFINI.NOBS = ObsCnt
        DEFINI.NDPstat = 1
        DEFINI.NDPend = DEFINI.NOBS
        ' File numbers 8 and 9 are closed on both the normal and the error exit.
        FileClose(8)
        FileClose(9)
        Exit Sub
L2:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        FileClose(9)
        FileClose(8)
        MsgBox("Err.number = " & Err.Number, MsgBoxStyle.OkOnly)
        ' VB error 76 is "Path not found"; every other error gets the generic message.
        If Err.Number = 76 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Folder path Not found.--RayEval1-Exe_DirectPSF", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("パスが見つかりません。--RayEval1-Exe_DirectPSF", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        Else
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Unexpected Error.--RayEval1-Exe_DirectPSF", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("予期しないエラーが発生しました--RayEval1-Exe_DirectPSF", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        End If
        ' Resume Next goes back to the statement after the failing one. The flag makes the pupil
        ' loop show where execution picked up.
        ResumeFlag = 1
        Resume Next
    End Sub

    ''' <summary>
    ''' Computes the transfer function at MTFstepNbr frequencies by directly summing cosine and sine
    ''' weights over PointSpreadTemp. It relies on PatchDel and PatchHalfInt from the direct PSF
    ''' run, and adds the weighted results into column 0 of the Mtf arrays.
    ''' </summary>
    Private Sub Exe_DirectOTF(ByRef iWave As Object)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim Pi As Double = 3.14159265358979
        ' This is the normaliser for every frequency. If it is zero, the Double divisions below
        ' give Infinity or NaN rather than raising an error.
        ComAnalysis.TotalIntensity = 0
        Dim ii, jj As Short
        Dim PSFval As Double
        For ii = 1 To ComAnalysis.NimgGrid
            For jj = 1 To ComAnalysis.NimgGrid
                ComAnalysis.TotalIntensity = ComAnalysis.TotalIntensity + ComAnalysis.PointSpreadTemp(ii, jj)
            Next jj
        Next ii
        Frequency = 0
        Dim PSFline, Xpos, Ypos, Wgt As Double
        Dim ValRS, ValRMC, ValRMS, ValRM As Double
        ' Frequencies are MTFfrqInterval·1 up to MTFfrqInterval·MTFstepNbr; zero frequency is
        ' never evaluated.
        For iFrq = 1 To ComAnalysis.MTFstepNbr
            Frequency = Frequency + ComAnalysis.MTFfrqInterval
            ComAnalysis.MtfFrequency(iFrq) = Frequency
            ValRS = 0
            ValRMC = 0
            ValRMS = 0
            ValRM = 0
            Wgt = ComAnalysis.WaveWgt(iWave) / TotalWgt
            ' Only the cosine term is summed along X. The PSF was mirrored about the centre
            ' column, so the sine terms cancel pairwise.
            For ii = 1 To ComAnalysis.NimgGrid
                For jj = 1 To ComAnalysis.NimgGrid
                    Xpos = -ComAnalysis.PatchHalfInt + (jj - 1) * ComAnalysis.PatchDel
                    PSFval = ComAnalysis.PointSpreadTemp(ii, jj)
                    ValRS = ValRS + PSFval * System.Math.Cos(2 * Pi * Frequency * Xpos)
                Next jj
            Next ii
            ' Along Y no symmetry is assumed, so both cosine and sine are kept. Each row's
            ' left-half columns count twice, standing in for their mirror images.
            For ii = 1 To ComAnalysis.NimgGrid
                Ypos = ComAnalysis.PatchHalfInt - (ii - 1) * ComAnalysis.PatchDel
                For jj = 1 To ComAnalysis.NimgGrid2
                    Xpos = -ComAnalysis.PatchHalfInt + (jj - 1) * ComAnalysis.PatchDel
                    PSFline = ComAnalysis.PointSpreadTemp(ii, jj)
                    ValRMC = ValRMC + PSFline * System.Math.Cos(2 * Pi * Frequency * Ypos) * 2
                    ValRMS = ValRMS + PSFline * System.Math.Sin(2 * Pi * Frequency * Ypos) * 2
                Next jj
                ' The centre column has no mirror partner, so it is added once.
                jj = ComAnalysis.NimgGrid2 + 1
                Xpos = -ComAnalysis.PatchHalfInt + (jj - 1) * ComAnalysis.PatchDel
                PSFline = ComAnalysis.PointSpreadTemp(ii, jj)
                ValRMC = ValRMC + PSFline * System.Math.Cos(2 * Pi * Frequency * Ypos)
                ValRMS = ValRMS + PSFline * System.Math.Sin(2 * Pi * Frequency * Ypos)
            Next ii
            ' The X response is the absolute normalised cosine sum. The Y response is the modulus
            ' of the normalised cosine and sine sums.
            ValRS = System.Math.Abs(ValRS) / ComAnalysis.TotalIntensity
            ValRMC = ValRMC / ComAnalysis.TotalIntensity
            ValRMS = ValRMS / ComAnalysis.TotalIntensity
            ValRM = System.Math.Sqrt(ValRMC * ValRMC + ValRMS * ValRMS)
            ' The values of RS, RMC, RMS and RM are added to each weighted result before it is
            ' accumulated.
            ValRS = RS + ValRS * Wgt
            ValRMC = RMC + ValRMC * Wgt
            ValRMS = RMS + ValRMS * Wgt
            ValRM = RM + ValRM * Wgt
            ' Results from successive wavelength calls add up in column 0 of each array.
            MtfRS(0, iFrq) = MtfRS(0, iFrq) + ValRS
            MtfRMC(0, iFrq) = MtfRMC(0, iFrq) + ValRMC
            MtfRMS(0, iFrq) = MtfRMS(0, iFrq) + ValRMS
            MtfRM(0, iFrq) = MtfRM(0, iFrq) + ValRM
        Next iFrq
    End Sub

    ''' <summary>
    ''' Turns ComAnalysis.PointSpread into a normalised 2-D transfer function through
    ''' FFTs.FFT2D_forOTF, and centres zero frequency in the grid. PointSpread is overwritten with
    ''' the transform modulus.
    ''' </summary>
    Private Sub Exe_FFT2forOTF(ByRef iWave As Object)
        ReDim ComAnalysis.DMTF(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ComAnalysis.DPTF(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ComAnalysis.DMTFcos(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ComAnalysis.DMTFsin(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ComAnalysis.DMTFcosT(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        ReDim ComAnalysis.DMTFsinT(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim Pi As Double = 3.14159265358979
        ComAnalysis.TotalIntensity = 0
        Dim ii, jj As Short
        Dim ImVal, ReVal, Mag2 As Double
        Dim N As Short
        Dim Peak As Double
        For ii = 1 To ComAnalysis.NfftGrid
            For jj = 1 To ComAnalysis.NfftGrid
                ' The total over the NfftGrid square is used to scale the modulus. A zero total
                ' yields Infinity or NaN.
                ComAnalysis.TotalIntensity = ComAnalysis.TotalIntensity + ComAnalysis.PointSpread(ii, jj)
            Next jj
        Next ii
        ' From the indexing used below, rows 1..N of the result hold real parts and rows N+1..2N
        ' hold imaginary parts.
        ComAnalysis.PointTemp = FFTs.FFT2D_forOTF(ComAnalysis.PointSpread)
        For ii = 1 To ComAnalysis.NfftGrid
            For jj = 1 To ComAnalysis.NfftGrid
                ReVal = ComAnalysis.PointTemp(ii, jj)
                ImVal = ComAnalysis.PointTemp(ComAnalysis.NfftGrid + ii, jj)
                Mag2 = ReVal * ReVal + ImVal * ImVal
                ComAnalysis.DMTFcosT(ii, jj) = ComAnalysis.PointTemp(ii, jj)
                ComAnalysis.DMTFsinT(ii, jj) = ComAnalysis.PointTemp(ComAnalysis.NfftGrid + ii, jj)
                ' PointSpread no longer holds the PSF after this loop; it holds |transform|.
                ComAnalysis.PointSpread(ii, jj) = System.Math.Sqrt(Mag2)
            Next jj
        Next ii
        For ii = 1 To ComAnalysis.NfftGrid
            For jj = 1 To ComAnalysis.NfftGrid
                ComAnalysis.PointSpread(ii, jj) = ComAnalysis.PointSpread(ii, jj) / ComAnalysis.TotalIntensity
            Next jj
        Next ii
        ' Index shift: with N = 8, ii = 1 maps to (1+4−1) Mod 8 + 1 = 5, and ii = 5 maps to 1.
        ' Zero frequency therefore lands at N/2+1. The cosine and sine arrays get the same shift,
        ' but they are neither divided by the total nor by the peak.
        N = ComAnalysis.NfftGrid
        For ii = 1 To ComAnalysis.NfftGrid
            For jj = 1 To ComAnalysis.NfftGrid
                ComAnalysis.DMTF(ii, jj) = ComAnalysis.PointSpread(CInt((ii + N / 2 - 1) Mod N + 1), CInt((jj + N / 2 - 1) Mod N + 1))
                ComAnalysis.DMTFcos(ii, jj) = ComAnalysis.DMTFcosT(CInt((ii + N / 2 - 1) Mod N + 1), CInt((jj + N / 2 - 1) Mod N + 1))
                ComAnalysis.DMTFsin(ii, jj) = ComAnalysis.DMTFsinT(CInt((ii + N / 2 - 1) Mod N + 1), CInt((jj + N / 2 - 1) Mod N + 1))
            Next jj
        Next ii
        ' Dividing by the element at NfftGrid2+1 scales that element to 1. This holds for any
        ' nonzero Peak; a zero Peak gives Infinity or NaN.
        Peak = ComAnalysis.DMTF(ComAnalysis.NfftGrid2 + 1, ComAnalysis.NfftGrid2 + 1)
        For ii = 1 To ComAnalysis.NfftGrid
            For jj = 1 To ComAnalysis.NfftGrid
                ComAnalysis.DMTF(ii, jj) = ComAnalysis.DMTF(ii, jj) / Peak
            Next jj
        Next ii
    End Sub

    ''' <summary>
    ''' Computes the PSF by FFT of the pupil function built from WaveMap (phase) and AmpMap
    ''' (amplitude). It sets the image grid from NfftGrid and either records the aberration-free
    ''' reference or normalises against it. Normalised points are then exported to DEFINI.
    ''' </summary>
    Private Sub Exe_FFT2forPSF(ByRef iWave As Object)
        Dim ii, jj, N, Cnt As Integer
        Dim SaveMap(ComAnalysis.NfftGrid, ComAnalysis.NfftGrid) As Object
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        For ii = 1 To ComAnalysis.NfftGrid
            For jj = 1 To ComAnalysis.NfftGrid
                ' A nonzero AberrationFree saves the wavefront and zeroes it. Otherwise WaveMap is
                ' converted in place to phase (×2π/λ), so it holds radians after this call.
                If ComAnalysis.AberrationFree <> 0 Then
                    SaveMap(ii, jj) = WaveMap(ii, jj)
                    WaveMap(ii, jj) = 0
                Else
                    WaveMap(ii, jj) = WaveMap(ii, jj) * 2 * LibSpline.Pi() / (ComAnalysis.WaveLen(iWave) * 0.001)
                End If
            Next jj
        Next ii
        ComAnalysis.PointTemp = FFTs.FFT2D(WaveMap, AmpMap)
        ' The saved wavefront is written back only when AberrationFree equals exactly 1.
        If ComAnalysis.AberrationFree = 1 Then
            For ii = 1 To ComAnalysis.NfftGrid
                For jj = 1 To ComAnalysis.NfftGrid
                    WaveMap(ii, jj) = CDbl(SaveMap(ii, jj))
                Next jj
            Next ii
        End If
        ' NfftGrid = 64 gives NimgGrid = 63 and NimgGrid2 = 31, an odd image grid whose centre
        ' index is 32.
        ComAnalysis.NimgGrid = ComAnalysis.NfftGrid - 1
        ComAnalysis.NimgGrid2 = CShort((ComAnalysis.NimgGrid - 1) / 2)
        If ComAnalysis.IntensityPatch = 0 Then
            ' With no patch size set, the spacing is λ·0.001·FNBY·NpupilDev/NfftGrid. For example,
            ' 0.55·4·32/64 = 1.1.
            ComAnalysis.PatchDel = ComAnalysis.WaveLen(ComAnalysis.iWaveCutOff) * 0.001 * ComAnalysis.FNBY * (ComAnalysis.NpupilDev / ComAnalysis.NfftGrid)
        Else
            ComAnalysis.PatchDel = ComAnalysis.IntensityPatch / (ComAnalysis.NimgGrid - 1)
        End If
        ComAnalysis.PatchHalfInt = ComAnalysis.PatchDel * ComAnalysis.NimgGrid2
        For ii = 1 To ComAnalysis.NimgGrid
            ' Y positions are offset by YshiftRSPH; X positions are not.
            WorkY(ii) = ComAnalysis.PatchHalfInt - (ii - 1) * ComAnalysis.PatchDel + ComAnalysis.YshiftRSPH
        Next ii
        For jj = 1 To ComAnalysis.NimgGrid
            WorkX(jj) = -ComAnalysis.PatchHalfInt + (jj - 1) * ComAnalysis.PatchDel
        Next jj
        For ii = 1 To ComAnalysis.NfftGrid
            For jj = 1 To ComAnalysis.NfftGrid
                ' Intensity is re²+im², stored back into the real half of PointTemp.
                ComAnalysis.PointTemp(ii, jj) = ComAnalysis.PointTemp(ii, jj) ^ 2 + ComAnalysis.PointTemp(ComAnalysis.NfftGrid + ii, jj) ^ 2
            Next jj
        Next ii
        N = ComAnalysis.NfftGrid
        For ii = 1 To ComAnalysis.NfftGrid
            For jj = 1 To ComAnalysis.NfftGrid
                ' The same half-grid shift as in Exe_FFT2forOTF moves FFT index 1 to N/2+1.
                ComAnalysis.PointSpread(ii, jj) = ComAnalysis.PointTemp(CInt((ii + N / 2 - 1) Mod N + 1), CInt((jj + N / 2 - 1) Mod N + 1))
            Next jj
        Next ii
        ComAnalysis.TotalIntensity = 0
        For ii = 1 To ComAnalysis.NfftGrid
            For jj = 1 To ComAnalysis.NfftGrid
                ComAnalysis.TotalIntensity = ComAnalysis.TotalIntensity + ComAnalysis.PointSpread(ii, jj)
            Next jj
        Next ii
        ' The aberration-free pass stores its peak and a copy of the whole PSF, and skips the
        ' DEFINI export.
        If ComAnalysis.AberrationFree = 1 Then
            ComAnalysis.FreeIntensity = ComAnalysis.PointSpread(ComAnalysis.NfftGrid2 + 1, ComAnalysis.NfftGrid2 + 1)
            For ii = 1 To ComAnalysis.NfftGrid
                For jj = 1 To ComAnalysis.NfftGrid
                    ComAnalysis.FreePointSpread(ii, jj) = ComAnalysis.PointSpread(ii, jj)
                Next jj
            Next ii
        Else
            ' Only AberrationFree = 0 divides by the stored aberration-free peak, which needs an
            ' earlier pass with AberrationFree = 1. If FreeIntensity is zero, the result is
            ' Infinity or NaN.
            If ComAnalysis.AberrationFree = 0 Then
                For ii = 1 To ComAnalysis.NfftGrid
                    For jj = 1 To ComAnalysis.NfftGrid
                        ComAnalysis.PointSpread(ii, jj) = ComAnalysis.PointSpread(ii, jj) / ComAnalysis.FreeIntensity
                    Next jj
                Next ii
            End If
            ' Export reads PointSpread(ii+1, jj+1), so row and column 1 are skipped. The NimgGrid
            ' points then centre on N/2+1; for example, index 32 of 63 maps to 33 of 64.
            Cnt = 0
            For ii = 1 To ComAnalysis.NimgGrid
                For jj = 1 To ComAnalysis.NimgGrid
                    Cnt = Cnt + 1
                    If Cnt > 65536 Then
                        If ComAnalysis.Language = "ENG" Then
                            MsgBox("Nbr Of Aperture Division exceeds the limit.", MsgBoxStyle.OkOnly)
                        Else
                            MsgBox("瞳分割数が制限を超えます", MsgBoxStyle.OkOnly)
                        End If
                        Exit Sub
                    End If
                    DEFINI.Xdatb(Cnt) = WorkY(ii)
                    DEFINI.Xdata(Cnt) = WorkX(jj)
                    DEFINI.Ydata(Cnt) = ComAnalysis.PointSpread(ii + 1, jj + 1)
                    DEFINI.YCdata(Cnt) = DEFINI.YCdata(Cnt) + ComAnalysis.PointSpread(ii + 1, jj + 1) * (ComAnalysis.WaveWgt(iWave) / TotalWgt)
                    DEFINI.YFdata(Cnt) = 0
                Next jj
            Next ii
            DEFINI.NOBS = Cnt
            DEFINI.NDPstat = 1
            DEFINI.NDPend = DEFINI.NOBS
        End If
    End Sub
End Class
