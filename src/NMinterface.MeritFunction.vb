' Computes the merit value for the NM-method search: each operand is evaluated through
' OperandFunc, scored against its target, weight and mode, and the scores are summed into a root
' mean over the operands that count. getFunct0 scores the current state as it stands, while
' getFunct first applies the parameter vector X through ChangeVariab and then scores the same way.
' Both clear the optimization table with ResetOptimObjTable and then refill the shared OpeElmt and
' OpeValue arrays for operands 1 to Noperand. EscapeF returns a separate Gaussian term centred on
' XL, which is zero unless IncludeEscFlag is set.
Option Strict Off
Option Explicit On

Partial Module NMinterface

    '----- NM法用ターゲット関数（パラメータＸを用いない）-----
    ' output: 目的関数値 fx（実数）2004.0918

    Function getFunct0() As Object

        Dim ii, jj, afx As Object
        Dim fx As Double
        Dim Isp0 As Short '------temp 2005.08.18

        jj = 0.0
        '2008.04.15-----

        jj = 0.0
        Isp0 = 0 ' 2005.08.18

        ResetOptimObjTable()

        For ii = 1 To Noperand
            ' With errors resumed, a failure inside OperandFunc is detected only through
            ' Err.Number on the next line.
            On Error Resume Next
            OperandFunc(ii, fx)
            ' Any error, or a value at or above 1.0E+15, pins both the element and its penalty to
            ' 1.0E+15 unsquared, so a failed operand dominates the sum; a DSP operand still gets
            ' zero penalty.
            If Err.Number <> 0 Or fx >= 1.0E+15 Then
                fx = 1.0E+15
                OpeElmt(ii) = fx
                OpeValue(ii) = fx
                If OpeTgtMode(ii) = "DSP" Then '------temp 2005.08.18
                    Isp0 = Isp0 + 1 '------temp 2005.08.18
                    OpeValue(ii) = 0 '------temp 2005.08.18
                End If '------temp 2005.08.18
            Else
                OpeElmt(ii) = fx
                ' HIB costs nothing at or below target, LOB at or above target, DSP always;
                ' otherwise the weighted squared miss, e.g. fx 3, target 1, weight 2 gives 8.
                If OpeTgtMode(ii) = "HIB" And OpeElmt(ii) <= OpeTarget(ii) Then
                    OpeValue(ii) = 0
                ElseIf OpeTgtMode(ii) = "LOB" And OpeTarget(ii) <= OpeElmt(ii) Then
                    OpeValue(ii) = 0
                ElseIf OpeTgtMode(ii) = "DSP" Then '------temp 2005.08.18
                    Isp0 = Isp0 + 1 '------temp 2005.08.18
                    OpeValue(ii) = 0 '------temp 2005.08.18
                Else
                    OpeValue(ii) = (fx - OpeTarget(ii)) ^ 2 * OpeWeight(ii)
                End If
            End If
            afx = OpeValue(ii)
            jj = jj + afx
        Next ii

        '2008.04.15------
        If (DLSflag = 1) Then

            ' DSP operands are left out of the divisor, and one more is left out when GEflag is 1
            ' and EscapeHVtemp is 0; e.g. 5 operands, 2 DSP, sum 12 gives Sqrt(12/3) = 2.
            If GEflag = 1 And EscapeHVtemp < 0 Then
                getFunct0 = Math.Sqrt(jj / (Noperand - Isp0)) '2011.01.05
            ElseIf GEflag = 1 And EscapeHVtemp = 0 Then
                getFunct0 = Math.Sqrt(jj / (Noperand - 1 - Isp0)) '2011.01.05
            Else
                getFunct0 = Math.Sqrt(jj / (Noperand - Isp0)) '2011.01.05
            End If

        Else

            If GEflag = 1 And EscapeHVtemp < 0 Then
                getFunct0 = Math.Sqrt(jj / (Noperand - Isp0)) '2011.01.05
            ElseIf GEflag = 1 And EscapeHVtemp = 0 Then
                getFunct0 = Math.Sqrt(jj / (Noperand - 1 - Isp0)) '2011.01.05
            Else
                getFunct0 = Math.Sqrt(jj / (Noperand - Isp0)) '2011.01.05
            End If

        End If

    End Function

    '----- NM法用ターゲット関数（パラメータＸを用いる）-----
    ' input: パラメータ X および他の定数・係数（実数、変数）
    ' output: 目的関数値 fx（実数）

    Function getFunct(ByRef X As Object, ByRef Iupdate As Object) As Object

        Dim ii, jj, afx As Object
        Dim fx As Double
        Dim Isp0 As Short '------temp 2005.08.18

        jj = 0.0

        ' X must be applied before the loop so that OperandFunc evaluates the new parameters.
        Call ChangeVariab(X, Iupdate) ' --- Added 2006.03.02

        jj = 0.0
        '2008.04.15-----

        Isp0 = 0 '------temp 2005.08.18

        ResetOptimObjTable()

        For ii = 1 To Noperand
            On Error Resume Next
            OperandFunc(ii, fx)
            If Err.Number <> 0 Or fx >= 1.0E+15 Then
                fx = 1.0E+15
                OpeElmt(ii) = fx
                OpeValue(ii) = fx
                If OpeTgtMode(ii) = "DSP" Then '------temp 2005.08.18
                    Isp0 = Isp0 + 1 '------temp 2005.08.18
                    OpeValue(ii) = 0 '------temp 2005.08.18
                End If '------temp 2005.08.18
            Else
                OpeElmt(ii) = fx
                If OpeTgtMode(ii) = "HIB" And OpeElmt(ii) <= OpeTarget(ii) Then
                    OpeValue(ii) = 0
                ElseIf OpeTgtMode(ii) = "LOB" And OpeTarget(ii) <= OpeElmt(ii) Then
                    OpeValue(ii) = 0
                ElseIf OpeTgtMode(ii) = "DSP" Then '------temp 2005.08.18
                    Isp0 = Isp0 + 1 '------temp 2005.08.18
                    OpeValue(ii) = 0 '------temp 2005.08.18
                Else
                    OpeValue(ii) = (fx - OpeTarget(ii)) ^ 2 * OpeWeight(ii)
                End If
            End If
            afx = OpeValue(ii)
            jj = jj + afx
        Next ii

        '2008.04.15-----
        If (DLSflag = 1) Then

            If GEflag = 1 And EscapeHVtemp < 0 Then
                getFunct = Math.Sqrt(jj / (Noperand - Isp0)) '2011.01.05
            ElseIf GEflag = 1 And EscapeHVtemp = 0 Then
                getFunct = Math.Sqrt(jj / (Noperand - 1 - Isp0)) '2011.01.05
            Else
                getFunct = Math.Sqrt(jj / (Noperand - Isp0)) '2011.01.05
            End If
            '------temp 2005.08.18

        Else

            If GEflag = 1 And EscapeHVtemp < 0 Then
                getFunct = Math.Sqrt(jj / (Noperand - Isp0)) '2011.01.05
            ElseIf GEflag = 1 And EscapeHVtemp = 0 Then
                getFunct = Math.Sqrt(jj / (Noperand - 1 - Isp0)) '2011.01.05
            Else
                getFunct = Math.Sqrt(jj / (Noperand - Isp0)) '2011.01.05
            End If
            '------temp 2005.08.18

        End If

        ' NM 法用の目的関数 getFunct の戻り値としては、実数ならなんでも良い

    End Function

    '--- Added 2006.03.02
    Function EscapeF(ByRef X() As Double, ByRef XL() As Double) As Object

        Dim ii As Short
        Dim BITI1 As Double, dddd As Double, EscapeF0 As Double

        ' With the escape term switched off the function returns 0, so it adds nothing to any
        ' total it is used in.
        If IncludeEscFlag = 0 Then
            EscapeF = 0.0
            Exit Function
        End If

        EscapeF0 = 0

        ' Squared Euclidean distance between X and XL over indices 1 to Nvariab.
        For ii = 1 To Nvariab
            EscapeF0 = EscapeF0 + (X(ii) - XL(ii)) ^ 2 '--- 2007.04.05
        Next

        ' Gives Sqrt(EscapeHVtemp) times a Gaussian of width EscapeWV; at XL the factor is 1, and
        ' when the squared distance is 2·EscapeWV² it falls to e^-1.
        BITI1 = -1 * (0.5 * EscapeF0 / (EscapeWV ^ 2)) '------ 2007.03.28
        dddd = Math.Sqrt(EscapeHVtemp)
        EscapeF = dddd * Math.Exp(BITI1)

    End Function

End Module
