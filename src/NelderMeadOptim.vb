' A Windows form that minimizes a function with the Nelder-Mead simplex method. NMsimplex scores
' each vertex with getFunct, optionally moving the point first with Constrain_Point, and keeps the
' vertices ordered with Orden so that row 1 is always the best and row N+1 the worst. It then
' repeats reflection, expansion, contraction or shrink steps until the relative spread of values
' falls below tol or Itmax iterations pass, and writes the best vertex to xsol and ysol. It shares
' flags such as Esc_ON, InterruptQuit and Language with the rest of the class, and it swaps
' NMexeButton and EscButton visibility while it runs.
Partial Friend Class NelderMeadOptim
    Inherits System.Windows.Forms.Form

    Public WithEvents EscHscaleBox As System.Windows.Forms.TextBox
    Public WithEvents EscHscaleLabel As System.Windows.Forms.Label
    Public WithEvents EscIterMaxBox As System.Windows.Forms.TextBox
    Public WithEvents EscIterMaxLabel As System.Windows.Forms.Label
    Public WithEvents EscapeDtTBox As System.Windows.Forms.TextBox
    Public WithEvents EscWscaleBox As System.Windows.Forms.TextBox
    Public WithEvents EscapeWsBox As System.Windows.Forms.TextBox
    Public WithEvents EscapeHsBox As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents EscapeDtTLabel As System.Windows.Forms.Label
    Public WithEvents EscWscaleLabel As System.Windows.Forms.Label
    Public WithEvents EscapeWsLabel As System.Windows.Forms.Label
    Public WithEvents EscapeHsLabel As System.Windows.Forms.Label

#Region "Dcmd_NMsimplex"
    ''' <summary>
    ''' X is 1-based, with row 0 and column 0 unused. The local counters are Short, so N must fit in
    ''' a Short; xsol is reallocated to length N here, replacing whatever the caller passed.
    ''' </summary>
    Sub NMsimplex(ByRef X(,) As Double, ByRef xsol() As Double, ByRef ysol As Double, ByRef tol As Double, _
            ByRef Itmax As Integer, ByRef its As Integer, Optional ByRef Constrain As Boolean = True)

        ' Nelder-Mead Simplex algorithm to minimize a function.
        ' Modify function "getFunct" to minimize another function
        ' "ysol" is the value of the function at the best vertex of the simplex
        ' "xsol" is the coordinate of the best vertex of the simplex
        ' "X" is a (N+1)xN matrix (later coordinates of vertices of simplex)
        ' "tol" is convergence criterion: 2*abs(h_low-h_high)/(abs(h_low)+abs(h_high)+10^(-10))<tol
        ' "Itmax" is the maximum number of iterations
        ' "its" is the real number of iterations computed
        ' Numerical recipes. The art of Scientific Computing. Chapter 10.
        ' Original routine name: amoeba.f
        '---------------------------------------------------------------------------------------------------------------------
        Dim I, J, N As Short
        Dim SumSimpl(), XRef(), XExt(), XOutCont(), XCont(), XTem(), y() As Double
        Dim YRef, YExt, YOutCont, YCont As Double
        ' Añadido porque el programa requiere el valor Y del punto i-ésimo
        ' Realizada modificación del Dim para que trabaje como en Numerical REcipes

        N = UBound(X, 2) 'Número de columnas
        ' y has N+1 slots because it holds one value per vertex; the working points hold one value
        ' per coordinate.
        ReDim SumSimpl(N), XRef(N), XExt(N), XOutCont(N), XCont(N), xsol(N), XTem(N), y(N + 1)
        ' Errors from here on are re-raised through ErrHand once the buttons are restored; a
        ' failure in the ReDim above is not covered.
        On Error GoTo ErrHand

        ' Each vertex is constrained before it is scored, and the constrained point is written
        ' back so that X and y always describe the same point.
        For J = 1 To N + 1
            For I = 1 To N
                XTem(I) = X(J, I)
            Next
            If Constrain = True Then Constrain_Point(XTem)
            For I = 1 To N
                X(J, I) = XTem(I)
            Next
            y(J) = getFunct(XTem, 0)
        Next J
        ' The centroid and every step comparison below depend on y(1) being the best value and
        ' y(N+1) the worst, so the sort must follow any change to y.
        Orden(X, y)

        If Language = "ENG" Then
            MessageLabel(0, "Exec  ...")
        Else
            MessageLabel(0, "実行中...")
        End If

        Me.Controls.Item("NMexeButton").Visible = False
        Me.Controls.Item("EscButton").Visible = True

        ' Cleared before the loop so that only a stop request raised during this run ends it
        ' early.
        Esc_ON = 0

        its = 0
        ' Starting at 1.0 makes the loop run at least once whenever tol <= 1 and Itmax > 0.
        Dim rTol As Double = 1.0
        ' Set to 1 only on the escape path, so after return the caller can tell an interrupted run
        ' from a finished one.
        InterruptQuit = 0

        ' Resets the drawing scale values to 0, sets the surface range to 1..Msurf-1 and restores
        ' LenBeforeU/LenAfterU from their saved copies.
        If LdrawOpt <> 0 And LensDrawFlag = 0 Then
            LenSca = 0
            LenScaX = 0
            LenScaY = 0
            LenStaSurf = 1
            LenEndSurf = Msurf - 1
            LenBeforeU = LenBeforeUsaved
            LenAfterU = LenAfterUsaved
        End If

        ' Stops on relative spread or iteration count. For example, with y(1)=1.0 and y(N+1)=1.02,
        ' rTol=2*0.02/2.02≈0.0198, so tol=0.01 keeps iterating; the 1e-10 term avoids division by
        ' zero when both values are 0.
        While ((rTol >= tol) And (its < Itmax))

            ' Only the status text differs between these branches; the optimization steps do not
            ' depend on GEflag, EscIterSave or IncludeEscFlag.
            If GEflag = 0 Then
                If Language = "ENG" Then
                    MessageLabel(1, "Exec  ... (Iter# " & its + 1 & ")")
                Else
                    MessageLabel(1, "実行中... (Iter# " & its + 1 & "回目)")
                End If
            ElseIf GEflag = 1 And EscIterSave = 0 Then
                If Language = "ENG" Then
                    MessageLabel(1, "Exec  ... (Ini-Iter# " & its + 1 & ")")
                Else
                    MessageLabel(1, "実行中... (Ini-Iter# " & its + 1 & "回目)")
                End If
            ElseIf GEflag = 1 And EscIterSave >= 1 Then
                If IncludeEscFlag = 1 Then
                    If Language = "ENG" Then
                        MessageLabel(1, "Exec  ... (Esc# " & CStr(EscIterSave) & "  IncEsc-Iter# " & its + 1 & ")")
                    Else
                        MessageLabel(1, "実行中... (Esc# " & CStr(EscIterSave) & "  IncEsc-Iter# " & its + 1 & ")")
                    End If
                Else
                    If Language = "ENG" Then
                        MessageLabel(1, "Exec  ... (Esc# " & CStr(EscIterSave) & "  NonEsc-Iter#" & its + 1 & ")")
                    Else
                        MessageLabel(1, "実行中... (Esc# " & CStr(EscIterSave) & "  NonEsc-Iter#" & its + 1 & ")")
                    End If
                End If
            End If

            '# Compute simplex centroid
            For J = 1 To N
                SumSimpl(J) = 0
                For I = 1 To N
                    SumSimpl(J) = SumSimpl(J) + X(I, J)
                Next
                ' Rows 1..N are every vertex except the worst, so this is the centroid of the face
                ' opposite the worst point.
                SumSimpl(J) = SumSimpl(J) / N
            Next

            '# Reflection
            '# Reflect along high-low direction
            For J = 1 To N
                ' Mirrors the worst vertex through the centroid; with centroid 1 and worst 3 the
                ' reflected coordinate is -1.
                XRef(J) = 2 * SumSimpl(J) - X(N + 1, J)
            Next
            If Constrain = True Then Constrain_Point(XRef)
            YRef = getFunct(XRef, 0)
            ' A reflection better than the second-worst vertex is kept or pushed further;
            ' otherwise the simplex contracts.
            If YRef < y(N) Then
                '# Extension
                If y(1) <= YRef Then
                    '# Overwrite X(i,N+1) if lower
                    For J = 1 To N
                        X(N + 1, J) = XRef(J)
                    Next
                    y(N + 1) = YRef
                Else
                    '# Reflection is best

                    For J = 1 To N
                        ' Steps twice as far as the reflection: c + 2(c - worst); with c=1 and
                        ' worst=3 this gives -3.
                        XExt(J) = 3 * SumSimpl(J) - 2 * X(N + 1, J)
                    Next
                    If Constrain = True Then Constrain_Point(XExt)
                    YExt = getFunct(XExt, 0)
                    If YExt < YRef Then
                        'If extended point is better than reflected then replace worst point with extended
                        For J = 1 To N
                            X(N + 1, J) = XExt(J)
                        Next
                        y(N + 1) = YExt
                    Else
                        'If extended point is worse than reflected then replace worst point with reflected
                        For J = 1 To N
                            X(N + 1, J) = XRef(J)
                        Next
                        y(N + 1) = YRef
                    End If
                End If
            Else
                ' A reflection between the second-worst and the worst gives an outside
                ' contraction; one no better than the worst gives an inside contraction.
                If YRef < y(N + 1) Then
                    For J = 1 To N
                        ' Halfway between the centroid and the reflected point: with c=1 and
                        ' worst=3 this gives 0.
                        XOutCont(J) = 1.5 * SumSimpl(J) - 0.5 * X(N + 1, J)
                    Next
                    If Constrain = True Then Constrain_Point(XOutCont)
                    YOutCont = getFunct(XOutCont, 0)
                    If YOutCont <= YRef Then
                        For J = 1 To N
                            X(N + 1, J) = XOutCont(J)
                        Next
                        y(N + 1) = YOutCont
                    Else
                        ' Shrink: every vertex except the best moves halfway toward row 1 and is
                        ' rescored, costing N extra getFunct calls this iteration.
                        For J = 2 To N + 1
                            For I = 1 To N
                                X(J, I) = 0.5 * (X(1, I) + X(J, I))
                                XTem(I) = X(J, I)
                            Next
                            If Constrain = True Then Constrain_Point(XTem)
                            For I = 1 To N
                                X(J, I) = XTem(I)
                            Next
                            y(J) = getFunct(XTem, 0)
                        Next
                    End If
                Else
                    '#Contraction
                    For J = 1 To N
                        ' Halfway between the centroid and the worst vertex: with c=1 and worst=3
                        ' this gives 2.
                        XCont(J) = 0.5 * (SumSimpl(J) + X(N + 1, J))
                    Next
                    If Constrain = True Then Constrain_Point(XCont)
                    YCont = getFunct(XCont, 0)
                    ' The comparison is strict, so a contraction that only ties the worst point
                    ' triggers a shrink.
                    If YCont < y(N + 1) Then
                        For J = 1 To N
                            X(N + 1, J) = XCont(J)
                        Next
                        y(N + 1) = YCont
                    Else
                        For J = 2 To N + 1
                            For I = 1 To N
                                X(J, I) = 0.5 * (X(1, I) + X(J, I))
                                XTem(I) = X(J, I)
                            Next
                            If Constrain = True Then Constrain_Point(XTem)
                            For I = 1 To N
                                X(J, I) = XTem(I)
                            Next
                            y(J) = getFunct(XTem, 0)
                        Next
                    End If
                End If
            End If

            '# Order
            Orden(X, y)
            '# Return
            rTol = 2 * Math.Abs(y(1) - y(N + 1)) / (Math.Abs(y(1)) + Math.Abs(y(N + 1)) + 1.0E-10)
            its += 1

            ' Lets the form process pending events during the loop, which is where Esc_ON can be
            ' set to 1 between iterations.
            System.Windows.Forms.Application.DoEvents()
            If Esc_ON = 1 Then
                Esc_ON = 0
                GoTo NelderMeadESC
            End If

        End While

        ' Normal exit: the best vertex is row 1 because the sort ran after the last step.
        Me.Controls.Item("NMexeButton").Visible = True
        Me.Controls.Item("EscButton").Visible = False
        For J = 1 To N
            xsol(J) = X(1, J)
        Next
        ysol = y(1)
        Exit Sub

NelderMeadESC:
        ' The escape path still returns the best vertex found so far and also re-enables
        ' CloseButton.
        InterruptQuit = 1
        Me.Controls.Item("NMexeButton").Visible = True
        Me.Controls.Item("EscButton").Visible = False
        For J = 1 To N
            xsol(J) = X(1, J)
        Next
        ysol = y(1)
        CloseButton.Enabled = True
        Exit Sub
        '::::::::::::::::::::::::::::::::::::::::
ErrHand:
        ' Copied before the Controls calls below so the original message survives into the
        ' re-raised error.
        Dim ErrDesc As String = Err.Description
        Me.Controls.Item("NMexeButton").Visible = True
        Me.Controls.Item("EscButton").Visible = False
        ' Re-raised with a fixed code, so callers see vbObjectError + 513 instead of the original
        ' error number.
        Err.Raise(vbObjectError + 513, , ErrDesc)
    End Sub
    ''' <summary>
    ''' Insertion sort that moves whole rows of X together with their Y values, ascending by Y.
    ''' </summary>
    Sub Orden(ByRef X(,) As Double, ByRef Y() As Double)
        ' Subroutine required for the Simplex algorithm
        Dim Yaux() As Double
        Dim J, I, K, N As Short
        Dim yy As Double
        Dim Entrado As Boolean
        '
        ReDim Yaux(UBound(X, 2))

        ' Row count, which is the number of vertices (N+1 for an N-dimensional simplex).
        N = UBound(X, 1)

        ' Example: Y=[3,1,2]. At J=2, 1 swaps below 3 to give [1,3,2]. At J=3, 2 swaps below 3 to
        ' give [1,2,3], then stops because 2<1 is false.
        For J = 2 To N
            Entrado = False
            I = J - 1

            While Not (Entrado)

                ' Strict < leaves equal values in their current order, so a tie never displaces
                ' the current best row.
                If (Y(I + 1) < Y(I)) Then
                    yy = Y(I)
                    For K = 1 To UBound(X, 2)
                        Yaux(K) = X(I, K)
                    Next
                    Y(I) = Y(I + 1)
                    For K = 1 To UBound(X, 2)
                        X(I, K) = X(I + 1, K)
                    Next
                    Y(I + 1) = yy
                    For K = 1 To UBound(X, 2)
                        X(I + 1, K) = Yaux(K)
                    Next
                    I = I - 1
                    ' Reaching row 0 means the moved row is now the smallest, so the inner scan
                    ' ends.
                    If I = 0 Then Entrado = True
                Else
                    Entrado = True
                End If
            End While
        Next


    End Sub
#End Region

End Class
