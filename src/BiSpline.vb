Option Strict Off
Option Explicit On

''' <summary>
''' Two-dimensional spline over a rectangular grid. CreateSplineD3Data builds it from the data
''' points NDPstat..NDPend (x1 = Xdata, x2 = Xdatb, value = Ydata) and writes it to the file
''' SplineBuilded, one value a line:
'''   C(0) = number of entries, C(1) = 2 (two variables), C(2) = nx, C(3) = ny,
'''   C(4 .. nx + 3) = the x1 grid lines, C(nx + 4 .. nx + ny + 3) = the x2 grid lines,
'''   then for each node (x2 index j outer, x1 index i inner) F, dF/dx1, dF/dx2, d2F/dx1dx2.
''' The grid lines are the distinct coordinates of the data; nodes without a data point are 0.
''' The node slopes come from Akima splines along the grid lines, and each cell is the bicubic
''' Hermite patch through its four nodes. SplineDifferentiation2D evaluates the array, and
''' CreateGridSpline tabulates it for the 3-D plots in SavePath\SplineGrid.txt.
''' </summary>
Module BiSpline

    Private LastSpline() As Double

    Public Sub SplineDifferentiation2D(ByRef C() As Double, ByVal X As Double, ByVal Y As Double, ByRef F As Double, ByRef FX As Double, ByRef FY As Double, ByRef FXY As Double)
        Dim nx As Integer = CInt(C(2))
        Dim ny As Integer = CInt(C(3))
        F = 0 : FX = 0 : FY = 0 : FXY = 0
        If nx < 2 Or ny < 2 Then Exit Sub
        Dim i As Integer = CuSpline.FindInterval(C, 4, nx, X)
        Dim j As Integer = CuSpline.FindInterval(C, 4 + nx, ny, Y)
        Dim hu(1), gu(1), dhu(1), dgu(1), hv(1), gv(1), dhv(1), dgv(1) As Double
        HermiteBasis(C(4 + i), C(5 + i), X, hu, gu, dhu, dgu)
        HermiteBasis(C(4 + nx + j), C(5 + nx + j), Y, hv, gv, dhv, dgv)
        Dim p, q, b As Integer
        For q = 0 To 1
            For p = 0 To 1
                b = 4 + nx + ny + 4 * ((j + q) * nx + i + p)
                F += C(b) * hu(p) * hv(q) + C(b + 1) * gu(p) * hv(q) + C(b + 2) * hu(p) * gv(q) + C(b + 3) * gu(p) * gv(q)
                FX += C(b) * dhu(p) * hv(q) + C(b + 1) * dgu(p) * hv(q) + C(b + 2) * dhu(p) * gv(q) + C(b + 3) * dgu(p) * gv(q)
                FY += C(b) * hu(p) * dhv(q) + C(b + 1) * gu(p) * dhv(q) + C(b + 2) * hu(p) * dgv(q) + C(b + 3) * gu(p) * dgv(q)
                FXY += C(b) * dhu(p) * dhv(q) + C(b + 1) * dgu(p) * dhv(q) + C(b + 2) * dhu(p) * dgv(q) + C(b + 3) * dgu(p) * dgv(q)
            Next p
        Next q
    End Sub

    ''' <summary>
    ''' Cubic Hermite basis on [x0, x1] at x: h for the end values, g for the end slopes, and
    ''' their derivatives in x.
    ''' </summary>
    Private Sub HermiteBasis(ByVal x0 As Double, ByVal x1 As Double, ByVal x As Double, ByRef h() As Double, ByRef g() As Double, ByRef dh() As Double, ByRef dg() As Double)
        Dim d As Double = x1 - x0
        Dim u As Double = (x - x0) / d
        h(0) = 1 - u * u * (3 - 2 * u)
        h(1) = u * u * (3 - 2 * u)
        g(0) = d * u * (1 - u) * (1 - u)
        g(1) = d * u * u * (u - 1)
        dh(0) = -6 * u * (1 - u) / d
        dh(1) = 6 * u * (1 - u) / d
        dg(0) = (1 - u) * (1 - 3 * u)
        dg(1) = u * (3 * u - 2)
    End Sub

    ''' <summary>
    ''' Builds the spline of the current data and writes SplineBuilded to the current directory.
    ''' Returns 0, or 999 when the data do not span a grid of at least two lines each way.
    ''' </summary>
    Public Function CreateSplineD3Data() As Short
        Dim i, j, k, nx, ny, ff As Integer
        Dim Mssg As String
        Dim xs() As Double = GridLines(DEFINI.Xdata, DEFINI.NDPstat, DEFINI.NDPend)
        Dim ys() As Double = GridLines(DEFINI.Xdatb, DEFINI.NDPstat, DEFINI.NDPend)
        nx = xs.Length
        ny = ys.Length
        If nx < 2 Or ny < 2 Or nx * ny > 65536 Then
            If ComAnalysis.Language = "ENG" Then
                Mssg = "The spline needs the data on a grid of 2 to 65536 points with at least two coordinates in x1 and in x2."
            Else
                Mssg = "スプライン補間には、x1方向とx2方向に異なる座標が各々少なくとも二つあり、"
                Mssg = Mssg + vbCrLf + "格子点数が65536以下のデータが必要です。"
            End If
            MsgBox(Mssg, , DEFINI.AppName)
            Return 999
        End If

        ' Values on the nodes; several points on one node are averaged.
        Dim z(nx - 1, ny - 1), cnt(nx - 1, ny - 1) As Double
        For k = DEFINI.NDPstat To DEFINI.NDPend
            i = Nearest(xs, DEFINI.Xdata(k))
            j = Nearest(ys, DEFINI.Xdatb(k))
            z(i, j) += DEFINI.Ydata(k)
            cnt(i, j) += 1
        Next k
        For i = 0 To nx - 1
            For j = 0 To ny - 1
                If cnt(i, j) > 1 Then z(i, j) /= cnt(i, j)
            Next j
        Next i

        ' Node slopes along x1 and x2, and the cross slope from both orders.
        Dim fx(nx - 1, ny - 1), fy(nx - 1, ny - 1), fxy(nx - 1, ny - 1) As Double
        Dim lx(nx - 1), ly(ny - 1), s() As Double
        For j = 0 To ny - 1
            For i = 0 To nx - 1 : lx(i) = z(i, j) : Next i
            s = LibSpline.KnotSlopes(xs, lx)
            For i = 0 To nx - 1 : fx(i, j) = s(i) : Next i
        Next j
        For i = 0 To nx - 1
            For j = 0 To ny - 1 : ly(j) = z(i, j) : Next j
            s = LibSpline.KnotSlopes(ys, ly)
            For j = 0 To ny - 1 : fy(i, j) = s(j) : Next j
            For j = 0 To ny - 1 : ly(j) = fx(i, j) : Next j
            s = LibSpline.KnotSlopes(ys, ly)
            For j = 0 To ny - 1 : fxy(i, j) = 0.5 * s(j) : Next j
        Next i
        For j = 0 To ny - 1
            For i = 0 To nx - 1 : lx(i) = fy(i, j) : Next i
            s = LibSpline.KnotSlopes(xs, lx)
            For i = 0 To nx - 1 : fxy(i, j) += 0.5 * s(i) : Next i
        Next j

        Dim nC As Integer = 4 + nx + ny + 4 * nx * ny
        Dim C(nC - 1) As Double
        C(0) = nC : C(1) = 2 : C(2) = nx : C(3) = ny
        For i = 0 To nx - 1 : C(4 + i) = xs(i) : Next i
        For j = 0 To ny - 1 : C(4 + nx + j) = ys(j) : Next j
        For j = 0 To ny - 1
            For i = 0 To nx - 1
                k = 4 + nx + ny + 4 * (j * nx + i)
                C(k) = z(i, j) : C(k + 1) = fx(i, j) : C(k + 2) = fy(i, j) : C(k + 3) = fxy(i, j)
            Next i
        Next j
        LastSpline = C

        ff = FreeFile()
        FileOpen(ff, "SplineBuilded", OpenMode.Output)
        For k = 0 To nC - 1
            PrintLine(ff, C(k).ToString("R", System.Globalization.CultureInfo.InvariantCulture))
        Next k
        FileClose(ff)
        Return 0
    End Function

    ''' <summary>
    ''' Rebuilds the spline of the current data and tabulates it on M lines of x2 (as_xbmin to
    ''' as_xbmax) by N points of x1 (as_xdmin to as_xdmax) in SavePath\SplineGrid.txt, which
    ''' Plot3DFP2 reads: a title line, "M,N", a column line, then one line per point with x1, x2,
    ''' value and the two grid indices.
    ''' </summary>
    Public Sub CreateGridSpline(ByVal M As Integer, ByVal N As Integer)
        Dim t, p, ff As Integer
        Dim xb, xd, z, zx, zy, zxy As Double
        M = System.Math.Abs(M)
        N = System.Math.Abs(N)
        If CreateSplineD3Data() <> 0 Then Exit Sub
        ff = FreeFile()
        FileOpen(ff, DEFINI.SavePath & "\SplineGrid.txt", OpenMode.Output)
        PrintLine(ff, "SplineGrid " & DEFINI.Asp_Title)
        WriteLine(ff, M, N)
        PrintLine(ff, "x1,x2,F,M,N")
        For t = 0 To M - 1
            xb = DEFINI.as_xbmin
            If M > 1 Then xb = DEFINI.as_xbmin + (DEFINI.as_xbmax - DEFINI.as_xbmin) * t / (M - 1)
            For p = 0 To N - 1
                xd = DEFINI.as_xdmin
                If N > 1 Then xd = DEFINI.as_xdmin + (DEFINI.as_xdmax - DEFINI.as_xdmin) * p / (N - 1)
                SplineDifferentiation2D(LastSpline, xd, xb, z, zx, zy, zxy)
                WriteLine(ff, xd, xb, z, t + 1, p + 1)
            Next p
        Next t
        FileClose(ff)
    End Sub

    ''' <summary>
    ''' The distinct values among v(i1..i2), ascending; values closer than a millionth of the
    ''' span count as one line, at their mean.
    ''' </summary>
    Private Function GridLines(ByRef v() As Double, ByVal i1 As Integer, ByVal i2 As Integer) As Double()
        If i2 < i1 Then Return New Double() {}
        Dim a(i2 - i1) As Double
        Array.Copy(v, i1, a, 0, i2 - i1 + 1)
        Array.Sort(a)
        Dim tol As Double = (a(a.Length - 1) - a(0)) * 0.000001
        Dim lines As New List(Of Double)
        Dim sum As Double = a(0)
        Dim n As Integer = 1
        For k As Integer = 1 To a.Length - 1
            If a(k) - a(k - 1) > tol Then
                lines.Add(sum / n)
                sum = 0
                n = 0
            End If
            sum += a(k)
            n += 1
        Next k
        lines.Add(sum / n)
        Return lines.ToArray()
    End Function

    ''' <summary>
    ''' Index of the value in the ascending lines nearest to x.
    ''' </summary>
    Private Function Nearest(ByRef lines() As Double, ByVal x As Double) As Integer
        Dim k As Integer = Array.BinarySearch(lines, x)
        If k >= 0 Then Return k
        k = Not k
        If k = 0 Then Return 0
        If k >= lines.Length Then Return lines.Length - 1
        If x - lines(k - 1) <= lines(k) - x Then Return k - 1
        Return k
    End Function

End Module
