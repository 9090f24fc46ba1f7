Option Strict Off
Option Explicit On

''' <summary>
''' Library helpers shared by the spline modules CuSpline and BiSpline: Pi, and the
''' one-dimensional interpolating spline that MathNet.Numerics builds.
''' </summary>
Module LibSpline

    ''' <summary>
    ''' The circle constant. Bare Pi and Pi() resolve here even where System.Math is imported.
    ''' </summary>
    Public Function Pi() As Double
        Return System.Math.PI
    End Function

    ''' <summary>
    ''' Akima spline through (x(i), y(i)), i = 0..n-1, with x ascending. MathNet's Akima spline
    ''' needs five points, so two to four points get the natural cubic spline (a line for two).
    ''' </summary>
    Friend Function InterpolateSorted(ByVal x() As Double, ByVal y() As Double) As MathNet.Numerics.Interpolation.CubicSpline
        If x.Length >= 5 Then
            Return MathNet.Numerics.Interpolation.CubicSpline.InterpolateAkimaSorted(x, y)
        End If
        Return MathNet.Numerics.Interpolation.CubicSpline.InterpolateNaturalSorted(x, y)
    End Function

    ''' <summary>
    ''' Slopes of that spline at its own knots x(0..n-1).
    ''' </summary>
    Friend Function KnotSlopes(ByVal x() As Double, ByVal y() As Double) As Double()
        Dim s(x.Length - 1) As Double
        Dim sp As MathNet.Numerics.Interpolation.CubicSpline = InterpolateSorted(x, y)
        For i As Integer = 0 To x.Length - 1
            s(i) = sp.Differentiate(x(i))
        Next i
        Return s
    End Function

End Module
