Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module NMinterface

    Private Sub StatSpdData2(ByRef iOptWave As Object, ByRef iWave As Object, ByRef Nspdi As Object)

        'This function is used to compute the REAL value of
        'statistical quantities associated with a measured quantity for a set (spd)

        Dim I As Integer
        Dim J As Short
        Dim kk As Integer
        Dim SumXall As Double, SumXtran As Double
        Dim SumYall As Double, SumYtran As Double

        SPDYcent(iWave) = 0
        SPDXcent(iWave) = 0
        I = 0
        'sum y values
        For J = 1 To Nspdi 'compute average of all valid ys
            ' Only entries whose flag in column 0 is zero are counted; every other entry is left
            ' out of both the centre and the spread.
            If SpdMemory(J, 0) = 0 Then
                I = I + 1
                ' ChiefMemory(1) is added to every Y here and again in the deviation loop, so the
                ' centre and the deviations share the same offset.
                SumYall = SumYall + SpdMemory(J, 3) + ChiefMemory(1)
            End If
        Next J

        If I > 0 Then
            SPDYcent(iWave) = SumYall / I
            SPDXcent(iWave) = 0
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' 1.0E+15 marks "no counted entries". Jumping ahead here skips the zeroing below, so the
            ' marker stays in place.
            SPDR(iWave) = 1.0E+15
            SPDX(iWave) = 1.0E+15
            SPDY(iWave) = 1.0E+15
            GoTo SlotZero
        End If

        SPDR(iWave) = 0
        SPDX(iWave) = 0
        SPDY(iWave) = 0
        If Nspdi <= 0 Then
            SPDR(iWave) = 1.0E+15
            SPDX(iWave) = 1.0E+15
            SPDY(iWave) = 1.0E+15
        Else
            I = 0

            For J = 1 To Nspdi 'compute variance of all valid ys
                If SpdMemory(J, 0) = 0 Then
                    I = I + 1
                    SPDY(iWave) = SPDY(iWave) + (SpdMemory(J, 3) + ChiefMemory(1) - SPDYcent(iWave)) ^ 2
                    SPDX(iWave) = SPDX(iWave) + (SpdMemory(J, 4)) ^ 2
                End If
            Next J
            If I > 0 Then
                SPDY(iWave) = Math.Sqrt(SPDY(iWave) / I)
                SPDX(iWave) = Math.Sqrt(SPDX(iWave) / I)
                SPDR(iWave) = Math.Sqrt(SPDY(iWave) ^ 2 + SPDX(iWave) ^ 2)
            Else
                SPDR(iWave) = 1.0E+15
                SPDX(iWave) = 1.0E+15
                SPDY(iWave) = 1.0E+15
            End If
        End If

SlotZero:
        ' When optimising a single wavelength, its results are copied into slot 0, where the
        ' totals are kept.
        If (iOptWave <> 0) Then
            SPDR(0) = SPDR(iWave)
            SPDY(0) = SPDY(iWave)
            SPDX(0) = SPDX(iWave)
            SPDYcent(0) = SPDYcent(iWave)
            SPDXcent(0) = SPDXcent(iWave)
        End If
        If iOptWave = 0 Then
            ' Totals are built only after the last wavelength has been processed, because they
            ' read every wavelength's centre.
            If iWave = Nwave Then
                'average variance of individual wavelength yaverages and store in spd(0)
                SPDY(0) = 0
                SPDX(0) = 0
                Dim SumWgt As Double = 0
                For J = 1 To Nwave
                    SumWgt = SumWgt + WaveWgt(J)
                Next J
                SPDYcent(0) = 0 : SPDXcent(0) = 0
                For J = 1 To Nwave
                    ' Weights are normalised by SumWgt. Weights 1, 1, 2 with centres 0, 0, 4 give
                    ' a combined centre of 2.
                    SPDYcent(0) = SPDYcent(0) + SPDYcent(J) * WaveWgt(J) / SumWgt
                    SPDXcent(0) = SPDXcent(0) + SPDXcent(J) * WaveWgt(J) / SumWgt
                Next J
                SPDY(0) = 0 : SPDX(0) = 0 : SPDR(0) = 0
                I = 0
                For J = 1 To Nwave
                    If NSPDtran(J) > 0 Then
                        I = I + 1
                        SumYtran = 0 : SumXtran = 0
                        For kk = 1 To NSPDsave(J)
                            ' Deviations are taken from the combined centre SPDYcent(0), so shifts
                            ' between the wavelength centres add to the spread.
                            If SPDtran(kk, J) = 0 Then SumYtran = SumYtran + ((SPDYsave(kk, J) + ChiefMemory(1)) - SPDYcent(0)) ^ 2 : SumXtran = SumXtran + (SPDXsave(kk, J)) ^ 2
                        Next kk

                        'just do the variance in x and y separately.
                        SPDY(J) = SumYtran / NSPDtran(J)
                        SPDX(J) = SumXtran / NSPDtran(J)
                        SPDY(0) = SPDY(0) + SPDY(J) * WaveWgt(J) / SumWgt
                        SPDX(0) = SPDX(0) + SPDX(J) * WaveWgt(J) / SumWgt
                    End If
                Next J
                ' The root is taken after the weighted sum, so this is the RMS of the weighted
                ' mean variance.
                SPDY(0) = Math.Sqrt(SPDY(0))
                SPDX(0) = Math.Sqrt(SPDX(0))
                SPDR(0) = Math.Sqrt(SPDY(0) ^ 2 + SPDX(0) ^ 2)
                ' With no counted entries in any wavelength, slot 0 takes the 1.0E+15 marker too.
                If I = 0 Then SPDR(0) = 1.0E+15 : SPDX(0) = 1.0E+15 : SPDY(0) = 1.0E+15
            End If
        End If
    End Sub
    Public Function MachinePrecision() As Object

        Dim t, Eps As Double

        'compute the machine precision
        t = 1
10:     t = 0.5 * t
        ' Halves t until adding it to 1 no longer changes 1. Twice that last t is the spacing of
        ' doubles near 1.
        If (1 + t <> 1) Then GoTo 10
        Eps = 2 * t
        MachinePrecision = Eps
    End Function
    Public Sub XScaling(ByRef X As Object)

        '----------------------------------------------------------------------
        'This routine scales RADIAN COORDINATES so that they are on the
        'unit scale after scaling. That is, this is NOT the same routine
        'that I usually use to scale so that we have the original values
        '   PUT  IN X coordinate in RADIANS for TWO dimensional cases
        '           Note that general XN type coordinate will NOT be in radians
        '           so Then this routine will NOT work. !!!!
        'This scales all values so that fmin() is less than 1
        '----------------------------------------------------------------------
        Dim maxVar As Integer
        Dim Power As Object
        Dim I, j As Integer
        Dim Arg As Object

        maxVar = UBound(X, 1)
        ReDim XscaleNM(maxVar)
        On Error Resume Next
        ' For a one-dimensional X, UBound(X, 2) raises an error. Err.Number then selects the
        ' vector form instead of the bounds-pair form.
        j = UBound(X, 2)
        If (Err.Number = 0) Then
            For I = 1 To maxVar
                'get the Scale factor for dimension I
                Arg = X(I, 2) - X(I, 1)
                Power = ScaleFactorNM(Arg)

                XscaleNM(I) = 10 ^ Power
                X(I, 1) = X(I, 1) / XscaleNM(I)
                X(I, 2) = X(I, 2) / XscaleNM(I)
            Next I
        Else
            For I = 1 To maxVar
                'get the Scale factor for dimension I
                Power = ScaleFactorNM(X(I))
                XscaleNM(I) = 10 ^ Power
                X(I) = X(I) / XscaleNM(I)
            Next I
        End If

    End Sub
    Public Function ScaleFactorNM(ByRef A As Object) As Object
        If (A <> 0) Then
            'find appropriate prefix
            'arg should be positive in Int(Log()) should always be positive
            ScaleFactorNM = Int(Math.Log(Math.Abs(A)) / Math.Log(10.0#))
        Else
            ' Log is undefined at zero, so a power of 0 leaves the value unscaled.
            ScaleFactorNM = 0
        End If

    End Function
    Public Sub NoScaling(ByRef X As Object)
        Dim maxVar, I As Integer

        'this subroutine sets all scale factors to one
        maxVar = UBound(X, 1)
        ReDim XscaleNM(maxVar)
        For I = 1 To maxVar
            XscaleNM(I) = 1
        Next I
    End Sub
    Public Sub Mop_Up(ByRef A As Object, ByRef tiny As Object)

        'This routine is used to set small elements to zero in order to make
        'displays look more "professional"
        'A is the vector of values in which values near zero are set to be zero
        Dim maxA, I As Integer

        maxA = UBound(A, 1)
        For I = 1 To maxA
            If Math.Abs(A(I)) < tiny Then A(I) = 0
        Next I

    End Sub
    Public Sub getConstrainBox(ByRef Box As Object)

        'This routine computes the box dimensions
        Dim I As Object
        For I = 1 To Nvariab
            Box(I, 1) = VariabLoT(I) 'lower bound for constrained variable I
            Box(I, 2) = VariabUpT(I) 'upper bound for constrained variable I
        Next I
    End Sub

    Public Sub Constrain_Point(ByRef X As Object)

        'This routine forces a point to lie within the box
        Dim I, maxVar As Integer

        maxVar = UBound(X, 1)
        For I = 1 To maxVar
            ' The lower bound is applied before the upper one, so if the lower exceeds the upper,
            ' the upper wins.
            If Box(I, 1) > X(I) Then X(I) = Box(I, 1)
            If Box(I, 2) < X(I) Then X(I) = Box(I, 2)
        Next I

    End Sub
    Public Function VigCheck(ByRef Entr As Double, ByRef Yobj As Double, ByRef Yref As Double, ByRef Xref As Double) As Short
        'yobj is color coordinate 0 to 1.2
        'Yref is reference vignette to be maintained
        Dim Iset As Object
        VigYLV(INDEXofVIGSET) = 1
        VigYUV(INDEXofVIGSET) = -1
        VigXUV(INDEXofVIGSET) = 1
    End Function

End Module
