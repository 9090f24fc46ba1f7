' Turns an infix formula into postfix and evaluates it at data points, comparing the results with
' observed values. The recursive-descent chain expr2rpn, term, factor and primitive reads the text
' through the shared cursor s_pointer and hands each postfix token to CodeGen. CodeGen appends the
' token to Out_Stack with a category code in ISCode taken from ISCX. CheckRevPolFunc or
' GenerateRevPoland resets that state, runs the parse, refines the codes and numbers the distinct
' coefficient labels; one of them must run before rpn_calc, which walks the coded tokens for given
' X and xb values. FuncCheck calls rpn_calc for each point in a range and reduces the residuals to
' an RMS value, while rpn_val evaluates a postfix string of literal numbers directly.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Module RevPoland

    Public Const ERROR_ALREADY_EXISTS As Integer = 183

    Public Const LParen As String = "("
    Public Const RParen As String = ")"

    ''' <summary>
    ''' Three-letter function names, each followed by one comma, so name k (counting from 1) starts
    ''' at 4*(k-1)+1; func, primitive and rpn_val rely on that spacing, so a new name must also be
    ''' exactly three letters. With eight names the string is 31 characters and func scans (31+1)\4
    ''' = 8 slots.
    ''' </summary>
    Public Const prime As String = "SIN,COS,TAN,ATN,EXP,LOG,SQR,ABS"
    ''' <summary>
    ''' Four-letter names spaced every five characters, name k at 5*(k-1)+1; 14 characters give
    ''' (14+1)\5 = 3 slots in func4.
    ''' </summary>
    Public Const prime4 As String = "SQRT,ATAN,FABS"
    ''' <summary>
    ''' Error count: zeroed at the start of each parse and of each rpn_calc call, raised by every
    ''' failing check, and read by callers as failure whenever it is not zero.
    ''' </summary>
    Public Rpol_Error As Object

    ''' <summary>
    ''' 1-based cursor into the text being parsed or evaluated; every scanning routine reads and
    ''' advances it.
    ''' </summary>
    Public s_pointer As Object
    ''' <summary>
    ''' Top index shared by the parse-time name stack op_stk_G and by push_C and pop_C on op_stk_C;
    ''' it is raised before storing, so slot 0 is never pushed to and a 201st nested entry would
    ''' fall outside the arrays.
    ''' </summary>
    Public stk_pointer As Object
    ''' <summary>
    ''' Number of postfix tokens CodeGen has emitted so far, and so the last filled slot in
    ''' Out_Stack and ISCode.
    ''' </summary>
    Public Istack_Count As Short

    ''' <summary>
    ''' Operators and function names held while their operands are parsed.
    ''' </summary>
    Public op_stk_G(200) As String
    ''' <summary>
    ''' Value stack; rpn_val goes through push_C and pop_C, while rpn_calc indexes it with its own
    ''' local pointer.
    ''' </summary>
    Public op_stk_C(200) As Double
    ''' <summary>
    ''' Postfix tokens in order, from 1 to Istack_Count; numbers are stored as text without their
    ''' trailing comma.
    ''' </summary>
    Public Out_Stack(200) As Object

    ''' <summary>
    ''' Number of postfix entries rpn_calc walks, copied from Istack_Count only after a parse
    ''' without errors.
    ''' </summary>
    Public NbrStack As Short
    ''' <summary>
    ''' Readable postfix listing: each token followed by a space, numbers still carrying their
    ''' comma.
    ''' </summary>
    Public stdout As String

    Public Setumei As String
    ''' <summary>
    ''' Number of distinct coefficient labels found by the last successful parse; AspKeiLabel holds
    ''' them at 1 to NbrKei.
    ''' </summary>
    Public NbrKei As Short
    ''' <summary>
    ''' 0 when every point evaluated, otherwise the index of the first point whose evaluation
    ''' failed; FuncSolCheck plays the same role for the solved coefficients.
    ''' </summary>
    Public FuncIniCheck As Short
    Public FuncSolCheck As Short
    ''' <summary>
    ''' Root-mean-square residual over the point range, or -999.9 when a point failed; RmsSol is the
    ''' counterpart for the solved coefficients.
    ''' </summary>
    Public RmsIni As Double
    Public RmsSol As Double
    Public NparmVV As Short

    Public NPV_Renamed(100) As Short
    Public NPV0(100) As Short
    Public iCheck(100) As Short
    Public NOBSt As Short

    ''' <summary>
    ''' Category code of each Out_Stack entry. The parser writes 0 for a number, 1 for a binary
    ''' operator, 3 or 4 for a three- or four-letter function, 8 or 82 for the two independent
    ''' variables and 9 for any other label; the post-pass turns 1, 3, 4 and 9 into 101-105,
    ''' 301-308, 401-405 and 900 plus the coefficient number, and -1 marks an unset slot.
    ''' </summary>
    Public ISCode(200) As Short
    ''' <summary>
    ''' Code CodeGen attaches to the next token; CodeGen puts it back to -1 afterwards, so each
    ''' emitting step sets it first.
    ''' </summary>
    Public ISCX As Short

    ''' <summary>
    ''' Evaluates the formula at every point from AspStepSV to AspStepEV and turns the residuals
    ''' against Ydata into an RMS value. Flag 1 passes 1 to rpn_calc so the initial coefficients are
    ''' used, and fills YdataIni, FuncIniCheck and RmsIni; flag 2 uses the solved coefficients and
    ''' fills YdataSol, FuncSolCheck and RmsSol; any other flag does nothing. For residuals 3 and 4
    ''' at two points the sum is 25, the mean 12.5 and the RMS about 3.536.
    ''' </summary>
    Public Sub FuncCheck(ByRef IS_Flag As Short)
        Dim xspSV, xspEV As Short
        Dim i As Short
        Dim ix, xb, yfunc As Double
        Dim iSta As Short
        If IS_Flag = 1 Then
            ' Reset before the loop so that 0 still means success when every point passes.
            FuncIniCheck = 0
            RmsIni = 0

            xspSV = AspStepSV : xspEV = AspStepEV
            For i = xspSV To xspEV
                ix = Xdata(i) : xb = Xdatb(i)
                iSta = 1
                yfunc = rpn_calc(ix, xb, iSta)
                ' rpn_calc zeroes Rpol_Error on entry, so a nonzero value here belongs to this
                ' point alone; the loop stops at the first failure and later YdataIni entries keep
                ' their old values.
                If (Rpol_Error <> 0) Then
                    FuncIniCheck = i : RmsIni = -999.9
                    Exit Sub
                End If
                YdataIni(i) = yfunc
                RmsIni = RmsIni + (yfunc - Ydata(i)) ^ 2
            Next i
            ' Mean of the squared residuals over the size of the inclusive range, whose root is
            ' taken next.
            RmsIni = RmsIni / (AspStepEV - AspStepSV + 1)
            RmsIni = System.Math.Sqrt(RmsIni)
        ElseIf IS_Flag = 2 Then
            FuncSolCheck = 0
            RmsSol = 0

            xspSV = AspStepSV : xspEV = AspStepEV
            For i = xspSV To xspEV
                ix = Xdata(i) : xb = Xdatb(i)
                iSta = 2
                yfunc = rpn_calc(ix, xb, iSta)
                If (Rpol_Error <> 0) Then
                    FuncSolCheck = i : RmsSol = -999.9
                    Exit Sub
                End If
                YdataSol(i) = yfunc
                RmsSol = RmsSol + (yfunc - Ydata(i)) ^ 2
            Next i
            RmsSol = RmsSol / (AspStepEV - AspStepSV + 1)
            RmsSol = System.Math.Sqrt(RmsSol)
        End If

    End Sub
    ''' <summary>
    ''' Evaluates the coded postfix in Out_Stack and ISCode for one point, binding code 8 to X and
    ''' code 82 to xb; coefficient codes from 901 read AspThetaIni when inisolflag is 1 or AspTheta
    ''' when it is 2. It walks entries 1 to NbrStack, pushing operands on op_stk_C and replacing the
    ''' top one or two with each operator's result, then returns the final top. It needs NbrStack
    ''' and ISCode from a prior successful CheckRevPolFunc or GenerateRevPoland; a guarded failure
    ''' raises Rpol_Error and returns 0.
    ''' </summary>
    Public Function rpn_calc(ByRef X As Double, ByRef xb As Double, ByRef inisolflag As Short) As Double
        ' Any runtime error, such as an index outside the stack or coefficient arrays, jumps to
        ' L0, which counts it in Rpol_Error; the function then returns 0.
        On Error GoTo L0

        Dim mykigou As String
        Dim i, pointer, counter, ipKei As Short
        Dim S1, S2, S3 As Double

        Rpol_Error = 0
        ipKei = 0
        ' Local top index for op_stk_C, independent of stk_pointer; a well-formed formula leaves
        ' it at 1 after the last entry.
        pointer = 0
        For i = 1 To NbrStack
            mykigou = Out_Stack(i)
            counter = ISCode(i)
            If counter = 0 Then
                pointer = pointer + 1
                ' Numbers are kept as text and converted by Val at every call; the text may carry
                ' the leading space Str gave it, which Val ignores.
                op_stk_C(pointer) = VB.Val(Out_Stack(i))
            Else
                ' Binary operators take the right operand S1 from the top and the left S2 beneath
                ' it and leave one result in S2's slot; for 7 then 2 pushed, '-' gives 7 - 2 = 5
                ' and the pointer drops from 2 to 1. The operator is picked by its text, not its
                ' code.
                If (100 < counter And counter < 200) Then
                    S1 = op_stk_C(pointer)
                    S2 = op_stk_C(pointer - 1)

                    If mykigou = "+" Then
                        S3 = S2 + S1
                        pointer = pointer - 1
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "-" Then
                        S3 = S2 - S1
                        pointer = pointer - 1
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "*" Then
                        S3 = S2 * S1
                        pointer = pointer - 1
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "/" Then
                        ' A zero divisor shows a message and stops with the count raised; the
                        ' partial stack is abandoned and 0 is returned.
                        If (S1 = 0) Then
                            MsgBox("ｾﾞﾛ除算が起こりました。", MsgBoxStyle.OkOnly, AppName)
                            Rpol_Error = Rpol_Error + 1
                            Exit Function
                        End If
                        S3 = S2 / S1
                        pointer = pointer - 1
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "^" Then
                        S3 = S2 ^ S1
                        pointer = pointer - 1
                        op_stk_C(pointer) = S3
                    Else
                    End If

                ElseIf (counter = 2) Then
                    'べき乗
                    S1 = op_stk_C(pointer)
                    S2 = op_stk_C(pointer - 1)
                    S3 = S2 ^ S1
                    pointer = pointer - 1
                    op_stk_C(pointer) = S3

                ElseIf (300 < counter And counter < 400) Then
                    ' Functions replace the top value in place, so the pointer does not move.
                    S1 = op_stk_C(pointer)

                    If mykigou = "SIN" Then
                        S3 = System.Math.Sin(S1)
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "COS" Then
                        S3 = System.Math.Cos(S1)
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "TAN" Then
                        S3 = System.Math.Tan(S1)
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "ATN" Then
                        S3 = System.Math.Atan(S1)
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "EXP" Then
                        S3 = System.Math.Exp(S1)
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "LOG" Then
                        ' Natural logarithm; for zero or negative input Math.Log returns negative
                        ' infinity or NaN rather than throwing, so that result is pushed on
                        ' without raising Rpol_Error.
                        S3 = System.Math.Log(S1)
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "SQR" Then
                        ' A negative root argument stops evaluation with the count raised but,
                        ' unlike division by zero, shows no message.
                        If (S1 < 0) Then
                            Rpol_Error = Rpol_Error + 1
                            Exit Function
                        End If
                        S3 = System.Math.Sqrt(S1)
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "ABS" Then
                        S3 = System.Math.Abs(S1)
                        op_stk_C(pointer) = S3
                    End If

                ElseIf (400 < counter And counter < 500) Then
                    S1 = op_stk_C(pointer)

                    If mykigou = "ASIN" Then
                        If (S1 < -1 Or S1 > 1) Then
                            MsgBox("ASINの引数が適用範囲外になりました。", MsgBoxStyle.OkOnly, AppName)
                            Rpol_Error = Rpol_Error + 1
                            Exit Function
                        End If
                        ' Arcsine through arctangent, asin(s) = atan(s / sqrt(1 - s^2)); at s = 1
                        ' the division gives positive infinity and Atan returns pi/2, so the range
                        ' ends still work.
                        S3 = System.Math.Atan(S1 / System.Math.Sqrt(-S1 * S1 + 1))
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "ACOS" Then
                        If (S1 < -1 Or S1 > 1) Then
                            MsgBox("ACOSの引数が適用範囲外になりました。", MsgBoxStyle.OkOnly, AppName)
                            Rpol_Error = Rpol_Error + 1
                            Exit Function
                        End If
                        ' Arccosine as pi/2 minus the arcsine, with 2*Atan(1) supplying pi/2; at s
                        ' = 0 this gives 0 + pi/2.
                        S3 = System.Math.Atan(-S1 / System.Math.Sqrt(-S1 * S1 + 1)) + 2 * System.Math.Atan(1)
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "ATAN" Then
                        S3 = System.Math.Atan(S1)
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "SQRT" Then
                        If (S1 < 0) Then
                            Rpol_Error = Rpol_Error + 1
                            Exit Function
                        End If
                        S3 = System.Math.Sqrt(S1)
                        op_stk_C(pointer) = S3
                    ElseIf mykigou = "FABS" Then
                        S3 = System.Math.Abs(S1)
                        op_stk_C(pointer) = S3
                    End If
                ElseIf counter = 8 Then
                    'X変数
                    S3 = X
                    ' The variable bound to AspFuncVar pushes the X passed in; code 82 below
                    ' pushes xb the same way.
                    pointer = pointer + 1
                    op_stk_C(pointer) = S3

                ElseIf counter = 82 Then
                    S3 = xb
                    pointer = pointer + 1
                    op_stk_C(pointer) = S3

                Else
                    ' Any other code is read as a coefficient numbered code minus 900, so 903
                    ' reads element 3 of AspThetaIni or AspTheta; with inisolflag other than 1 or
                    ' 2 nothing is pushed.
                    ipKei = counter - 900
                    If (inisolflag = 1) Then
                        S3 = AspThetaIni(ipKei)
                        pointer = pointer + 1
                        op_stk_C(pointer) = S3
                    ElseIf (inisolflag = 2) Then
                        S3 = AspTheta(ipKei)
                        pointer = pointer + 1
                        op_stk_C(pointer) = S3
                    End If
                End If
            End If
        Next i
        ' Result is the top of the value stack; with balanced postfix this is slot 1.
        Return op_stk_C(pointer)
L0:
        ' Reached only through the error handler, since the normal path returns above.
        If (Err.Number <> 0) Then
            Rpol_Error = Rpol_Error + 1
        Else
        End If


    End Function

    ''' <summary>
    ''' Evaluates a formula already written in postfix with literal numbers only. Numbers are
    ''' pushed, a function from prime pops one value, and an operator pops two. A comma after a
    ''' number is skipped as a separator, and a letter ends the routine. Returns the value left on
    ''' the stack, or 0 after a letter, or after a zero divisor or a bad character with Rpol_Error
    ''' raised.
    ''' </summary>
    Public Function rpn_val(ByRef s As String) As Double

        Dim slen As Short
        Dim aw As Object
        Dim token_str As String
        Dim S1, S2, S3 As Double

        S1 = 0 : S2 = 0 : S3 = 0
        ' Scanning starts at the first character, but stk_pointer is used as it stands on entry,
        ' so the values pushed here sit above whatever op_stk_C already holds.
        s_pointer = 1
        EatSpace(s)
        slen = Len(s)
        Do While s_pointer <= slen
            ' Three-letter function names are tried first; func moves s_pointer past a match.
            aw = func(s)
            If aw > 0 Then
                ' Recovers the matched name from its slot in prime: index 5 gives a start of 17
                ' and three characters, EXP.
                token_str = Mid(prime, 4 * (aw - 1) + 1, 3)

                ' The function replaces the top value: it is popped here and its result pushed
                ' after the branches.
                pop_C(S1)
                Select Case token_str
                    Case "SIN"
                        S3 = System.Math.Sin(S1)

                    Case "COS"
                        S3 = System.Math.Cos(S1)

                    Case "TAN"
                        S3 = System.Math.Tan(S1)

                    Case "ATN"
                        S3 = System.Math.Atan(S1)

                    Case "EXP"
                        S3 = System.Math.Exp(S1)

                    Case "LOG"
                        S3 = System.Math.Log(S1)

                    Case "SQR"
                        S3 = System.Math.Sqrt(S1)

                    Case "ABS"
                        S3 = System.Math.Abs(S1)
                End Select

            Else
                ' A letter ends evaluation at once, returning 0 and leaving whatever was pushed on
                ' op_stk_C.
                aw = var(s)
                If aw > 0 Then
                    token_str = Chr(aw + 64)
                    Exit Function
                Else
                    ' Only unsigned numbers are read, so -1 means no number here and a '-' falls
                    ' through to the operator branch.
                    aw = S_GetNumber(s)
                    If aw >= 0 Then
                        S3 = aw
                        token_str = token(s)
                        ' The comma lets two numbers stand next to each other: '3,4,+' pushes 3
                        ' and 4 and then adds them to 7.
                        If token_str = "," Then s_pointer = s_pointer + 1
                    Else
                        token_str = token(s)
                        s_pointer = s_pointer + 1
                        ' The top is the right operand: for '8,2,/' S2 is 2, S1 is 8 and the
                        ' result is 4.
                        pop_C(S2)
                        pop_C(S1)

                        If token_str = "+" Then
                            S3 = S1 + S2
                        ElseIf token_str = "-" Then
                            S3 = S1 - S2
                        ElseIf token_str = "*" Then
                            S3 = S1 * S2
                        ElseIf token_str = "/" Then
                            If S2 = 0 Then
                                MsgBox("０では割れません。", MsgBoxStyle.OkOnly, AppName)
                                Rpol_Error = Rpol_Error + 1
                                Exit Function
                            Else
                                S3 = S1 / S2
                            End If
                        ElseIf token_str = "^" Then
                            S3 = S1 ^ S2
                        Else
                            MsgBox(s_pointer & "文字目は不要・不正な文字です。" & token_str _
                            , MsgBoxStyle.OkOnly, AppName)
                            Rpol_Error = Rpol_Error + 1
                            Exit Function
                        End If

                    End If
                End If
            End If
            ' Every branch that does not exit ends here, so each function, number or operator
            ' token pushes exactly one value.
            push_C(S3)
            EatSpace(s)
        Loop
        ' Pops the last pushed value; for empty or all-blank input the loop never runs and this
        ' reads whatever sits at stk_pointer.
        pop_C(S3)
        Return S3
    End Function

    ''' <summary>
    ''' Reads an unsigned decimal number at s_pointer, digits then an optional point and more
    ''' digits, returning its Val or -1 when nothing was consumed. Because token skips spaces,
    ''' blanks between digits are consumed too and Val ignores them, so '1 2' reads as 12; a lone
    ''' '.' is consumed and returns 0. On success ISCX becomes 0, marking the next emitted token as
    ''' a number.
    ''' </summary>
    Public Function S_GetNumber(ByRef s As String) As Object
        Dim sneo As Object
        Dim token_str As String

        sneo = s_pointer
        token_str = token(s)
        Do While token_str >= "0" And token_str <= "9"
            s_pointer = s_pointer + 1
            token_str = token(s)
        Loop

        token_str = token(s)
        If token_str = "." Then s_pointer = s_pointer + 1
        token_str = token(s)
        Do While token_str >= "0" And token_str <= "9"
            s_pointer = s_pointer + 1
            token_str = token(s)
        Loop

        If s_pointer > sneo Then
            S_GetNumber = VB.Val(Mid(s, sneo, s_pointer - sneo))
            ISCX = 0
        Else
            S_GetNumber = -1
        End If
    End Function

    ''' <summary>
    ''' Compares the three characters at s_pointer, upper-cased, with each name in prime and returns
    ''' the 1-based index of a match, moving past it; otherwise returns -1 without moving. Spaces
    ''' are not skipped here and only the first three characters count, so any text starting with a
    ''' function name, such as 'SINE(', is taken as that function.
    ''' </summary>
    Public Function func(ByRef s As String) As Object
        Dim i As Short
        Dim temp_str As String
        Dim prime_str As String

        func = -1
        temp_str = UCase(Mid(s, s_pointer, 3))
        For i = 0 To (Len(prime) + 1) \ 4 - 1
            prime_str = Mid(prime, 4 * i + 1, 3)
            If temp_str = prime_str Then
                s_pointer = s_pointer + 3
                func = i + 1
                Exit For
            End If
        Next i
    End Function
    ''' <summary>
    ''' Same match for the four-letter names in prime4, moving four characters on a hit.
    ''' </summary>
    Public Function func4(ByRef s As String) As Object
        Dim i As Short
        Dim temp_str As String
        Dim prime_str As String

        func4 = -1
        temp_str = UCase(Mid(s, s_pointer, 4))
        For i = 0 To (Len(prime4) + 1) \ 5 - 1
            prime_str = Mid(prime4, 5 * i + 1, 4)
            If temp_str = prime_str Then
                s_pointer = s_pointer + 4
                func4 = i + 1
                Exit For
            End If
        Next i
    End Function
    ''' <summary>
    ''' Reads one letter after skipping spaces and returns its alphabet position, 'x' or 'X' giving
    ''' 24; anything else, including the end of text where token gives an empty string, returns -1
    ''' and leaves s_pointer alone.
    ''' </summary>
    Public Function var(ByRef s As String) As Object
        Dim temp_str As String

        var = -1
        temp_str = UCase(token(s))
        If "A" <= temp_str And temp_str <= "Z" Then
            s_pointer = s_pointer + 1
            var = Asc(temp_str) - 64
        End If
    End Function

    ''' <summary>
    ''' Skips spaces and returns the next character without consuming it, or an empty string past
    ''' the end; callers advance s_pointer themselves once they accept it.
    ''' </summary>
    Public Function token(ByRef s As String) As String

        EatSpace(s)
        token = ""
        If s_pointer <= Len(s) Then token = Mid(s, s_pointer, 1)
    End Function

    ''' <summary>
    ''' Advances over blanks only; Mid returns an empty string once s_pointer passes the end, so the
    ''' loop stops there.
    ''' </summary>
    Public Sub EatSpace(ByRef s As String)
        Do While Mid(s, s_pointer, 1) = " " And s_pointer <= Len(s)
            s_pointer = s_pointer + 1
        Loop
    End Sub

    ''' <summary>
    ''' Shares stk_pointer with push_G, so parse-time names and evaluation values occupy the same
    ''' index range of their two arrays.
    ''' </summary>
    Public Sub push_C(ByRef V As Object)
        stk_pointer = stk_pointer + 1
        op_stk_C(stk_pointer) = V

    End Sub

    Public Sub pop_C(ByRef V As Object)
        V = op_stk_C(stk_pointer)
        stk_pointer = stk_pointer - 1
    End Sub

    ''' <summary>
    ''' Parses a sum: an optional sign, a term, then any '+' or '-' terms, each operator emitted
    ''' after its right operand so chains are left-associative; 'a-b-c' becomes a b - c -. A leading
    ''' minus emits 0 first and a '-' after the first term, so '-a+b' becomes 0 a - b + and '-x^2'
    ''' becomes 0 x 2 ^ -, negating only that first term.
    ''' </summary>
    Public Sub expr2rpn(ByRef s As String)

        Dim prev_op_G As String
        Dim token_str As String
        prev_op_G = ""

        token_str = token(s)

        If token_str = "-" Then
            s_pointer = s_pointer + 1
            ISCX = 0
            CodeGen("0")
            term(s)
            ISCX = 1
            CodeGen("-")
        Else
            If token_str = "+" Then s_pointer = s_pointer + 1
            term(s)
        End If

        token_str = token(s)
        Do While token_str = "+" Or token_str = "-"
            s_pointer = s_pointer + 1
            ' The operator waits on op_stk_G while term runs; nested parsing pushes and pops in
            ' matching pairs, so pop_G gets this same operator back.
            push_G(token_str)
            term(s)
            pop_G(prev_op_G)
            ISCX = 1
            CodeGen(prev_op_G)
            token_str = token(s)
        Loop
    End Sub

    ''' <summary>
    ''' Parses factors joined by '*' or '/', emitted left to right as in expr2rpn; a '**' pair is
    ''' consumed as a power inside factor before this loop sees it.
    ''' </summary>
    Public Sub term(ByRef s As String)

        Dim prev_op_G As String
        Dim token_str As String
        prev_op_G = ""

        factor(s)

        token_str = token(s)

        Do While token_str = "*" Or token_str = "/"
            s_pointer = s_pointer + 1
            push_G(token_str)
            factor(s)
            pop_G(prev_op_G)
            ISCX = 1
            CodeGen(prev_op_G)
            token_str = token(s)
        Loop
    End Sub

    ''' <summary>
    ''' Parses a base, either a bracketed expression or a primitive, then a chain of powers. Powers
    ''' are emitted as read, so 'a^b^c' becomes a b ^ c ^, that is (a^b)^c. An exponent must itself
    ''' be a primitive or a bracketed expression, so '2^-1' is rejected while '2^(-1)' works.
    ''' </summary>
    Public Sub factor(ByRef s As String)

        Dim prev_op_G As String
        Dim token_str As String
        Dim after_str As String
        prev_op_G = ""

        token_str = token(s)
        If token_str = LParen Then
            s_pointer = s_pointer + 1
            expr2rpn(s)
            CheckParen(s, "因子")
        Else
            primitive(s)
        End If

        token_str = token(s)

        after_str = ""
        ' Looks one character past the current token for a second '*'; the peek does not skip
        ' spaces, so only adjacent stars pair into a power.
        If s_pointer <= Len(s) Then _
           after_str = Mid(s, s_pointer + 1, 1)
        If token_str = "*" And after_str = "*" Then
            token_str = "^"
            ' Steps onto the second star; the loop then steps past it as it would past a single
            ' '^'.
            s_pointer = s_pointer + 1
        End If

        Do While token_str = "^" Or token_str = "**"
            s_pointer = s_pointer + 1
            ' The pushed text is '^' for both spellings, so the post-pass gives every power code
            ' 105.
            push_G(token_str)
            token_str = token(s)
            If token_str = LParen Then
                s_pointer = s_pointer + 1
                expr2rpn(s)
                CheckParen(s, "べき乗")
            Else
                primitive(s)
            End If
            pop_G(prev_op_G)
            ISCX = 1
            CodeGen(prev_op_G)
            token_str = token(s)
            If token_str = "*" And Mid(s, s_pointer + 1, 1) = "*" Then
                token_str = "^"
                s_pointer = s_pointer + 1
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Parses a function call, a variable or coefficient label, or an unsigned number, and emits it
    ''' with its ISCX code. A function name waits on op_stk_G while expr2rpn parses its bracketed
    ''' argument, then is emitted after it, so 'SIN(x)' becomes x SIN. A missing opening bracket or
    ''' an unusable character raises Rpol_Error with a message and emits nothing.
    ''' </summary>
    Public Sub primitive(ByRef s As String)

        Dim nprime4, nprime, nnn As Object
        Dim token_str As String
        Dim prime_str4, prime_str, out_str As String
        Dim prev_op As String
        Dim after_str As String
        prev_op = ""

        ' Four-letter names are tried first; after a match s_pointer is past the name and func
        ' sees the bracket, which cannot match.
        nprime4 = func4(s)
        nprime = func(s)


        If nprime4 > 0 Then
            prime_str4 = Mid(prime4, 5 * (nprime4 - 1) + 1, 4)
            push_G(prime_str4)
            token_str = token(s)
            If token_str = LParen Then
                s_pointer = s_pointer + 1
            Else
                MsgBox(s_pointer & "文字目に関数の括弧がありません。", _
                MsgBoxStyle.OkOnly, AppName)
                Rpol_Error = Rpol_Error + 1
                Exit Sub
            End If
            expr2rpn(s)
            CheckParen(s, "関数")
            ' Pops the function name back into token_str so the final CodeGen emits it after its
            ' argument.
            pop_G(token_str)
            ISCX = 4

        ElseIf nprime > 0 Then
            prime_str = Mid(prime, 4 * (nprime - 1) + 1, 3)
            push_G(prime_str)
            token_str = token(s)
            If token_str = LParen Then
                s_pointer = s_pointer + 1
            Else
                MsgBox(s_pointer & "文字目に関数の括弧がありません。", _
                MsgBoxStyle.OkOnly, AppName)
                Rpol_Error = Rpol_Error + 1
                Exit Sub
            End If
            expr2rpn(s)
            CheckParen(s, "関数")
            pop_G(token_str)
            ISCX = 3

        Else
            ' A label is one or two letters plus an optional number from 0 to 99, all upper-cased:
            ' 'ab12' becomes AB12 and 'x' becomes X.
            nnn = var(s)
            If nnn > 0 Then
                token_str = Chr(nnn + 64)
                after_str = ""
                If s_pointer <= Len(s) Then _
                   after_str = Mid(s, s_pointer, 1)
                nnn = -1
                out_str = UCase(after_str)
                If "A" <= out_str And out_str <= "Z" Then
                    s_pointer = s_pointer + 1
                    nnn = Asc(out_str) - 64
                    If nnn > 0 Then token_str = token_str & Chr(nnn + 64)
                End If

                after_str = ""
                If s_pointer <= Len(s) Then _
                   after_str = Mid(s, s_pointer, 1)
                nnn = -1
                out_str = UCase(after_str)
                ' Digits right after the letters join the label; since the number is reformatted,
                ' 'A05' and 'A5' name the same coefficient.
                If "0" <= out_str And out_str <= "9" Then
                    Dim myKeisu As Object = S_GetNumber(s)
                    If (myKeisu >= 0 And myKeisu <= 99) Then
                        token_str = token_str & VB6.Format(myKeisu, "0")
                    Else
                        out_str = token_str & VB6.Format(myKeisu, "0")
                        MsgBox(out_str & "  --> 係数の付加番号は、0～99の範囲でなければなりません。" _
                          , MsgBoxStyle.OkOnly, AppName)
                        Rpol_Error = Rpol_Error + 1
                        Exit Sub
                    End If
                End If

                ' A bracket straight after a label is refused, so 'A(x)' needs an operator between
                ' the label and the bracket.
                out_str = UCase(Mid(s, s_pointer, 1))
                If out_str = LParen Then
                    MsgBox(token_str & "の後(" & s_pointer & _
                      "文字目)に演算子が必要です。" _
                      , MsgBoxStyle.OkOnly, AppName)
                    Rpol_Error = Rpol_Error + 1
                    Exit Sub
                End If

                ' Code 9 marks a label; CodeGen narrows it to 8 or 82 when it equals AspFuncVar or
                ' AspFuncVar2.
                ISCX = 9
            Else
                Dim myprime As Object = S_GetNumber(s)
                If myprime >= 0 Then
                    ' Str puts a leading space before a non-negative number and the comma marks
                    ' its end in stdout, the same comma form rpn_val reads; CodeGen drops the
                    ' comma, so 2.5 is stored as ' 2.5'.
                    token_str = Str(myprime) & ","
                    ISCX = 0
                Else
                    MsgBox(s_pointer & _
                            "文字目に関数、変数、定数がありません。" _
                            , MsgBoxStyle.OkOnly, AppName)
                    Rpol_Error = Rpol_Error + 1
                    Exit Sub
                End If
            End If
        End If

        CodeGen(token_str)
    End Sub

    ''' <summary>
    ''' Emits one postfix token: appends it to stdout, stores the part before any comma in the next
    ''' Out_Stack slot, records ISCX as its ISCode and resets ISCX to -1. A label equal to
    ''' AspFuncVar gets code 8 and one equal to AspFuncVar2 gets 82; labels arrive upper-case, which
    ''' is why both names are upper-cased before parsing. A 201st token would fall outside Out_Stack
    ''' and ISCode.
    ''' </summary>
    Public Sub CodeGen(ByRef D As String)
        Dim Dx As Object
        Dim i As Object
        i = 0
        stdout = stdout & D & " "
        Dx = D
        i = InStr(1, D, ",", CompareMethod.Text)
        If i > 0 Then Dx = Mid(D, 1, i - 1)
        Istack_Count = Istack_Count + 1
        Out_Stack(Istack_Count) = Dx

        If (ISCX = 9 And Dx = AspFuncVar) Then
            ISCX = 8
        ElseIf (ISCX = 9 And Dx = AspFuncVar2) Then
            ISCX = 82
        End If

        ISCode(Istack_Count) = ISCX
        ISCX = -1
    End Sub

    ''' <summary>
    ''' Consumes a ')' or reports which construct lacks one, naming it by Msg; parsing carries on
    ''' either way, so several errors can add up before the caller checks Rpol_Error.
    ''' </summary>
    Public Sub CheckParen(ByRef s As String, ByRef Msg As String)

        Dim token_str As String

        token_str = token(s)
        If token_str = RParen Then
            s_pointer = s_pointer + 1
        Else
            MsgBox(s_pointer & "文字目に" & Msg & "の閉じ括弧がありません。" _
            , MsgBoxStyle.OkOnly, AppName)
            Rpol_Error = Rpol_Error + 1
        End If
    End Sub

    Public Sub push_G(ByRef op As String)
        stk_pointer = stk_pointer + 1
        op_stk_G(stk_pointer) = op
    End Sub

    Public Sub pop_G(ByRef op As String)
        op = op_stk_G(stk_pointer)
        stk_pointer = stk_pointer - 1
    End Sub

    ''' <summary>
    ''' Parses TempAspStdIn into postfix and classifies it without touching the form: it resets the
    ''' parse state, runs expr2rpn and, if no error was counted, refines the codes and numbers the
    ''' coefficient labels. Returns the count of distinct coefficients, or 0 after a parse error; a
    ''' valid formula without coefficients also returns 0, so Rpol_Error tells the two apart.
    ''' </summary>
    Public Function CheckRevPolFunc(ByRef TempAspStdIn As String) As Object
        Dim i, j As Short


        Rpol_Error = 0 : s_pointer = 1 : stk_pointer = 0 : Istack_Count = 0

        ' Every slot is marked -1 first so slots beyond the new token count do not keep codes from
        ' a longer earlier formula.
        For i = 1 To 200
            ISCode(i) = -1
        Next i

        stdout = "" : ISCX = -1
        ' Labels leave the parser upper-case, so the two variable names are upper-cased to make
        ' CodeGen's comparison case-insensitive.
        AspFuncVar = UCase(AspFuncVar)
        AspFuncVar2 = UCase(AspFuncVar2)

        expr2rpn(TempAspStdIn)

        If Rpol_Error > 0 Then
            MsgBox("関数定義の記述に不適切な文字があります", MsgBoxStyle.OkOnly, AppName)
            CheckRevPolFunc = 0
        Else
            NPARM = 0
            NbrKei = 0
            NbrStack = Istack_Count
            Dim ii, iiS As Short
            ' Turns each parse code into the code rpn_calc dispatches on: binary operators 101 to
            ' 105, three-letter functions 301 to 308, four-letter ones 401, 402 and 405; numbers
            ' and codes 2, 8 and 82 stay as they are.
            For i = 1 To NbrStack
                If ISCode(i) = 0 Then
                ElseIf ISCode(i) = 1 Then

                    If Out_Stack(i) = "+" Then
                        ISCode(i) = 101
                    ElseIf Out_Stack(i) = "-" Then
                        ISCode(i) = 102
                    ElseIf Out_Stack(i) = "*" Then
                        ISCode(i) = 103
                    ElseIf Out_Stack(i) = "/" Then
                        ISCode(i) = 104
                    ElseIf Out_Stack(i) = "^" Then
                        ISCode(i) = 105
                    End If
                ElseIf ISCode(i) = 2 Then
                ElseIf ISCode(i) = 3 Then

                    If Out_Stack(i) = "SIN" Then
                        ISCode(i) = 301
                    ElseIf Out_Stack(i) = "COS" Then
                        ISCode(i) = 302
                    ElseIf Out_Stack(i) = "TAN" Then
                        ISCode(i) = 303
                    ElseIf Out_Stack(i) = "ATN" Then
                        ISCode(i) = 304
                    ElseIf Out_Stack(i) = "EXP" Then
                        ISCode(i) = 305
                    ElseIf Out_Stack(i) = "LOG" Then
                        ISCode(i) = 306
                    ElseIf Out_Stack(i) = "SQR" Then
                        ISCode(i) = 307
                    ElseIf Out_Stack(i) = "ABS" Then
                        ISCode(i) = 308
                    End If
                ElseIf ISCode(i) = 4 Then

                    If Out_Stack(i) = "SQRT" Then
                        ISCode(i) = 401
                    ElseIf Out_Stack(i) = "ATAN" Then
                        ISCode(i) = 402
                    ElseIf Out_Stack(i) = "FABS" Then
                        ISCode(i) = 405
                    End If
                ElseIf ISCode(i) = 8 Then
                ElseIf ISCode(i) = 82 Then
                ElseIf ISCode(i) = 9 Then
                    ' Coefficient labels are numbered in order of first appearance and repeats
                    ' reuse the number: in 'A*X+B*X+A' with X as the variable, A gets 901 both
                    ' times and B gets 902, with AspKeiLabel holding A then B.
                    iiS = 0
                    If NbrKei > 0 Then
                        For ii = 1 To NbrKei
                            If Out_Stack(i) = AspKeiLabel(ii) Then
                                iiS = 1
                                ISCode(i) = 900 + ii
                                Exit For
                            End If
                        Next ii
                    End If
                    If iiS = 0 Then
                        NbrKei = NbrKei + 1
                        AspKeiLabel(NbrKei) = Out_Stack(i)
                        ISCode(i) = 900 + NbrKei
                    End If
                End If
            Next i

            CheckRevPolFunc = NbrKei

        End If
    End Function
    ''' <summary>
    ''' Runs the same parse and classification on AspStdIn, then publishes the result: NPARM becomes
    ''' the coefficient count, the coded stack may be written to the file AspStack, and when the
    ''' AspFit form is visible one row of controls per coefficient is laid out with its values
    ''' cleared. A parse error only shows a message and leaves NbrStack, NPARM and the form as they
    ''' were.
    ''' </summary>
    Public Sub GenerateRevPoland()
        Dim i, j, iSCodeShort As Short
        Dim formt_Buffer, ss, ss2 As Object

        Rpol_Error = 0 : s_pointer = 1 : stk_pointer = 0 : Istack_Count = 0

        For i = 1 To 200
            ISCode(i) = -1
        Next i

        stdout = "" : ISCX = -1
        AspFuncVar = UCase(AspFuncVar)
        AspFuncVar2 = UCase(AspFuncVar2)

        expr2rpn(AspStdIn)

        If Rpol_Error > 0 Then
            MsgBox("関数定義の記述に不適切な文字があります", MsgBoxStyle.OkOnly, AppName)
        Else
            NPARM = 0

            NbrKei = 0
            NbrStack = Istack_Count
            Dim ii, iiS As Short
            For i = 1 To NbrStack
                If ISCode(i) = 0 Then
                ElseIf ISCode(i) = 1 Then

                    If Out_Stack(i) = "+" Then
                        ISCode(i) = 101
                    ElseIf Out_Stack(i) = "-" Then
                        ISCode(i) = 102
                    ElseIf Out_Stack(i) = "*" Then
                        ISCode(i) = 103
                    ElseIf Out_Stack(i) = "/" Then
                        ISCode(i) = 104
                    ElseIf Out_Stack(i) = "^" Then
                        ISCode(i) = 105
                    End If
                ElseIf ISCode(i) = 2 Then
                ElseIf ISCode(i) = 3 Then

                    If Out_Stack(i) = "SIN" Then
                        ISCode(i) = 301
                    ElseIf Out_Stack(i) = "COS" Then
                        ISCode(i) = 302
                    ElseIf Out_Stack(i) = "TAN" Then
                        ISCode(i) = 303
                    ElseIf Out_Stack(i) = "ATN" Then
                        ISCode(i) = 304
                    ElseIf Out_Stack(i) = "EXP" Then
                        ISCode(i) = 305
                    ElseIf Out_Stack(i) = "LOG" Then
                        ISCode(i) = 306
                    ElseIf Out_Stack(i) = "SQR" Then
                        ISCode(i) = 307
                    ElseIf Out_Stack(i) = "ABS" Then
                        ISCode(i) = 308
                    End If
                ElseIf ISCode(i) = 4 Then

                    If Out_Stack(i) = "SQRT" Then
                        ISCode(i) = 401
                    ElseIf Out_Stack(i) = "ATAN" Then
                        ISCode(i) = 402
                    ElseIf Out_Stack(i) = "FABS" Then
                        ISCode(i) = 405
                    End If
                ElseIf ISCode(i) = 8 Then
                ElseIf ISCode(i) = 82 Then
                ElseIf ISCode(i) = 9 Then
                    iiS = 0
                    If NbrKei > 0 Then
                        For ii = 1 To NbrKei
                            If Out_Stack(i) = AspKeiLabel(ii) Then
                                iiS = 1
                                ISCode(i) = 900 + ii
                                Exit For
                            End If
                        Next ii
                    End If
                    If iiS = 0 Then
                        NbrKei = NbrKei + 1
                        AspKeiLabel(NbrKei) = Out_Stack(i)
                        ISCode(i) = 900 + NbrKei
                    End If
                End If

            Next i


            ' Unless AspFitSel is 1, the stack is saved as the entry count followed by two lines
            ' per entry, its code and its token; numbers are written in scientific notation and
            ' other tokens left-aligned.
            If AspFitSel <> 1 Then
                FileOpen(9, "AspStack", OpenMode.Output)
                PrintLine(9, NbrStack)
                For i = 1 To NbrStack
                    ' Both Format calls return text that is converted back into the Short
                    ' iSCodeShort, so PrintLine receives the numeric code.
                    iSCodeShort = VB6.Format(ISCode(i), "####0")
                    iSCodeShort = VB6.Format(iSCodeShort, "@@@@@")
                    PrintLine(9, iSCodeShort)
                    If ISCode(i) = 0 Then
                        ss = VB6.Format(Out_Stack(i), "Scientific")
                    Else
                        ss = VB6.Format(Out_Stack(i), "!@@@@@")
                    End If
                    PrintLine(9, ss)
                Next i
                FileClose(9)
            End If

            NPARM = NbrKei

            ' With the form hidden the routine stops after NPARM is set, before the coefficients
            ' are zeroed and before AspType becomes 999.
            If AspFit.Visible = False Then Exit Sub

            ' Row 1 controls exist already and are only placed; rows from 2 are loaded below in
            ' 25-unit steps.
            AspFit.Left = 10 : AspFit.Top = 10 : AspFit.Width = 500 : AspFit.Height = 720
            AspFit.KeiLabel(1).Top = 40 : AspFit.KeiLabel(1).Left = 40 : AspFit.KeiLabel(1).Visible = True
            AspFit.IniKei(1).Top = 40 : AspFit.IniKei(1).Left = 70 : AspFit.IniKei(1).Visible = True
            AspFit.IniKei(1).SelectionStart = 99
            AspFit.Check(1).Top = 40 : AspFit.Check(1).Left = 204
            AspFit.Check(1).Visible = True : AspFit.Check(1).TabIndex = 0
            AspFit.SolKei(1).Top = 40 : AspFit.SolKei(1).Left = 225
            AspFit.SolKei(1).Visible = True : AspFit.SolKei(1).Enabled = False
            AspFit.SolKei(1).TabIndex = 0

            ' With no coefficients the first row is hidden, so the Focus call at the end is
            ' skipped.
            If NPARM = 0 Then
                AspFit.KeiLabel(1).Visible = False
                AspFit.IniKei(1).Visible = False
                AspFit.Check(1).Visible = False
                AspFit.SolKei(1).Visible = False
            End If

            If NPARM >= 1 Then
                AspFit.KeiLabel(1).Text = AspKeiLabel(1)
                AspFit.IniKei(1).Text = ""
                AspFit.IniKei(1).SelectionStart = 99
                AspThetaIni(1) = 0
                AspFit.Check(1).CheckState = System.Windows.Forms.CheckState.Checked
                AspFit.SolKei(1).Text = ""
                AspTheta(1) = 0
            End If
            If NPARM > 1 Then
                ' Each further row is loaded into the control arrays and placed 25 below the
                ' previous one, so row 2 sits at 65 and row 3 at 90; as for row 1, its texts are
                ' cleared, its box is checked and both coefficient values are zeroed.
                For i = 2 To NPARM
                    AspFit.KeiLabel.Load(i)
                    AspFit.KeiLabel(i).Visible = True
                    AspFit.KeiLabel(i).Top = 40 + (i - 1) * 25
                    AspFit.KeiLabel(i).Left = 35
                    AspFit.IniKei.Load(i)
                    AspFit.IniKei(i).Visible = True
                    AspFit.IniKei(i).Top = 40 + (i - 1) * 25
                    AspFit.IniKei(i).Left = 70
                    AspFit.IniKei(i).SelectionStart = 99
                    AspFit.Check.Load(i)
                    AspFit.Check(i).Visible = True
                    AspFit.Check(i).Top = 40 + (i - 1) * 25
                    AspFit.Check(i).Left = 204 : AspFit.Check(i).TabIndex = 0
                    AspFit.SolKei.Load(i)
                    AspFit.SolKei(i).Visible = True
                    AspFit.SolKei(i).Top = 40 + (i - 1) * 25
                    AspFit.SolKei(i).Left = 225
                    AspFit.SolKei(i).Enabled = False : AspFit.SolKei(i).TabIndex = 0
                    AspFit.KeiLabel(i).Text = AspKeiLabel(i)
                    AspFit.IniKei(i).Text = ""
                    AspFit.IniKei(i).SelectionStart = 99
                    AspThetaIni(i) = 0
                    AspFit.Check(i).CheckState = System.Windows.Forms.CheckState.Checked
                    AspFit.SolKei(i).Text = ""
                    AspTheta(i) = 0
                Next i
            End If
            If AspFit.IniKei(1).Visible Then AspFit.IniKei(1).Focus()
            AspType = 999
        End If
    End Sub

End Module
