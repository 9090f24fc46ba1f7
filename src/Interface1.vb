''' <summary>
''' Evaluates a postfix expression once per data row to get model values, and builds the matrix of
''' partial derivatives of those values with respect to the parameter vector C. The expression is
''' held in the shared token arrays, and op_stk_C is its operand stack. Funct walks the tokens
''' itself, while FunctM takes its values from getFunct and OpeElmt. DFunct and DFunctM either fill
''' fixed analytic columns or, when Deriv_Approx is set, call a difference routine. That routine
''' perturbs one parameter at a time and reruns Funct or FunctM. Expression failures are signalled
''' by raising the shared counter Rpol_Error.
''' </summary>
Module Interface1
    ''' <summary>
    ''' When True, DFunct and DFunctM take their columns from finite differences instead of the
    ''' analytic formulas.
    ''' </summary>
    Public Deriv_Approx As Boolean

    ''' <summary>
    ''' Arrays are used from index 1: row i of X supplies X(i,1) and X(i,2), and F is reallocated to
    ''' UBound(X,1) entries, so F(0) is never filled. On a domain error (divide by zero, LOG of a
    ''' non-positive value, negative SQR or SQRT, ASIN or ACOS outside [-1,1]) the whole sub returns
    ''' at once, and that row and every later row stay 0 from the ReDim.
    ''' </summary>
    Sub Funct(ByRef F As Double(), ByRef C As Double(), ByRef X As Double(,))
        'LM1.bas
        Dim i As Integer
        Dim j, k, NLoc, ip As Short
        Dim Celem, sch As String
        Dim Value1, Value2, Arg1, Arg2 As Double

        Dim NWData As Integer = UBound(X, 1)
        ReDim F(NWData)

        For i = 1 To NWData
            ' Reset for each row, so after a failure Rpol_Error is exactly 1, whatever rows
            ' succeeded before it.
            Rpol_Error = 0
            k = 0 : NLoc = 0
            ' NLoc is the index of the stack top. Each token either pushes a value or replaces the
            ' top entries, so a well-formed expression leaves one value at NLoc = 1.
            For j = 1 To NbrStack
                Celem = Out_Stack(j) : ip = ISCode(j)
                If ip = 0 Then
                    'Constant
                    NLoc = NLoc + 1
                    ' Val reads the token text as a number.
                    op_stk_C(NLoc) = Val(Out_Stack(j))
                ElseIf (100 < ip And ip < 200) Then
                    'Binary operator:Lv1. + - * / ^
                    Arg1 = op_stk_C(NLoc) : Arg2 = op_stk_C(NLoc - 1)
                    ' Arg1 is the top and Arg2 the entry beneath it, so the deeper operand goes on
                    ' the left. Tokens 3, 2, "-" give 3 - 2 = 1, and the stack shrinks by one.
                    If Celem = "+" Then
                        Value1 = Arg2 + Arg1 : NLoc = NLoc - 1 : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "-" Then
                        Value1 = Arg2 - Arg1 : NLoc = NLoc - 1 : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "*" Then
                        Value1 = Arg2 * Arg1 : NLoc = NLoc - 1 : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "/" Then
                        ' The sub exits before the pop, so rows not yet reached keep their zero
                        ' values.
                        If Arg1 = 0 Then
                            Rpol_Error = Rpol_Error + 1
                            Exit Sub
                        End If
                        Value1 = Arg2 / Arg1 : NLoc = NLoc - 1 : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "^" Then
                        Value1 = Arg2 ^ Arg1 : NLoc = NLoc - 1 : op_stk_C(NLoc) = Value1
                    Else
                    End If
                ElseIf ip = 2 Then
                    'ip=2:x^y =2, y^x=3
                    Arg1 = op_stk_C(NLoc) : Arg2 = op_stk_C(NLoc - 1) : Value1 = Arg2 ^ Arg1
                    ' Code 2 is the same power as "^", but it is chosen by its code rather than by
                    ' the token text.
                    NLoc = NLoc - 1 : op_stk_C(NLoc) = Value1
                ElseIf (300 < ip And ip < 400) Then
                    '300 < ip < 400:
                    '301:SIN	302:COS	303:TAN	304:ATN	305:EXP	306:LOG	307:SQR	308:ABS
                    Arg1 = op_stk_C(NLoc)
                    If Celem = "SIN" Then
                        Value1 = Math.Sin(Arg1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "COS" Then
                        Value1 = Math.Cos(Arg1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "TAN" Then
                        Value1 = Math.Tan(Arg1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "ATN" Then
                        Value1 = Math.Atan(Arg1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "EXP" Then
                        Value1 = Math.Exp(Arg1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "LOG" Then
                        ' Return here ends the whole sub, not just this token, just like Exit Sub
                        ' in the "/" branch.
                        If Arg1 <= 0 Then Rpol_Error = Rpol_Error + 1 : Return
                        Value1 = Math.Log(Arg1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "SQR" Then
                        If Arg1 < 0 Then
                            sch = "SQRの中味が負になりました。"
                            ' Negative SQR is the only domain error here that shows a message; the
                            ' others only count.
                            MsgBox(sch, MsgBoxStyle.OkOnly, DEFINI.AppName)
                            Rpol_Error = Rpol_Error + 1
                            Return
                        End If
                        Value1 = Math.Sqrt(Arg1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "ABS" Then
                        Value1 = Math.Abs(Arg1) : op_stk_C(NLoc) = Value1
                    End If
                ElseIf (400 < ip And ip < 500) Then
                    'Trigono1
                    '401:ASIN	402:ACOS	403:ATAN	404:SQRT	405:FABS
                    Arg1 = op_stk_C(NLoc)
                    If Celem = "ASIN" Then
                        If Arg1 < -1 Or 1 < Arg1 Then Rpol_Error = Rpol_Error + 1 : Return
                        ' Arcsine computed as atan(x/sqrt(1-x²)). At x = ±1 the divisor is 0, the
                        ' double division gives ±Infinity and Atan returns ±π/2, so both range
                        ' ends still work.
                        Value1 = Math.Atan(Arg1 / Math.Sqrt(-Arg1 * Arg1 + 1)) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "ACOS" Then
                        If Arg1 < -1 Or 1 < Arg1 Then Rpol_Error = Rpol_Error + 1 : Return
                        ' 2*Atan(1) is π/2, so this gives π/2 - arcsin(x). For x = 0 it gives π/2;
                        ' for x = 1 it gives Atan(-Infinity) + π/2 = 0.
                        Value1 = Math.Atan(-Arg1 / Math.Sqrt(-Arg1 * Arg1 + 1)) + 2 * Math.Atan(1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "ATAN" Then
                        Value1 = Math.Atan(Arg1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "SQRT" Then
                        If Arg1 < 0 Then Rpol_Error = Rpol_Error + 1 : Return
                        Value1 = Math.Sqrt(Arg1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "FABS" Then
                        Value1 = Math.Abs(Arg1) : op_stk_C(NLoc) = Value1
                    End If
                ElseIf ip = 8 Then
                    ' Code 8 pushes the row's first variable, and code 82 its second.
                    Value1 = X(i, 1)
                    NLoc = NLoc + 1 : op_stk_C(NLoc) = Value1
                ElseIf ip = 82 Then
                    Value1 = X(i, 2)
                    NLoc = NLoc + 1 : op_stk_C(NLoc) = Value1
                Else
                    ' Any other code is a parameter reference 900+k. If iCheck(k) is 0, the value
                    ' is held at DEFINI.AspThetaIni(k); otherwise it is read from C at index
                    ' NPV0(k), not at k.
                    k = ip - 900
                    If iCheck(k) = 0 Then
                        NLoc = NLoc + 1 : op_stk_C(NLoc) = DEFINI.AspThetaIni(k)
                    Else
                        Value1 = C(NPV0(k))
                        NLoc = NLoc + 1 : op_stk_C(NLoc) = Value1
                    End If
                End If
            Next
            ' The value left on top of the stack is the model value for row i.
            F(i) = op_stk_C(NLoc)
        Next i
    End Sub
    ''' <summary>
    ''' Same contract as Funct, but getFunct is called once with the parameters and OpeElmt gives
    ''' each row's value. Any runtime error jumps to ErrHandler, which adds 1 to Rpol_Error and
    ''' leaves the unfilled rows at 0. Unlike Funct, this sub never resets Rpol_Error.
    ''' </summary>
    Sub FunctM(ByRef F As Double(), ByRef C As Double(), ByRef X As Double(,))
        '2016/12/04

        On Error GoTo ErrHandler
        Dim NWData As Integer = UBound(X, 1)
        ReDim F(NWData)

        Dim i As Integer
        Call getFunct(C, 0)
        For i = 1 To NWData
            F(i) = OpeElmt(i)
        Next
        Exit Sub

ErrHandler:
        If Err.Number = 0 Then
        Else
            Rpol_Error += 1
        End If
    End Sub
    ''' <summary>
    ''' Fills df(row, parameter). Without Deriv_Approx, columns 1 and 2 are the partial derivatives
    ''' of exp(C(1)·x) + C(2) for x = X(i,1), that is x·exp(C(1)·x) and 1. Any further columns stay
    ''' 0.
    ''' </summary>
    Sub DFunct(ByRef df As Double(,), ByRef C As Double(), ByRef X As Double(,))
        Dim i As Integer

        Dim p, NWData As Integer
        p = UBound(C, 1)
        NWData = UBound(X, 1)

        ' Allocation happens before the branch, so both paths start from a zeroed matrix of the
        ' right shape.
        ReDim df(NWData, p)

        If Deriv_Approx = True Then
            DFunctApprox(df, C, X)
            Exit Sub
        End If

        For i = 1 To NWData
            df(i, 1) = X(i, 1) * Math.Exp(C(1) * X(i, 1))
            df(i, 2) = 1.0#
        Next

    End Sub
    ''' <summary>
    ''' The analytic columns match DFunct; only the approximate path differs, using FunctM with a
    ''' separate step per parameter.
    ''' </summary>
    Sub DFunctM(ByRef df As Double(,), ByRef C As Double(), ByRef X As Double(,))
        Dim i As Integer

        Dim p, NWData As Integer
        p = UBound(C, 1)
        NWData = UBound(X, 1)

        ReDim df(NWData, p)

        If Deriv_Approx = True Then
            DFunctMApprox(df, C, X)
            Exit Sub
        End If

        For i = 1 To NWData
            df(i, 1) = X(i, 1) * Math.Exp(C(1) * X(i, 1))
            df(i, 2) = 1.0#
        Next

    End Sub
    ''' <summary>
    ''' Central difference with total step Eps: column i is (F(C + Eps/2 in slot i) - F(C - Eps/2 in
    ''' slot i)) / Eps. For F = C(1)² at C(1) = 3, this is (3.00005² - 2.99995²)/0.0001 =
    ''' 0.0006/0.0001 = 6.
    ''' </summary>
    Private Sub DFunctApprox(ByRef df As Double(,), ByRef C As Double(), ByRef X As Double(,))
        Dim Eps As Double
        Dim i, j, p, k, NWData As Integer
        Dim Added_C() As Double
        Dim h1(-1) As Double, h2(-1) As Double

        Eps = 0.0001

        p = UBound(C, 1)
        ReDim Added_C(p)

        ' Added_C is rebuilt in full before each evaluation, so one column's perturbation never
        ' carries into the next.
        For i = 1 To p
            For k = 1 To p
                If k = i Then
                    Added_C(k) = C(k) + Eps / 2
                Else
                    Added_C(k) = C(k)
                End If
            Next
            Funct(h2, Added_C, X)
            ' A failure at the upper point ends the whole Jacobian, and the later columns stay 0.
            If Rpol_Error <> 0 Then Exit Sub

            For k = 1 To p
                If k = i Then
                    Added_C(k) = C(k) - Eps / 2
                Else
                    Added_C(k) = C(k)
                End If
            Next
            Funct(h1, Added_C, X)

            NWData = UBound(h2, 1)
            ' df is resized from the result length on the first column only, since every column
            ' has the same row count.
            If i = 1 Then
                ReDim df(NWData, p)
            End If
            For j = 1 To NWData
                df(j, i) = (h2(j) - h1(j)) / Eps
            Next
        Next i
    End Sub
    ''' <summary>
    ''' Like DFunctApprox, but each parameter gets its own step and the model values come from
    ''' FunctM.
    ''' </summary>
    Private Sub DFunctMApprox(ByRef df As Double(,), ByRef C As Double(), ByRef X As Double(,))
        Dim Eps As Double
        Dim i, j, p, k, NWData As Integer
        Dim MeshO() As Double
        Dim Added_C() As Double
        Dim h1(-1) As Double, h2(-1) As Double

        Eps = 0.0001

        p = UBound(C, 1)
        ReDim MeshO(p)

        ' Steps follow VariabType(k). Most types use 0.1% of the current value: C(k) = 250 of type
        ' "TH" gives 0.25, so the points are 250.125 and 249.875. A zero value falls back to a
        ' fixed step or one scaled from a Diff_ value. "N1" and "NV" are always fixed, and other
        ' types keep Eps.
        For k = 1 To p
            MeshO(k) = Eps
            '2007/01/10 start
            Select Case VariabType(k)
                Case "CV"
                    If C(k) = 0.0# Then MeshO(k) = 0.00001 Else MeshO(k) = C(k) * 0.001
                Case "TH"
                    If C(k) = 0.0# Then MeshO(k) = 0.001 Else MeshO(k) = C(k) * 0.001
                Case "CC"
                    If C(k) = 0.0# Then MeshO(k) = 0.0001 Else MeshO(k) = C(k) * 0.001
                Case "AD"
                    If C(k) = 0.0# Then MeshO(k) = Diff_Coef * 0.001 Else MeshO(k) = C(k) * 0.001
                Case "AE"
                    If C(k) = 0.0# Then MeshO(k) = Diff_Ad * 0.001 Else MeshO(k) = C(k) * 0.001
                Case "AF"
                    If C(k) = 0.0# Then MeshO(k) = Diff_Ae * 0.001 Else MeshO(k) = C(k) * 0.001
                Case "AG"
                    If C(k) = 0.0# Then MeshO(k) = Diff_Af * 0.001 Else MeshO(k) = C(k) * 0.001
                Case "N1"
                    MeshO(k) = 1.0E-06
                Case "NV"
                    MeshO(k) = 0.001
                Case Else
            End Select
            '2007/01/10 stop
        Next

        ReDim Added_C(p)

        For i = 1 To p
            For k = 1 To p
                If k = i Then
                    Added_C(k) = C(k) + MeshO(k) / 2
                Else
                    Added_C(k) = C(k)
                End If
            Next
            FunctM(h2, Added_C, X)

            For k = 1 To p
                If k = i Then
                    Added_C(k) = C(k) - MeshO(k) / 2
                Else
                    Added_C(k) = C(k)
                End If
            Next
            FunctM(h1, Added_C, X)

            NWData = UBound(h2, 1)
            If i = 1 Then
                ReDim df(NWData, p)
            End If
            For j = 1 To NWData
                ' The division uses the same signed step as the perturbation, so a negative C(k),
                ' and hence a negative step, still gives the correct slope.
                df(j, i) = (h2(j) - h1(j)) / MeshO(i)
            Next
        Next i
    End Sub
    ''' <summary>
    ''' Forward difference: column i is (F(C + Eps in slot i) - F(C)) / Eps, and the unshifted point
    ''' is evaluated again for each column. Its error is first order in Eps, against second order
    ''' for the central versions.
    ''' </summary>
    Private Sub DFunctApproxP(ByRef df As Double(,), ByRef C As Double(), ByRef X As Double(,))
        Dim Eps As Double
        Dim i, j, p, k, NWData As Integer
        Dim Added_C() As Double
        Dim h1(-1) As Double, h2(-1) As Double

        Eps = 0.0001

        p = UBound(C, 1)
        ReDim Added_C(p)

        For i = 1 To p
            For k = 1 To p
                If k = i Then
                    Added_C(k) = C(k) + Eps
                Else
                    Added_C(k) = C(k)
                End If
            Next
            Funct(h2, Added_C, X)

            ' Both branches copy C, so h1 is the model at the unperturbed parameters.
            For k = 1 To p
                If k = i Then
                    Added_C(k) = C(k)
                Else
                    Added_C(k) = C(k)
                End If
            Next
            Funct(h1, Added_C, X)

            NWData = UBound(h2, 1)
            If i = 1 Then
                ReDim df(NWData, p)
            End If
            For j = 1 To NWData
                df(j, i) = (h2(j) - h1(j)) / Eps
            Next
        Next i
    End Sub
End Module
