Option Strict Off
Option Explicit On

''' <summary>
''' Two-dimensional discrete Fourier transforms for the point spread and the optical transfer
''' function, done by MathNet.Numerics (forward transform, kernel exp(-2 pi i k n / N)).
''' The maps are 1-based, (1..N1, 1..N2); each result is (1..2 N1, 1..N2) with the real parts in
''' rows 1..N1 and the imaginary parts in rows N1 + 1..2 N1. Frequency or position 0 is at index
''' 1, and index k + 1 holds k (k below N/2) or k - N: the callers move it to the centre.
''' </summary>
Module FFTs

    ''' <summary>
    ''' Far field of the pupil AmpMap * exp(i WaveMap), WaveMap being the phase in radians. The
    ''' field is divided by the sum of AmpMap, so that an aberration-free pupil gives a peak
    ''' intensity of 1 and the peak intensity of any pupil is its Strehl ratio.
    ''' </summary>
    Public Function FFT2D(ByRef WaveMap(,) As Double, ByRef AmpMap(,) As Double) As Double(,)
        Dim n1 As Integer = UBound(WaveMap, 1)
        Dim n2 As Integer = UBound(WaveMap, 2)
        Dim i, j As Integer
        Dim sumA As Double = 0
        Dim c(n1 * n2 - 1) As System.Numerics.Complex
        For i = 1 To n1
            For j = 1 To n2
                c((i - 1) * n2 + j - 1) = System.Numerics.Complex.FromPolarCoordinates(AmpMap(i, j), WaveMap(i, j))
                sumA += AmpMap(i, j)
            Next j
        Next i
        Transform2D(c, n1, n2)
        If sumA = 0 Then sumA = 1
        Return Unpack(c, n1, n2, 1 / sumA)
    End Function

    ''' <summary>
    ''' Transfer function of the point spread PSF, not normalised (the value at frequency 0 is
    ''' the sum of PSF). Positions are taken from the centre sample (N/2 + 1, N/2 + 1), so the real
    ''' rows are the cosine and the imaginary rows the sine transform about the image centre.
    ''' </summary>
    Public Function FFT2D_forOTF(ByRef PSF(,) As Double) As Double(,)
        Dim n1 As Integer = UBound(PSF, 1)
        Dim n2 As Integer = UBound(PSF, 2)
        Dim i, j As Integer
        Dim c(n1 * n2 - 1) As System.Numerics.Complex
        For i = 1 To n1
            For j = 1 To n2
                c(((i - 1 - n1 \ 2 + n1) Mod n1) * n2 + (j - 1 - n2 \ 2 + n2) Mod n2) = New System.Numerics.Complex(PSF(i, j), 0)
            Next j
        Next i
        Transform2D(c, n1, n2)
        Return Unpack(c, n1, n2, 1)
    End Function

    ''' <summary>
    ''' Forward transform of the row-wise n1 x n2 array in place, rows then columns (MathNet's
    ''' managed provider has no multi-dimensional transform).
    ''' </summary>
    Private Sub Transform2D(ByRef c() As System.Numerics.Complex, ByVal n1 As Integer, ByVal n2 As Integer)
        Dim i, j As Integer
        Dim row(n2 - 1), col(n1 - 1) As System.Numerics.Complex
        For i = 0 To n1 - 1
            Array.Copy(c, i * n2, row, 0, n2)
            MathNet.Numerics.IntegralTransforms.Fourier.Forward(row, MathNet.Numerics.IntegralTransforms.FourierOptions.NoScaling)
            Array.Copy(row, 0, c, i * n2, n2)
        Next i
        For j = 0 To n2 - 1
            For i = 0 To n1 - 1 : col(i) = c(i * n2 + j) : Next i
            MathNet.Numerics.IntegralTransforms.Fourier.Forward(col, MathNet.Numerics.IntegralTransforms.FourierOptions.NoScaling)
            For i = 0 To n1 - 1 : c(i * n2 + j) = col(i) : Next i
        Next j
    End Sub

    Private Function Unpack(ByRef c() As System.Numerics.Complex, ByVal n1 As Integer, ByVal n2 As Integer, ByVal scale As Double) As Double(,)
        Dim r(2 * n1, n2) As Double
        Dim i, j As Integer
        For i = 1 To n1
            For j = 1 To n2
                r(i, j) = c((i - 1) * n2 + j - 1).Real * scale
                r(n1 + i, j) = c((i - 1) * n2 + j - 1).Imaginary * scale
            Next j
        Next i
        Return r
    End Function

End Module
