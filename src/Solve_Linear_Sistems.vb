Module Solve_Linear_Sistems
    Public Sub SolveLS(ByRef Mc(,) As Double, ByRef sol As Double(), ByRef det As Double)
        'Solves the non homogeneus linear equation
        'Gives a solution if it can

        Dim n As Short
        ' Arrays are 1-based and index 0 is unused, so sol must be dimensioned to n. Mc is the
        ' augmented n by n+1 matrix with the right-hand side in column n+1.
        n = UBound(sol) - 1 + 1
        'clasic gauss elimination
        tm(n, Mc)
        'transforms the initial matrix in to a triangular matrix 
        'solving the triangular system 
        solveTS(Mc, sol, det)
    End Sub

    Public Sub tm(ByRef n As Short, ByRef Mc(,) As Double)
        'matrix triangulation

        Dim k, c, i As Short
        Dim t(n, n) As Double

        ' If a pivot is zero the loop stops early and leaves that zero on the diagonal. The
        ' determinant product then comes out as 0 and no solution is written.
        For c = 1 To n
            'looks for the best pivoting element
            Pivot(c, n, Mc)
            For k = c + 1 To n
                'if the pivoting vale is zero the system does not have a single solution
                If Mc(c, c) = 0 Then
                    Exit Sub
                End If

                ' The multiplier is applied only from column c+1 on. Column c is set to exactly 0
                ' rather than computed, which avoids rounding residue.
                t(k, c) = Mc(k, c) / Mc(c, c)
                Mc(k, c) = 0

                For i = c + 1 To n + 1
                    'according to gauss elimination we transform the coeficients
                    Mc(k, i) = Mc(k, i) - t(k, c) * Mc(c, i)
                Next i
            Next k
        Next c
    End Sub

    Private Sub Pivot(ByRef rin As Short, ByRef n As Short, ByRef Mc(,) As Double)
        Dim k, c As Short
        Dim er(n) As Double
        Dim max As Double
        Dim t
        'looks for the best pivoting element
        For k = rin To n
            ' Scaled pivoting divides each row's candidate by the row's largest magnitude in
            ' columns rin..n. For example, row (2, 8) scores 0.25 and row (1, 1) scores 1, so the
            ' second row is chosen.
            er(k) = System.Math.Abs(Mc(k, rin))

            For c = rin + 1 To n
                If System.Math.Abs(Mc(k, c)) > er(k) Then
                    er(k) = System.Math.Abs(Mc(k, c))
                End If
            Next c
        Next k

        For k = rin To n
            If er(k) <> 0 Then
                er(k) = System.Math.Abs(Mc(k, rin)) / er(k)
            End If
        Next k

        max = er(rin)

        For k = rin + 1 To n
            If max < er(k) Then
                ' Columns before rin are already zero in these rows, so only rin..n+1 are swapped.
                For c = rin To n + 1
                    t = Mc(rin, c)
                    Mc(rin, c) = Mc(k, c)
                    Mc(k, c) = -t
                Next c
                max = er(k)
            End If
        Next k
    End Sub

    Private Sub solveTS(ByRef Mc(,) As Double, ByRef sol() As Double, ByRef det As Double)
        'solves a triangular system
        Dim k, c, n As Short

        n = UBound(sol) - 1 + 1
        det = 1
        For k = 1 To n
            'the determinant is the product of the diagonal
            det = Mc(k, k) * det
        Next

        If det <> 0 Then
            ' Each sol(k) starts as rhs/diagonal. Going downward in k means every sol(c) with c>k
            ' is final before row k subtracts it.
            For k = n To 1 Step -1
                sol(k) = Mc(k, n + 1) / Mc(k, k)
            Next k

            For k = n - 1 To 1 Step -1
                For c = k + 1 To n
                    sol(k) = sol(k) - Mc(k, c) / Mc(k, k) * sol(c)
                Next c
            Next k
        Else
        End If
    End Sub

    Public Sub Sys_Lin_LS(ByRef X(,) As Double, ByRef Y() As Double, ByRef C() As Double, ByRef det As Double)
        'Solves the least squares problem


        Dim n, m As Integer
        Dim mc(,) As Double
        Dim k, j, i As Integer

        'X is the matrix of the independent variables
        'Y is the vector of the dependent variable
        'C is the coefficients vector of the solution we are looking for

        n = UBound(X, 1)
        m = UBound(X, 2)

        ReDim C(m)
        ' The fresh ReDim starts every entry at 0, so the sums below can accumulate directly.
        ' These are the normal equations XᵀX·C = XᵀY.
        ReDim mc(m, m + 1)

        For i = 1 To m 'X(:,i)
            For j = i To m ' same as X(:,j) but now takes the rows
                For k = 1 To n 'multiplication of the vectors
                    'X(:,i)*X(:,j) where this vecotrs have the same structure as X(k,i)
                    'therefore we need to perform the multiplication every component of the row vecotr
                    mc(i, j) = mc(i, j) + X(k, i) * X(k, j)
                Next k
                ' XᵀX is symmetric, so only the upper half is summed. For example, rows (1,2) and
                ' (1,3) give mc(1,1)=2, mc(1,2)=mc(2,1)=5, and mc(2,2)=13.
                If i <> j Then
                    'saving the matrix construction with only looking for half of the values
                    mc(j, i) = mc(i, j)
                End If
            Next j
        Next i

        For i = 1 To m
            For k = 1 To n
                mc(i, m + 1) = mc(i, m + 1) + Y(k) * X(k, i)
            Next k
        Next i

        'Solves the generated equation system
        SolveLS(mc, C, det)
    End Sub

    Public Sub Sys_Lin(ByRef A As Object, ByRef B As Object, ByRef X As Object, ByRef det As Object)
        'Solves the system of equations with (solves systems AX=B
        'A is a square matrix, B is the resulting vector
        'it gives an X solution if there is one solution

        Dim n, i, j As Integer
        Dim mc(,) As Double
        Dim Y() As Double
        Dim det_a As Double

        n = UBound(A, 1)

        ReDim Y(n)
        ' A and B are copied so the elimination leaves them unchanged. X must already be sized to
        ' at least n, and it is left untouched when det is 0.
        ReDim mc(n, n + 1)
        For i = 1 To n
            For j = 1 To n
                mc(i, j) = A(i, j)
            Next j
        Next i
        For i = 1 To n
            mc(i, n + 1) = B(i)
        Next i

        'solve the system
        SolveLS(mc, Y, det_a)

        det = det_a

        If det <> 0 Then
            'returns the solution
            For i = 1 To n
                X(i) = Y(i)
            Next i
        End If

    End Sub
End Module
