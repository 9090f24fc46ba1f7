' Computes the modulation transfer function of the current point-spread image over a series of
' spatial frequencies and fills the MTFG table. In interface mode 6 it sums the PointSpread grid
' directly against cosines and sines of the WorkX and WorkY coordinates. In mode 61, or mode 7
' with iCheckOPD equal to 2, the FFT or direct OTF routines run instead. The per-frequency results
' are then copied into MTFG, optionally passed through AdjustMTF, and the saved interface mode is
' restored.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form
	Private Sub PspreadF_MTF(ByRef iWave As Object)
		'*****************************************************
        'module "Pspread.F5FCT.MTF" (Fortran) --> Visual Basic
		'*****************************************************
        Dim SUM0 As Double
        Dim i As Short
        Dim j As Short
        Dim CosMit As Double
        Dim SinMit As Double
        Dim OpticLimitTransverse As Double
        Dim OpticLimitRadial As Double
        Dim z001 As Double
        If tempRayInterFace = 6 Then
            SUM0 = 0.0#
            ' PointSpread is offset by one in both indices, so grid cell (1,1) is element (2,2).
            ' SUM0 is the total energy, and dividing by it makes every result equal 1 at zero
            ' frequency.
            For j = 1 To NimgGrid
                For i = 1 To NimgGrid
                    SUM0 = SUM0 + PointSpread(j + 1, i + 1)
                Next i
            Next j

            Frequency = 0.0#
            ' Frequencies step up from zero by MTFfrqInterval, so an interval of 5 with three
            ' steps gives 5, 10 and 15.
            For iFrq = 1 To MTFstepNbr
                Frequency = Frequency + MTFfrqInterval
                MtfFrequency(iFrq) = Frequency
                RSw = 0.0#
                RS = 0.0#
                RMC = 0.0#
                RMS = 0.0#
                RM = 0.0#
                ' RS keeps only the cosine term along X, which is the real part of the transform
                ' in that direction.
                For j = 1 To NimgGrid
                    SinMit = 0.0#
                    For i = 1 To NimgGrid
                        SinMit = SinMit + PointSpread(j + 1, i + 1) * Math.Cos(2.0# * Pi() * Frequency * WorkX(i))
                    Next i
                    RS = RS + SinMit
                Next j


                For i = 1 To NimgGrid
                    CosMit = 0.0#
                    SinMit = 0.0#
                    For j = 1 To NimgGrid
                        ' When RayAiming is 1, the Y coordinates are divided by the cube of
                        ' ChiefMemory(12) before the transform.
                        If RayAiming <> 1 Then
                            CosMit = CosMit + PointSpread(j + 1, i + 1) * Math.Cos(2.0# * Pi() * Frequency * WorkY(j))
                            SinMit = SinMit + PointSpread(j + 1, i + 1) * Math.Sin(2.0# * Pi() * Frequency * WorkY(j))

                        ElseIf RayAiming = 1 Then
                            CosMit = CosMit + PointSpread(j + 1, i + 1) * Math.Cos(2.0# * Pi() * Frequency * WorkY(j) / (ChiefMemory(12) ^ 3))
                            SinMit = SinMit + PointSpread(j + 1, i + 1) * Math.Sin(2.0# * Pi() * Frequency * WorkY(j) / (ChiefMemory(12) ^ 3))
                        End If
                    Next j
                    RMC = RMC + CosMit
                    RMS = RMS + SinMit
                Next i
                ' SUM0 must be nonzero, because an all-zero spread makes these Double divisions
                ' give NaN or infinity.
                RS = RS / SUM0
                RMC = RMC / SUM0
                RMS = RMS / SUM0
                ' RM is the modulus of the Y transform, so RMC 0.6 and RMS 0.8 give 1.0.
                RM = Math.Sqrt(RMC * RMC + RMS * RMS)
                MtfRS(0, iFrq) = RS
                MtfRMC(0, iFrq) = RMC
                MtfRMS(0, iFrq) = RMS
                MtfRM(0, iFrq) = RM
            Next iFrq
        ElseIf tempRayInterFace = 61 Or (tempRayInterFace = 7 And iCheckOPD = 2) Then
            If (FftDirectFlag = 0) Then
                Exe_FFT2forOTF(iWave)
                '*****modified MTF, fft doesn't scale
                FFT_MTFa(iWave)
            Else
                Exe_DirectOTF(iWave)
            End If
        End If

        ' Index 0 holds zero frequency, where a normalised MTF is 1 in both rows.
        MtfFrequency(0) = 0.0#
        MTFG(1, 0) = 1.0#
        MTFG(2, 0) = 1.0#
        OpticLimitTransverse = CutOffFrq * (ChiefMemory(12) ^ 3)
        OpticLimitRadial = CutOffFrq * ChiefMemory(12)
        For iFrq = 1 To MTFstepNbr
            ' Row 1 of MTFG takes the Y modulus and row 2 takes the X cosine value.
            MTFG(1, iFrq) = MtfRM(0, iFrq)
            MTFG(2, iFrq) = MtfRS(0, iFrq)

            If RayAiming <> 1 Then
                ' AdjustMTF returns its result through z001, which is written back. This step is
                ' skipped when RayAiming is 1.
                AdjustMTF(iWave, MtfFrequency(iFrq), MTFG(1, iFrq), z001, 1, "D")
                MTFG(1, iFrq) = z001
                AdjustMTF(iWave, MtfFrequency(iFrq), MTFG(2, iFrq), z001, 0, "D")
                MTFG(2, iFrq) = z001
            End If
            ' When TADexist and RayObjYV are both zero, both branches make row 1 equal to row 2.
            If TADexist = 0.0# And RayObjYV = 0.0# Then
                If FftDirectFlag = 0 Then
                    MTFG(1, iFrq) = MTFG(2, iFrq)
                Else
                    MTFG(1, iFrq) = MTFG(2, iFrq)
                End If
            End If
        Next iFrq

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Once results are stored, the interface mode saved in tempRayInterFace is restored and
        ' file number 9 is closed.
        RayInterFace = tempRayInterFace
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        FileClose(9) ':=CLOSE(file 9)
    End Sub
End Class
