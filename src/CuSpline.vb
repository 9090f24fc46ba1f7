Option Strict Off
Option Explicit On

''' <summary>
''' One-dimensional Akima spline. BuildAkimaSpline packs the spline into the coefficient array
''' whose size the callers allocate, 3 + N + 4(N - 1) entries:
'''   C(0) = number of entries, C(1) = 1 (one variable), C(2) = N,
'''   C(3 .. N + 2) = the knots in ascending order,
'''   C(N + 3 + 4k .. N + 6 + 4k) = a, b, c, d of interval k, S = a + b t + c t^2 + d t^3 with
'''   t = X - knot k.
''' SplineDifferentiation evaluates that array with its first and second derivative.
''' </summary>
Module CuSpline

    Public Sub BuildAkimaSpline(ByVal X() As Double, ByVal Y() As Double, ByVal N As Integer, ByRef C() As Double)
        Dim i As Integer
        Dim h, m, a0, s0, s1 As Double
        C(0) = 3 + N + (N - 1) * 4
        C(1) = 1
        C(2) = N
        If N < 2 Then Exit Sub

        ' The knots may come in descending order (sagittal MTF, swapped plot axes): sort copies.
        Dim xs(N - 1), ys(N - 1) As Double
        Array.Copy(X, xs, N)
        Array.Copy(Y, ys, N)
        Array.Sort(xs, ys)
        Dim sl() As Double = LibSpline.KnotSlopes(xs, ys)

        For i = 0 To N - 1
            C(3 + i) = xs(i)
        Next i
        ' Each interval is the cubic Hermite piece through both knot values and slopes.
        For i = 0 To N - 2
            h = xs(i + 1) - xs(i)
            m = (ys(i + 1) - ys(i)) / h
            s0 = sl(i)
            s1 = sl(i + 1)
            a0 = 3 + N + 4 * i
            C(a0) = ys(i)
            C(a0 + 1) = s0
            C(a0 + 2) = (3 * m - 2 * s0 - s1) / h
            C(a0 + 3) = (s0 + s1 - 2 * m) / (h * h)
        Next i
    End Sub

    ''' <summary>
    ''' S, DS and D2S are the spline value and its first and second derivative at X. Outside the
    ''' knots the end pieces are extended.
    ''' </summary>
    Public Sub SplineDifferentiation(ByRef C() As Double, ByVal X As Double, ByRef S As Double, ByRef DS As Double, ByRef D2S As Double)
        Dim N As Integer = CInt(C(2))
        S = 0 : DS = 0 : D2S = 0
        If N < 2 Then Exit Sub
        Dim k As Integer = FindInterval(C, 3, N, X)
        Dim a0 As Integer = 3 + N + 4 * k
        Dim t As Double = X - C(3 + k)
        S = C(a0) + t * (C(a0 + 1) + t * (C(a0 + 2) + t * C(a0 + 3)))
        DS = C(a0 + 1) + t * (2 * C(a0 + 2) + 3 * t * C(a0 + 3))
        D2S = 2 * C(a0 + 2) + 6 * t * C(a0 + 3)
    End Sub

    ''' <summary>
    ''' Interval k (0 .. n - 2) of the ascending knots C(first .. first + n - 1) that holds X;
    ''' points outside fall in the end intervals.
    ''' </summary>
    Friend Function FindInterval(ByRef C() As Double, ByVal first As Integer, ByVal n As Integer, ByVal X As Double) As Integer
        Dim lo As Integer = 0
        Dim hi As Integer = n - 1
        Dim md As Integer
        Do While hi - lo > 1
            md = (lo + hi) \ 2
            If X < C(first + md) Then
                hi = md
            Else
                lo = md
            End If
        Loop
        Return lo
    End Function

End Module
