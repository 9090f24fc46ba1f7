''' <summary>
''' The spline and Fourier routines that the wavefront map, PSF and MTF rest on, against known functions.
''' </summary>
Public Class SplineFftTests
    ''' <summary>An Akima spline through sin x gives the curve and its slope between the knots.</summary>
    <Fact>
    Public Sub AkimaSplineFollowsASmoothCurveBetweenItsKnots()
        Const n As Integer = 21
        Dim x = Enumerable.Range(0, n).Select(Function(i) i * Math.PI / (n - 1)).ToArray()
        Dim y = x.Select(Function(v) Math.Sin(v)).ToArray()
        Dim c(3 + n + (n - 1) * 4) As Double
        Global.MIVIRO.CuSpline.BuildAkimaSpline(x, y, n, c)
        For Each at In {1.0, 2.0}
            Dim s, ds, d2s As Double
            Global.MIVIRO.CuSpline.SplineDifferentiation(c, at, s, ds, d2s)
            Assert.Equal(Math.Sin(at), s, 0.0001)
            Assert.Equal(Math.Cos(at), ds, 0.005)
        Next
    End Sub

    ''' <summary>
    ''' The far field of a uniform circular pupil (32 cells across, in a 256-point transform, so one sample
    ''' is 0.125 lambda F#) peaks at 1 and has its first dark ring at 1.22 lambda F#, the sample nearest 1.25.
    ''' </summary>
    <Fact>
    Public Sub FarFieldOfACircularPupilHasTheAiryDarkRing()
        Const n As Integer = 256, across As Integer = 32
        Dim wave(n, n), amp(n, n) As Double
        For i = 1 To across
            For j = 1 To across
                If (i - 16.5) ^ 2 + (j - 16.5) ^ 2 <= 16 ^ 2 Then amp(i, j) = 1
            Next
        Next
        Dim field = Global.MIVIRO.FFTs.FFT2D(wave, amp)
        Dim intensity = Function(k As Integer) field(k + 1, 1) ^ 2 + field(n + k + 1, 1) ^ 2
        Assert.Equal(1, intensity(0), 9)
        Dim darkest = Enumerable.Range(5, 10).OrderBy(intensity).First()
        Assert.Equal(10, darkest)
        Assert.True(intensity(10) < 0.001)
    End Sub
End Class
