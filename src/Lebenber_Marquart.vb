' Fits model parameters by damped least squares (Levenberg-Marquardt) to target data held in
' module-level arrays. NLfitM, NLfit1 and NLfit2 each copy targets into Y, inputs into X and
' starting parameters into A, set the derivative mode and iteration limit, call LMNoLinearFit,
' then write A back to their global source. LMNoLinearFit repeats CalculateMcoef, SolveLS and
' chi2, accepting or rejecting each step and adjusting the damping. DLSflag and AspD3func choose
' which model and derivative routines chi2 and CalculateMcoef call, so both must agree with the
' caller's data layout. Arrays are used from index 1.
Option Strict Off
Option Explicit On
Module Lebenber_Marquart
    ''----< ADOpen-Link >-----------------------------------------------' 
    ''<<< Public Sub NLfitM >>>                                          '
    ''只今位置                 E_ADOPEN.DLL                             '
    ''原位置                   最小２乗法によるあてはめ                 ' 
    ''所属FORM                 OPT_FRM                                  '
    ''機能[概要]               最小２乗法によるあてはめ                 '
    ''機能[詳細]                                                        '
    ''備考                                                              '
    ''------------------------------------------------------------------'
    ''<履歴>                                                            '
    ''作成                     98/07/08                                 '
    ''更新                     98/07/15                                 '
    ''更新                     99/06/20                                 '
    ''更新                                                              '
    ''------------------------------------------------------------------'
    Public Sub NLfitM(ByRef X(,) As Double, ByRef itermax As Integer, ByRef iter As Integer)
        Dim N As Integer
        Dim i As Integer
        Dim Y() As Double
        Dim ch2 As Double
        Dim A() As Double
        N = Noperand
        ReDim X(N, 1)
        ReDim Y(N)
        For i = 1 To N
            Y(i) = OpeTarget(i)
        Next i

        For i = 1 To N
            X(i, 1) = OpeValue(i)
        Next i

        NPARMV = Nvariab
        ReDim A(NPARMV)
        ' getFunct0 runs before VariabX is read, so the starting parameters come from whatever
        ' state it leaves.
        Call NMinterface.getFunct0()
        For i = 1 To NPARMV
            A(i) = VariabX(i)
        Next i
        Deriv_Approx = True
        iter = 0
        ' itermax is ByRef, so the caller receives the limit from DlsIterMaxV; LMNoLinearFit stops
        ' after at most this many passes.
        itermax = DlsIterMaxV
        Call LMNoLinearFit(X, Y, A, ch2, iter, itermax)

        'UPGRADE_WARNING: Array の下限が 0 から 1 に変更されました。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        For i = 1 To UBound(A)
            VariabX(i) = A(i)
        Next i

        ' The fitted parameters, possibly clamped to the VariabLo/VariabUp limits, are passed to
        ' getFunct with mode 1 after being copied into VariabX.
        Call NMinterface.getFunct(A, 1)
    End Sub

    ''' <summary>
    ''' Fits a one-input model: X has one column taken from XCdata and Y from YCdata. The starting
    ''' parameters are the first NPARMV entries of ParmV, and the limit is fixed at 100 passes.
    ''' </summary>
    Public Sub NLfit1()
        Dim NOBS As Integer
        Dim i As Integer
        Dim r As Integer
        Dim Y() As Double
        Dim ch2 As Double
        Dim A() As Double
        Dim X(,) As Double
        Dim iter As Integer
        Dim itermax As Integer

        NOBS = NOBSt
        ReDim X(NOBS, 1)
        ReDim Y(NOBS)

        For i = 1 To NOBS
            Y(i) = YCdata(i)
        Next i

        For i = 1 To NOBS
            X(i, 1) = XCdata(i)
        Next i

        ReDim A(NPARMV)

        'UPGRADE_WARNING: NPARMV の上限を超えています。'1 To UBound(A)' にを超えている可能性があります。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        For i = 1 To NPARMV
            A(i) = ParmV(i)
        Next i

        Deriv_Approx = True

        iter = 0
        ' With itermax 100, LMNoLinearFit also stops once kmax = 25 accepted steps have changed
        ' the error by less than 0.1%.
        itermax = 100

        Call LMNoLinearFit(X, Y, A, ch2, iter, itermax)
        ' Rpol_Error is read after the fit; a nonzero value only restores the default cursor here.
        If (Rpol_Error <> 0) Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
        ' Both branches copy A into ParmV, so ParmV receives the last accepted parameters whether
        ' or not the limit was reached.
        If (iter < itermax) Then
            'UPGRADE_WARNING: NPARMV の上限を超えています。'1 To UBound(A)' にを超えている可能性があります。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
            For i = 1 To UBound(A)
                ParmV(i) = A(i)
            Next i
        Else
            'UPGRADE_WARNING: NPARMV の上限を超えています。'1 To UBound(A)' にを超えている可能性があります。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
            For r = 1 To UBound(A)
                ParmV(r) = A(r)
            Next r
        End If
    End Sub

    ''' <summary>
    ''' Does the same as NLfit1 for a two-input model: column 1 of X comes from XCdata and column 2
    ''' from Xdatb, and Deriv_Approx2 is set instead of Deriv_Approx.
    ''' </summary>
    Public Sub NLfit2()
        Dim NOBS As Integer
        Dim i As Integer
        Dim r As Integer
        Dim Y() As Double
        Dim ch2 As Double
        Dim A() As Double
        Dim X(,) As Double
        Dim iter As Integer
        Dim itermax As Integer

        NOBS = NOBSt
        ReDim Y(NOBS)

        For i = 1 To NOBS
            Y(i) = YCdata(i)
        Next i

        ReDim X(NOBS, 2)

        For i = 1 To NOBS
            X(i, 1) = XCdata(i)
            X(i, 2) = Xdatb(i)
        Next i

        ReDim A(NPARMV)

        'UPGRADE_WARNING: NPARMV の上限を超えています。'1 To UBound(A)' にを超えている可能性があります。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        For i = 1 To NPARMV
            A(i) = ParmV(i)
        Next i

        Deriv_Approx2 = True
        iter = 0
        itermax = 100
        Call LMNoLinearFit(X, Y, A, ch2, iter, itermax)
        If (Rpol_Error <> 0) Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
        If (iter < itermax) Then
            'UPGRADE_WARNING: NPARMV の上限を超えています。'1 To UBound(A)' にを超えている可能性があります。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
            For i = 1 To UBound(A)
                ParmV(i) = A(i)
            Next i
        Else
            'UPGRADE_WARNING: NPARMV の上限を超えています。'1 To UBound(A)' にを超えている可能性があります。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
            For r = 1 To UBound(A)
                ParmV(r) = A(r)
            Next r
        End If
    End Sub
    ''----< ADOpen-Link >-----------------------------------------------' 
    ''<<< Sub LMNoLinearFit >>>                                           '
    ''只今位置                 E_ADOPEN.DLL                             '
    ''原位置                                                            '
    ''所属FORM                                                          '
    ''機能[概要]               非線形最少二乗法,係数は３次元配列に代入  '
    ''機能[詳細]               計算メソッドはレーベンバーグ-マーカート法'
    ''備考                                                              '
    ''------------------------------------------------------------------'
    ''<履歴>                                                            '
    ''                         2000.03.20                               '
    ''------------------------------------------------------------------'
    Public Sub LMNoLinearFit(ByRef X(,) As Double, ByRef Y() As Double, _
    ByRef C() As Double, ByRef ch2 As Double, ByRef Niter As Integer, _
    Optional ByRef Itmax As Integer = 10000)
        'C :<In | Out> optimum coefficients
        'CW:<In>       optimum coefficients  2001.04.13

        Dim Nca As Single
        Dim j As Short
        Dim M(,) As Double
        Dim e As Double
        Dim m0() As Double
        Dim det As Double
        Dim delta As Double

        Dim CW() As Double    'ca+dca; 2001.04.13
        Dim alamda, ochisq, chisq As Double
        Dim mdamp As Double

        Dim epsln As Double
        Dim k, kmax As Short
        Nca = UBound(C)
        ReDim m0(Nca)
        ReDim CW(Nca)

        ' delta is the damping factor applied to the diagonal in CalculateMcoef; e records its
        ' value at the last four-pass check.
        delta = 0.00000001
        e = delta
        k = 0
        Niter = 0
        mdamp = 10.0#
        epsln = 0.0000000000000002       '計算機イプシロンを設定
        ' CShort rounds: Itmax 10000 gives kmax 2500, and Itmax 100 gives 25.
        kmax = CShort(Itmax / 4)

        ' ochisq is the baseline error that each trial step is compared against.
        ochisq = chi2(X, Y, C)

        ' MsgBox is modal, so the fit does not start until the user closes this box and the next
        ' one.
        MsgBox("LMNoLinearFitに入った　Itmax= " & Itmax)

        '########################################################
        '・開始時点のメリット関数を計算
        '########################################################
        ch2 = chi2(X, Y, C)

        '########################################################
        'cha Optim-Results
        '########################################################
        OpeStartFmt = ch2
        MsgBox("スタート前メリット関数値 OpeStartFmt= " & ch2)
        '########################################################
        '・Marge処理
        '########################################################
        LevenMarqOptim.Label_msg.Text = "実行中..."
        LevenMarqOptim.LMexeButton.Visible = False
        LevenMarqOptim.EscButton.Visible = True

        '#########################################################

        Do While k < kmax And Niter < Itmax
            '#######################################################
            '・対称行列Mと一次元配列m0を求める
            '#######################################################
            Call CalculateMcoef(X, Y, C, M, delta)

            '########################################################
            '・行列Mに一次式を適用してm0から解mを求める
            '########################################################
            Call Solve_Linear_Sistems.SolveLS(M, m0, det)

            For j = 1 To Nca
                CW(j) = C(j) + m0(j)
            Next j
            ' The trial error is measured on CW before any limits are applied.
            ch2 = chi2(X, Y, CW)

            ' alamda is updated only when the trial error exceeds epsln. Otherwise it keeps its
            ' previous value, which is 0 on the first pass, so a near-zero error counts as
            ' accepted.
            If ch2 > epsln Then
                alamda = ch2 / ochisq
            End If
            ' chisq is the relative change. For example, ochisq 2.0 and ch2 1.999 give 0.0005,
            ' which is below 0.001 and adds one to k.
            chisq = Math.Abs(ch2 - ochisq)
            If ch2 > epsln Then
                chisq = chisq / ochisq
            End If 'ch2 > epsln

            ' A step is rejected only if the error grows more than tenfold; C is kept and delta is
            ' multiplied by mdamp. For example, 1e-8 becomes 1e-7.
            If alamda > 10.0# Then
                delta = delta * mdamp
            Else 'alamda > 10.#
                If Math.Abs(chisq) < 0.001 Then
                    k = k + 1
                End If
                ' On acceptance the damping is divided by mdamp, which moves the step toward a
                ' plain Gauss-Newton step.
                delta = delta / mdamp
                'the following code is not in Klein.
                '2001.04.12
                For j = 1 To Nca
                    If (DLSflag = 1) Then
                        ' A parameter is clamped only in the DLS fit and only when its limits are
                        ' not both zero.
                        If (VariabLo(j) <> 0 Or VariabUp(j) <> 0) Then
                            If (CW(j) > VariabUp(j)) Then
                                CW(j) = VariabUp(j)
                            ElseIf (CW(j) < VariabLo(j)) Then
                                CW(j) = VariabLo(j)
                            End If
                        End If
                    End If 'DLSflag = 1
                    C(j) = CW(j)
                Next j
                ' ch2 was measured on CW before the limits were applied, so the baseline is taken from C.
                ochisq = chi2(X, Y, C)
            End If 'alamda > 10.0#
            ' Every fourth pass, starting at pass 0, if delta has not changed since the last
            ' check, mdamp drops to 2 for finer steps; otherwise it is set back to 10.
            If (Niter Mod 4 = 0) Then
                If (e = delta) Then
                    mdamp = 2.0#
                Else 'e = delta
                    mdamp = 10.0#
                End If
                e = delta
            End If 'Niter
            Niter = Niter + 1
        Loop

        '########################################################
        '・収束後のメリット関数を計算
        '########################################################
        ch2 = chi2(X, Y, C)

        '#########################################################
        '・cha Optim-Results
        '#########################################################
        OpeEndFmt = ch2

        MsgBox("Niter回 最適化後メリット関数値 OpeEndFmt= " & CStr(Niter) & "回 " & CStr(ch2))

    End Sub 'LMNoLinearFit

    '     ########################################################
    '     ・２乗誤差
    '     ########################################################
    Private Function chi2(ByRef X(,) As Double, _
    ByRef Y As Double(), ByRef C As Double()) As Double
        ' This array stands for  simulated value

        Dim i As Short
        Dim tmp As Double
        Dim Y1() As Double
        Dim YS As Double
        Dim NoneTarget As Short = 0

        ' Y1 is filled by FunctM for DLS; otherwise by Funct or Funct2, chosen by AspD3func.
        If (DLSflag = 1) Then     'CalY を計算する
            Call FunctM(Y1, C, X)
        Else
            If (AspD3func = 1) Then     'CalY を計算する
                Call Funct(Y1, C, X)
            ElseIf (AspD3func = 2) Then
                Call Funct2(Y1, C, X)
            End If
        End If

        YS = 0
        ' UBound(X) is the first dimension of X, so the loop covers every data row.
        For i = 1 To UBound(X)
            '########################################################
            'ch Descript
            If (OpeTgtMode(i) = "HIB" And Y1(i) <= Y(i)) Then
                tmp = 0
            ElseIf (OpeTgtMode(i) = "LOB" And Y(i) <= Y1(i)) Then
                tmp = 0
            ElseIf (OpeTgtMode(i) = "DSP") Then
                NoneTarget = NoneTarget + 1
                tmp = 0
            Else
                tmp = OpeWeight(i) * (Y(i) - Y1(i)) ^ 2
            End If
            '########################################################
            YS = YS + tmp
        Next i

        YS = Math.Sqrt(YS / (Noperand - NoneTarget))  '2001.04.12

        chi2 = YS

    End Function 'chi2

    '     ########################################################
    '     ・Mij(ca)を求める
    '     ########################################################
    Public Sub CalculateMcoef(ByRef X(,) As Double, ByRef Y() As Double, _
    ByRef C() As Double, ByRef Mcoef(,) As Double, ByRef delta As Double)
        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim L(,) As Double
        Dim m() As Double
        Dim Ndata As Single
        Dim Nvar As Single
        Dim w As Double

        ' The ReDim clears Mcoef on every call, so the sums below start from zero.
        ReDim Mcoef(UBound(C), UBound(C) + 1)

        If (DLSflag = 1) Then       'm を計算する
            Call FunctM(m, C, X)
        Else
            If (AspD3func = 1) Then     'm を計算する
                Call Funct(m, C, X)
            ElseIf (AspD3func = 2) Then
                Call Funct2(m, C, X)
            End If
        End If
        '・dm/dC を計算する
        If (DLSflag = 1) Then
            Call DFunctM(L, C, X)
        Else
            If (AspD3func = 1) Then
                Call DFunct(L, C, X)
            ElseIf (AspD3func = 2) Then
                Call DFunct2(L, C, X)
            End If
        End If


        '       その後で以下｛｝
        '       標準のLB方式における重みづけと同じ式になるはず
        Ndata = UBound(X)
        Nvar = UBound(C)

        For i = 1 To Ndata
            ' The operands' weights and target modes apply only to the DLS fit (DLSflag = 1); the
            ' aspheric fits (NLfit1, NLfit2) count every point alike.
            w = 1.0#
            If (DLSflag = 1) Then
                ' Points that chi2 scores as zero are skipped here too, so the step is built only
                ' from points that contribute to the error.
                If (OpeTgtMode(i) = "DSP" Or (OpeTgtMode(i) = "HIB" And m(i) <= Y(i)) Or (OpeTgtMode(i) = "LOB" And Y(i) <= m(i))) Then Continue For
                w = OpeWeight(i)
            End If

            For j = 1 To Nvar
                ' Weighted residual times the derivative of point i with respect to parameter j,
                ' summed over the points that count in chi2.
                Mcoef(j, Nvar + 1) = w * (Y(i) - m(i)) * L(i, j) + Mcoef(j, Nvar + 1)
                ' Only the upper triangle (k >= j) is summed; the loop after this copies it into
                ' the lower triangle, because the matrix is symmetric.
                For k = j To Nvar
                    Mcoef(j, k) = w * L(i, j) * L(i, k) + Mcoef(j, k)
                Next k
            Next j
        Next i
        '06/20 修正はここまで



        For j = 2 To Nvar
            For k = 1 To j - 1
                Mcoef(j, k) = Mcoef(k, j)
            Next k
        Next j
        '       重みづけ

        '       標準のレーベンバーグ・マルカート法では、
        For i = 1 To Nvar
            Mcoef(i, i) = Mcoef(i, i) * (1.0# + delta)
        Next i


    End Sub 'CalculateMcoef
End Module
