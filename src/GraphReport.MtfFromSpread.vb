' Turns point-spread and spline data into tangential and sagittal MTF curves for the report graph.
' PspreadF_MTF fills MtfRS and MtfRM, either by summing cosine and sine products over the
' PointSpread grid or through the FFT or direct OTF routines. It then copies the curves into MTFG
' and trims them with AdjustMTF. AkimaMTFa fits an Akima spline to DEFINI.Xdata/Ydata, evaluates
' it at each MtfFrequency and adds the result to the wavelength-weighted total. All of them share
' the class-level loop index iFrq and the MtfFrequency table, so frequencies must be filled before
' any MTF is read.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Math
Imports System
Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Zeroes an MTF value above a diffraction cut-off. The frequency is read through the shared
    ''' iFrq, not Tfrq, so callers must have iFrq pointing at the same step.
    ''' </summary>
    Private Sub AdjustMTF(ByRef iWave As Short, ByRef Tfrq As Double, ByRef MtfIn As Double, ByRef FactedMTF As Double, ByRef TorS As Short, ByRef GorD As String)
        '*** Cuts the MTF off above the cut-off frequency
        Dim CutOffFrqD As Double
        ' Both branches give the same value and use wavelength 1 whatever iWave is, so GorD does
        ' not change the result.
        If GorD = "D" Then
            CutOffFrqD = 2 * ImgNA / (WaveLen(1) * 0.001)
        Else
            CutOffFrqD = 2 * ImgNA / (WaveLen(1) * 0.001)
        End If

        Dim Factor As Double
        ' The tangential limit scales by ChiefMemory(12) cubed and the sagittal limit by it once.
        ' For example, with ImgNA 0.25, WaveLen(1) 0.5 and ChiefMemory(12) 0.8, the base is 1000,
        ' tangential 512 and sagittal 800.
        Dim CutOffFrqT As Double = CutOffFrqD * DEFINI.ChiefMemory(12) ^ 3
        Dim CutOffFrqS As Double = CutOffFrqD * DEFINI.ChiefMemory(12)
        ' Abs keeps the limits positive if ChiefMemory(12) is negative. Otherwise every frequency
        ' would exceed them and be zeroed.
        CutOffFrqT = Abs(CutOffFrqT)
        CutOffFrqS = Abs(CutOffFrqS)
        Factor = 1.0#

        ' TorS 1 selects the tangential limit and any other value the sagittal one. In the example
        ' above, frequency 600 is zeroed for tangential but kept for sagittal.
        If TorS = 1 Then
            If MtfFrequency(iFrq) > CutOffFrqT Then Factor = 0.0#
            FactedMTF = MtfIn * Factor
        Else
            If MtfFrequency(iFrq) > CutOffFrqS Then Factor = 0.0#
            FactedMTF = MtfIn * Factor
        End If
    End Sub

    ''' <summary>
    ''' TanOrSagi 0 writes the curve into MtfRS and any other value writes it into MtfRM. Each call
    ''' adds its weighted share to row 0, so row 0 must be cleared before the first wavelength.
    ''' </summary>
    Private Sub AkimaMTFa(ByRef iWave, ByRef TanOrSagi)
        '*** To calculate real part of MTF using Akima spline
        Dim IntervalCandi As Double
        Dim YFirstDerivat As Double
        Dim TcalcD, ScalcD As Double
        Dim NextInterval As Double
        Dim Lastinterval As Double
        Dim DeltaC As Double
        Dim DeltaYc As Double

        Dim NData As Short
        Dim NputX As Short
        Dim k As Short
        Dim SplineY2 As Short
        Dim LastStep As Short
        Dim GraphXY As Short
        Dim OTFnumeric As Short
        Dim CutOffFrq As Double

        Dim Kcheck As Short
        Dim IncNo As Short
        Dim TinyaR, sinya, deltya As Double
        Dim ObjAngle As Single
        Dim AngleNP As Single

        Dim Factor5OL As Double
        Dim Factor7OL As Double
        Dim pupil As Single
        Dim frequ As Double
        Dim NotMTF As Single
        Dim NotMS As Integer
        Dim NfftGrid1 As Integer
        Dim Nunit As Double
        Dim NOTaround As Integer

        ' RealNAFlag 1 swaps ImgNA for RealNA in the cut-off, and this routine uses the current
        ' iWave rather than wavelength 1.
        If RealNAFlag = 1 Then
            CutOffFrq = 2 * RealNA / (WaveLen(iWave) * 0.001) 'real part MTF
        Else
            CutOffFrq = 2 * ImgNA / (WaveLen(iWave) * 0.001) 'real part MTF
        End If


        NData = 1
        NputX = NfftGrid2

        ' With NData 1, the spline gets NfftGrid2 knots. OTFnumeric sizes the coefficient buffer:
        ' for NfftGrid2 64 that is 3+64+252-1 = 318.
        LastStep = NputX - NData
        GraphXY = NputX - NData + 1
        OTFnumeric = 3 + GraphXY + (GraphXY - 1) * 4 - 1
        '-------------------------------------------------
        'Akima Spline
        Dim AkimaX() As Double
        ReDim AkimaX(GraphXY - 1)
        Dim AkimaY() As Double
        ReDim AkimaY(GraphXY - 1)
        Dim SplineData() As Double
        ReDim SplineData(OTFnumeric)

        ' The first knot is pinned at frequency 0 with value 1. Only knots 1 onward come from
        ' Xdata/Ydata.
        AkimaX(0) = 0.0#
        AkimaY(0) = 1.0#
        For k = 1 To GraphXY - 1
            AkimaX(k) = DEFINI.Xdata(k)
            AkimaY(k) = DEFINI.Ydata(k)
        Next
        SplineY2 = LastStep
        ' SplineData must be filled here before SplineDifferentiation reads it in the loop below.
        BuildAkimaSpline(AkimaX, AkimaY, GraphXY, SplineData)
        '--------------------------------------------------------------------

        Factor5OL = CutOffFrq * DEFINI.ChiefMemory(12) ^ 3
        Factor7OL = CutOffFrq * DEFINI.ChiefMemory(12)
        '--------------------------------- MTF graph going
        For iFrq = 1 To MTFstepNbr
            If TanOrSagi = 0 Then
                ' Tangential direction   based object size

                TcalcD = MtfFrequency(iFrq)
                TcalcD = Abs(TcalcD)
                ' The value returned in YFirstDerivat becomes the tangential MTF at this
                ' frequency.
                SplineDifferentiation(SplineData, MtfFrequency(iFrq), YFirstDerivat, _
                                            IntervalCandi, ScalcD)
                RS = YFirstDerivat
                '
                If RayAiming = 1 Then
                End If


                If RayAiming = 1 Then
                    frequ = 1.0# - MtfFrequency(iFrq) / Factor7OL
                End If

                ' Negative spline values are folded to positive, so the stored curve is never
                ' below zero.
                If RS < 0.0# Then
                    RS = Abs(RS)
                End If

                MtfRS(iWave, iFrq) = RS

                ' Each wavelength adds RS times WaveWgt/TotalWgt. With weights 1 and 3 out of 4,
                ' values 0.8 and 0.4 give 0.8·0.25 + 0.4·0.75 = 0.5.
                MtfRS(0, iFrq) = MtfRS(0, iFrq) + RS * WaveWgt(iWave) / TotalWgt      ' Gen RS

            Else
                'sagital direction  based object size
                '   Sagi

                TcalcD = MtfFrequency(iFrq)
                TcalcD = Abs(TcalcD)
                SplineDifferentiation(SplineData, MtfFrequency(iFrq), YFirstDerivat, _
                                               IntervalCandi, ScalcD)
                RM = YFirstDerivat
                If RayAiming = 1 Then
                End If


                If RayAiming = 1 Then
                    frequ = 1.0# - MtfFrequency(iFrq) / Factor5OL
                End If

                If RM < 0.0# Then
                    RM = Abs(RM)
                End If

                ' The sagittal path mirrors the tangential one but writes into MtfRM.
                MtfRM(iWave, iFrq) = RM


                MtfRM(0, iFrq) = MtfRM(0, iFrq) + RM * WaveWgt(iWave) / TotalWgt
            End If


        Next iFrq


    End Sub

	''' <summary>
	''' Builds MtfRS and MtfRM row 0 for the current interface mode, then derives the graph rows
	''' MTFG(1) and MTFG(2) from them.
	''' </summary>
	Private Sub PspreadF_MTF(ByRef iWave)
		'=============================================================================
		'*****  To calculate MTF based Point-Spread Function *****
		'=============================================================================
		
		Dim Ok As Double
		Dim SumPowParY, SumCosCorY, SumCosRelY As Double
		
		Dim TotalPow As Double
		
		Dim ix, iy As Short
		Dim Nunit As Double
		Dim NimgGrid1 As Short
		Dim NimgGrid2 As Short
		Dim CutOffFrq1 As Double
		Dim CutOffFrq2 As Double
		
		
        ' Mode 6 integrates the PSF directly. Grid cells are read at offset +1, so indices 2
        ' through NimgGrid+1 are used.
        If tempRayInterFace = 6 Then
            '=========== Calculation of total sum of energy
            TotalPow = 0.0
            For ix = 1 To NimgGrid
                For iy = 1 To NimgGrid
                    TotalPow = TotalPow + PointSpread(ix + 1, iy + 1)
                Next iy
            Next ix

            Dim StepNumerator As Short
            Dim SumPowRelY As Double
            ' Frequencies start one interval above zero: interval 10 gives 10, 20, 30 for steps 1
            ' to 3. Row 0 is filled separately below.
            Frequency = 0.0#
            For iFrq = 1 To MTFstepNbr
                Frequency = Frequency + MTFfrqInterval
                MtfFrequency(iFrq) = Frequency
                RSw = 0.0#
                RS = 0.0#
                RMC = 0.0#
                RMS = 0.0#
                RM = 0.0#

                For ix = 1 To NimgGrid
                    SumPowRelY = 0.0#
                    For iy = 1 To NimgGrid
                        ' Only the cosine term along WorkX is summed for RS, so RS is a real part
                        ' and can be negative.
                        SumPowRelY = SumPowRelY + PointSpread(ix + 1, iy + 1) * Cos(2 * Pi() * Frequency * WorkX(iy))
                    Next iy
                    '  ==================================================================
                    '   (4) Calculation of Relative Integrationin y (meridional ) direction
                    '  ==================================================================
                    RS = RS + SumPowRelY
                Next ix
                '  ========================================================
                '  (5) Calculation of Parellel integration in x (sagital) direction
                For iy = 1 To NimgGrid
                    SumPowParY = 0.0#
                    SumCosRelY = 0.0#
                    For ix = 1 To NimgGrid
                        If RayAiming <> 1 Then
                            ' RM takes both cosine and sine along WorkY, so it becomes a modulus
                            ' that ignores phase.
                            SumPowParY = SumPowParY + PointSpread(ix + 1, iy + 1) * Cos(2 * Pi() * Frequency * WorkY(ix))
                            SumCosRelY = SumCosRelY + PointSpread(ix + 1, iy + 1) * Sin(2 * Pi() * Frequency * WorkY(ix))
                        ElseIf RayAiming = 1 Then
                            ' With ray aiming, the y coordinate is divided by ChiefMemory(12)
                            ' cubed, which stretches the frequency scale in this direction.
                            SumPowParY = SumPowParY + PointSpread(ix + 1, iy + 1) * _
                            Cos(2 * Pi() * Frequency * WorkY(ix) / (DEFINI.ChiefMemory(12) ^ 3))
                            SumCosRelY = SumCosRelY + PointSpread(ix + 1, iy + 1) * _
                            Sin(2 * Pi() * Frequency * WorkY(ix) / (DEFINI.ChiefMemory(12) ^ 3))
                        End If
                    Next ix
                    RMC = RMC + SumPowParY
                    RMS = RMS + SumCosRelY
                Next iy
                '============= Normalization by Power
                RS = RS / TotalPow
                RMC = RMC / TotalPow
                RMS = RMS / TotalPow
                RM = Sqrt(RMC * RMC + RMS * RMS)
                MtfRS(0, iFrq) = RS
                MtfRMC(0, iFrq) = RMC
                MtfRMS(0, iFrq) = RMS
                MtfRM(0, iFrq) = RM

            Next iFrq
        ElseIf tempRayInterFace = 61 Or (tempRayInterFace = 7 And iCheckOPD = 2) Then
            ' FftDirectFlag 0 runs the FFT route followed by FFT_MTFa. Any other value uses the
            ' direct OTF routine.
            If FftDirectFlag = 0 Then
                '========== MTF DIRECT CALCULATION
                Call Exe_FFT2forOTF(iWave)

                Call FFT_MTFa(iWave)


            Else
                Call Exe_DirectOTF(iWave)
            End If
        End If


        ' Point 0 of both graph rows is fixed at MTF 1 and frequency 0 to match the spline anchor.
        MtfFrequency(0) = 0.0#
        MTFG(1, 0) = 1.0#
        MTFG(2, 0) = 1.0#

        Dim CutOffFreqOL As Double
        CutOffFrq1 = CutOffFrq * DEFINI.ChiefMemory(12) ^ 3
        CutOffFrq2 = CutOffFrq * DEFINI.ChiefMemory(12)

        For iFrq = 1 To MTFstepNbr


                MTFG(1, iFrq) = MtfRM(0, iFrq)
                MTFG(2, iFrq) = MtfRS(0, iFrq)

                ' Cut-off trimming is skipped when ray aiming is on. Otherwise row 1 uses the
                ' tangential limit and row 2 the sagittal one.
                If RayAiming = 1 Then
                Else
                    Call AdjustMTF(iWave, MtfFrequency(iFrq), MTFG(1, iFrq), Ok, 1, "D")
                    MTFG(1, iFrq) = Ok
                    Call AdjustMTF(iWave, MtfFrequency(iFrq), MTFG(2, iFrq), Ok, 0, "D")
                    MTFG(2, iFrq) = Ok
                End If

                ' When TADexist and RayObjYV are both 0, row 1 is overwritten by row 2, whatever
                ' FftDirectFlag is.
                If DEFINI.TADexist = 0 And DEFINI.RayObjYV = 0 Then
                    If FftDirectFlag = 0 Then
                        MTFG(1, iFrq) = MTFG(2, iFrq)
                    Else
                        MTFG(1, iFrq) = MTFG(2, iFrq)
                    End If
                End If

        Next iFrq
        Cursor.Current = Cursors.Default

        ' Restores the interface mode saved in tempRayInterFace for later calls.
        RayInterFace = tempRayInterFace
        Cursor.Current = Cursors.Default


        ' Closes file number 9, so it must be open under that number by this point.
        FileClose(9)

    End Sub
End Class
