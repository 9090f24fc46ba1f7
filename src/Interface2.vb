''' <summary>
''' Evaluates the same postfix token stream per data row and builds derivatives for the model
''' C(4)·exp(-(C(1)x1² + C(2)x2² + C(3)x1x2)). When Deriv_Approx2 is set, DFunct2 returns central
''' differences from Funct2. Otherwise it fills the closed-form columns, then has Derivative_Check2
''' recompute differences and compare them, warning once on disagreement. Rpol_Error is the shared
''' failure signal, read by the difference routine after each evaluation.
''' </summary>
Module Interface2
    Public Deriv_Approx2 As Boolean

    ''' <summary>
    ''' Token codes and stack handling work as in Funct. Every domain error ends with Exit Sub and
    ''' Rpol_Error = 1, no message is shown for any of them, and rows from the failing one onward
    ''' stay 0.
    ''' </summary>
    Sub Funct2(ByRef F As Double(), ByRef C As Double(), ByRef X As Double(,))
        Dim i As Integer
        Dim j, k, NLoc, ip As Short
        Dim Celem, msg As String
        Dim Value1, Value2, Arg1, Arg2 As Double

        Dim NWData As Integer = UBound(X, 1)
        ReDim F(NWData)

        For i = 1 To NWData
            ' Reset per row, so only a failure in this run is counted.
            Rpol_Error = 0
            k = 0 : NLoc = 0
            For j = 1 To NbrStack
                Celem = Out_Stack(j) : ip = ISCode(j)
                If ip = 0 Then
                    'Constant
                    NLoc = NLoc + 1
                    op_stk_C(NLoc) = Val(Out_Stack(j))
                ElseIf (100 < ip And ip < 200) Then
                    'Binary operator:Lv1. + - * / ^
                    Arg1 = op_stk_C(NLoc) : Arg2 = op_stk_C(NLoc - 1)
                    ' The deeper operand goes on the left: tokens 8, 2, "/" give 8/2 = 4.
                    If Celem = "+" Then
                        Value1 = Arg2 + Arg1 : NLoc = NLoc - 1 : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "-" Then
                        Value1 = Arg2 - Arg1 : NLoc = NLoc - 1 : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "*" Then
                        Value1 = Arg2 * Arg1 : NLoc = NLoc - 1 : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "/" Then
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
                        ' A zero or negative LOG argument stops the evaluation for this row and
                        ' all later rows.
                        If Arg1 <= 0 Then Rpol_Error = Rpol_Error + 1 : Exit Sub
                        Value1 = Math.Log(Arg1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "SQR" Then
                        If Arg1 < 0 Then
                            msg = "SQRの中味が負になっています。"
                            msg = msg + "(Data#=" + CStr(i) + " Stack#=" + CStr(CInt(j)) + ")"
                            Rpol_Error = Rpol_Error + 1
                            Exit Sub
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
                        If Arg1 < -1 Or 1 < Arg1 Then Rpol_Error = Rpol_Error + 1 : Exit Sub
                        ' At x = ±1 the divisor is 0, so the quotient is ±Infinity and Atan gives
                        ' ±π/2.
                        Value1 = Math.Atan(Arg1 / Math.Sqrt(-Arg1 * Arg1 + 1)) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "ACOS" Then
                        If Arg1 < -1 Or 1 < Arg1 Then Rpol_Error = Rpol_Error + 1 : Exit Sub
                        Value1 = Math.Atan(-Arg1 / Math.Sqrt(-Arg1 * Arg1 + 1)) + 2 * Math.Atan(1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "ATAN" Then
                        Value1 = Math.Atan(Arg1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "SQRT" Then
                        If Arg1 < 0 Then Rpol_Error = Rpol_Error + 1 : Exit Sub
                        Value1 = Math.Sqrt(Arg1) : op_stk_C(NLoc) = Value1
                    ElseIf Celem = "FABS" Then
                        Value1 = Math.Abs(Arg1) : op_stk_C(NLoc) = Value1
                    End If
                ElseIf ip = 8 Then
                    Value1 = X(i, 1)
                    NLoc = NLoc + 1 : op_stk_C(NLoc) = Value1
                ElseIf ip = 82 Then
                    Value1 = X(i, 2)
                    NLoc = NLoc + 1 : op_stk_C(NLoc) = Value1
                Else
                    k = ip - 900
                    ' Fixed parameters (iCheck = 0) come from DEFINI.AspThetaIni; the others come
                    ' from C at index NPV0(k).
                    If iCheck(k) = 0 Then
                        NLoc = NLoc + 1 : op_stk_C(NLoc) = DEFINI.AspThetaIni(k)
                    Else
                        Value1 = C(NPV0(k))
                        NLoc = NLoc + 1 : op_stk_C(NLoc) = Value1
                    End If
                End If
            Next
            ' The single value left on the stack becomes the model value for row i.
            F(i) = op_stk_C(NLoc)
        Next i
    End Sub
    ''' <summary>
    ''' C needs at least four entries. Each analytic column is a derivative of C(4)·E, where E is
    ''' Arg1. For x1 = 1, x2 = 0, C(1) = 1, E = e^-1 ≈ 0.368, so df(i,4) = 0.368 and df(i,1) =
    ''' -C(4)·0.368.
    ''' </summary>
    Sub DFunct2(ByRef df As Double(,), ByRef C As Double(), ByRef X As Double(,))
        Dim i, p, NWData As Integer
        Dim Arg1 As Double

        p = UBound(C, 1)
        NWData = UBound(X, 1)

        ReDim df(NWData, p)

        If Deriv_Approx2 = True Then
            DFunctApprox2(df, C, X)
            Exit Sub
        End If

        For i = 1 To NWData
            Arg1 = Math.Exp(-(C(1) * X(i, 1) ^ 2 + C(2) * X(i, 2) ^ 2 + C(3) * X(i, 1) * X(i, 2)))

            df(i, 1) = -C(4) * X(i, 1) ^ 2 * Arg1
            df(i, 2) = -C(4) * X(i, 2) ^ 2 * Arg1
            df(i, 3) = -C(4) * X(i, 1) * X(i, 2) * Arg1
            df(i, 4) = Arg1
        Next i

        ' Each analytic call also runs 2p extra Funct2 evaluations for the check; df itself is
        ' left unchanged by it.
        Derivative_Check2(df, C, X)
    End Sub
    ''' <summary>
    ''' Central difference with total step Eps = 0.0001. Both evaluations are checked, and a failure
    ''' stops here with the remaining columns at 0.
    ''' </summary>
    Private Sub DFunctApprox2(ByRef df As Double(,), ByRef C As Double(), ByRef X As Double(,))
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
                    Added_C(k) = C(k) + Eps / 2
                Else
                    Added_C(k) = C(k)
                End If
            Next
            Funct2(h2, Added_C, X)
            If Rpol_Error <> 0 Then Exit Sub

            For k = 1 To p
                If k = i Then
                    Added_C(k) = C(k) - Eps / 2
                Else
                    Added_C(k) = C(k)
                End If
            Next
            Funct2(h1, Added_C, X)
            If Rpol_Error <> 0 Then Exit Sub

            NWData = UBound(h2, 1)
            If i = 1 Then
                ReDim df(NWData, p)
            End If
            For j = 1 To NWData
                df(j, i) = (h2(j) - h1(j)) / Eps
            Next
        Next i
    End Sub
    ''' <summary>
    ''' Compares analytic and difference derivatives element by element. The error is relative when
    ''' |df| &gt; 1e-6 and absolute otherwise, against a threshold of 1000·eps = 0.001. For df = 2.0
    ''' and dfa = 2.003, diff = 0.003/2 = 0.0015 &gt; 0.001, so the message appears; the first
    ''' mismatch ends the check.
    ''' </summary>
    Private Sub Derivative_Check2(ByRef df As Double(,), ByRef C As Double(), ByRef X As Double(,))
        Dim dfa(,) As Double
        Dim eps As Double
        Dim diff As Double
        Dim i, j, p, NWData As Integer

        eps = 1.0E-06

        p = UBound(C, 1)
        NWData = UBound(X, 1)

        ReDim dfa(NWData, p)
        ' This builds an independent difference matrix; the analytic df passed in is only read.
        DFunctApprox2(dfa, C, X)
        For i = 1 To p
            For j = 1 To NWData
                diff = Math.Abs(df(j, i) - dfa(j, i))
                If Math.Abs(df(j, i)) > eps Then diff = diff / Math.Abs(df(j, i))
                If diff > 1000 * eps Then
                    MsgBox("Derivatives: dubious accuracy. Check them", MsgBoxStyle.Information)
                    Exit Sub
                End If
            Next j
        Next i
    End Sub
End Module
