' Supplies a downhill simplex minimizer for the optimizer form, along with helpers for it: a mean
' squared distance between two points, setup of a starting simplex, a row sort that keeps the
' simplex ordered, a status-label writer and one extra operand appended to the operand arrays.
' PreDLS scales the variables into Box/XscaleNM units and builds a simplex matrix. xxxxxxNMsimplex
' evaluates getFunct at each vertex and calls Orden after every step, so row 1 is always the best
' vertex and row N+1 the worst. The loop yields through DoEvents so that the shared Esc_ON flag
' can stop it.
Option Strict Off
Option Explicit On
Partial Friend Class LevenMarqOptim
	Inherits System.Windows.Forms.Form

    Public WithEvents EscIterMaxBox As System.Windows.Forms.TextBox
    Public WithEvents EscIterMaxLabel As System.Windows.Forms.Label
    Public WithEvents EscHscaleBox As System.Windows.Forms.TextBox
    Public WithEvents EscHscaleLabel As System.Windows.Forms.Label
    Public WithEvents MuValBox As System.Windows.Forms.TextBox
    Public WithEvents MuvalLabel As System.Windows.Forms.Label

    '-----------------------------
    'Escaping
    '------------------------------
    Function EscapeDist(ByRef X() As Double, ByRef X0() As Double)
        Dim dist As Double
        Dim i As Short

        ' Averages the squared coordinate differences over indices 1..Nvariab, ignoring index 0;
        ' for X=(1,3), X0=(0,1) and Nvariab=2 this gives (1+4)/2=2.5.
        dist = 0#
        For i = 1 To Nvariab
            dist = dist + (X(i) - X0(i)) ^ 2
        Next i
        EscapeDist = dist / Nvariab
    End Function

    Public Sub xxxxxxNMsimplex(ByRef X(,) As Double, ByRef xsol() As Double, ByRef ysol As Double, _
        ByRef tol As Double, ByRef Itmax As Integer, ByRef its As Integer, Optional ByRef Constrain As Boolean = True)

        ' N is the number of variables (second dimension); rows 1..N+1 of X are the simplex
        ' vertices, and index 0 is unused throughout.
        Dim N As Short = UBound(X, 2)
        Dim ysuma() As Double
        Dim Xc(N) As Double, Xr(N) As Double, Xexp(N) As Double, Xeps(N) As Double, Xsum(N) As Double
        ReDim xsol(N)
        Dim ysum, yexp, yr, yeps, Error_Renamed As Double
        Dim xval(N) As Double
        ReDim ysuma(N + 1)

        On Error GoTo Err_

        Dim i, j, L, R As Short

        ' Each vertex is clamped into the copy xval when Constrain is set, so the function is
        ' scored at the clamped point while the row of X keeps its unclamped values.
        For j = 1 To N + 1
            For i = 1 To N
                xval(i) = X(j, i)
            Next i
            If Constrain Then Call Constrain_Point(xval)
            ysuma(j) = getFunct(xval, 0)
        Next j
        ' Sorting first puts the lowest value in ysuma(1) and the worst in ysuma(N+1), which the
        ' step logic below depends on.
        Orden(X, ysuma)

        If Language = "ENG" Then
            Call MessageLabel(0, "Exec  ...")
        Else
            Call MessageLabel(0, "実行中...")
        End If
        ' Swapping the buttons exposes the escape button; Esc_ON is cleared so that an earlier
        ' press does not stop this run.
        Me.Controls.Item("NMexeButton").Visible = False
        Me.Controls.Item("EscButton").Visible = True
        Esc_ON = 0      ' Esc KeyDown : Esc_ON = 1

        its = 0
        ' Starting the error at 1 makes the loop run unless tol exceeds 1 or Itmax is zero or
        ' less.
        Error_Renamed = 1#

        Do While Not ((Error_Renamed < tol) Or (its >= Itmax))
            ' Centroid of rows 1..N, i.e. of every vertex except the worst one.
            For j = 1 To N               'Calculo of Xc
                Xc(j) = 0#
                For i = 1 To N
                    Xc(j) = Xc(j) + X(i, j)
                Next i
                Xc(j) = Xc(j) / N
            Next j
            For j = 1 To N               'Calculo of Xr and yr
                ' Reflection of the worst vertex through the centroid: Xc=1, worst=3 gives -1.
                Xr(j) = 2 * Xc(j) - X(N + 1, j)
            Next j
            If Constrain Then Call Constrain_Point(Xr)
            yr = getFunct(Xr, 0)
            ' A reflection better than the second-worst is accepted; if it also beats the best, an
            ' expansion twice as far (Xc=1, worst=3 gives -3) is tried and kept only if it
            ' improves on yr.
            If yr < ysuma(N) Then           'Implementation of the simplex
                If ysuma(1) <= yr Then
                    For j = 1 To N
                        X(N + 1, j) = Xr(j)
                    Next j
                    ysuma(N + 1) = yr
                Else
                    For j = 1 To N                   'Calculo of Xexp and yexp
                        Xexp(j) = 3 * Xc(j) - 2 * X(N + 1, j)
                    Next j
                    If Constrain Then Call Constrain_Point(Xexp)
                    yexp = getFunct(Xexp, 0)
                    If yexp < yr Then
                        For j = 1 To N
                            X(N + 1, j) = Xexp(j)
                        Next j
                        ysuma(N + 1) = yexp
                    Else
                        For j = 1 To N
                            X(N + 1, j) = Xr(j)
                        Next j
                        ysuma(N + 1) = yr
                    End If
                End If
            Else
                ' A reflection between the second-worst and the worst triggers an outside
                ' contraction halfway back (Xc=1, worst=3 gives 0); if that is no better than yr,
                ' the simplex shrinks.
                If yr < ysuma(N + 1) Then      'Calculo of Xeps and yeps
                    For j = 1 To N
                        Xeps(j) = 1.5 * Xc(j) - 0.5 * X(N + 1, j)
                    Next j
                    If Constrain Then Call Constrain_Point(Xeps)
                    yeps = getFunct(Xeps, 0)
                    If yeps <= yr Then
                        For j = 1 To N
                            X(N + 1, j) = Xeps(j)
                        Next j
                        ysuma(N + 1) = yeps
                    Else
                        ' Shrink: every vertex except the best moves halfway toward row 1 and is
                        ' re-evaluated.
                        For L = 2 To N + 1
                            For R = 1 To N
                                X(L, R) = 0.5 * (X(1, R) + X(L, R))
                                xval(R) = X(L, R)
                            Next R
                            If Constrain Then Call Constrain_Point(xval)
                            ysuma(L) = getFunct(xval, 0)
                        Next L
                    End If
                Else
                    ' A reflection no better than the worst triggers an inside contraction midway
                    ' between the centroid and the worst (Xc=1, worst=3 gives 2).
                    For j = 1 To N                   'Calculo of Xsum and ysum
                        Xsum(j) = 0.5 * (Xc(j) + X(N + 1, j))
                    Next j
                    If Constrain Then Call Constrain_Point(Xsum)
                    ysum = getFunct(Xsum, 0)
                    If ysum < ysuma(N + 1) Then
                        For j = 1 To N
                            X(N + 1, j) = Xsum(j)
                        Next j
                        ysuma(N + 1) = ysum
                    Else
                        For L = 2 To N + 1
                            For R = 1 To N
                                X(L, R) = 0.5 * (X(1, R) + X(L, R))
                                xval(R) = X(L, R)
                            Next R
                            If Constrain Then Call Constrain_Point(xval)
                            ysuma(L) = getFunct(xval, 0)
                        Next L
                    End If
                End If
            End If
            Orden(X, ysuma)

            ' Relative spread between the best and worst values; the 1e-10 keeps the denominator
            ' nonzero. Best 1 and worst 1.1 give 2*0.1/2.1≈0.095.
            Error_Renamed = 2 * Math.Abs(ysuma(1) - ysuma(N + 1)) / (Math.Abs(ysuma(1)) + Math.Abs(ysuma(N + 1)) + 1.0E-10)
            its = its + 1
            ' DoEvents lets a click on the escape button set Esc_ON during the loop; the flag is
            ' reset and the loop exits with the current best vertex.
            System.Windows.Forms.Application.DoEvents()
            If Esc_ON = 1 Then Esc_ON = 0 : Exit Do
        Loop
        Me.Controls.Item("NMexeButton").Visible = True
        Me.Controls.Item("EscButton").Visible = False
        ' Row 1 holds the best vertex after the last Orden, so it becomes the solution.
        For j = 1 To N
            xsol(j) = X(1, j)
        Next j
        ysol = ysuma(1)
        Exit Sub

Err_:
        ' Any runtime error is re-raised with a fixed custom number, keeping the original
        ' description.
        Err.Raise(vbObjectError + 513, , Err.Description)
    End Sub

    '============================================================
    'Predict_DLS
    Sub PreDLS()
        Dim W(,) As Double
        Dim X0(-1) As Double
        Dim EpsDerX As Double
        Dim Ndv As Short, j As Short, i As Short
        Dim constr As Boolean
        Dim graph As Graphics = OptimHyouji.CreateGraphics
        Dim font As New System.Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim brush As New SolidBrush(Color.Black)
        Dim size As New SizeF()
        Dim sw As New System.Diagnostics.Stopwatch

        sw.Reset()
        sw.Start()

        EpsDerX = 0.000000000001
        Ndv = OptimizeCom.Nvariab
        ' Records the function value before any variables are rescaled.
        OpeStartFmt = getFunct0()

        ReDim Box(Ndv, 2)
        On Error GoTo Err_
        ' With a range box, the bounds are read into Box and the variables are divided by XscaleNM
        ' into scaled units; without one, scaling is derived from the variables and no clamping is
        ' used.
        If RangeBox <> "" Then
            Call getConstrainBox(Box)
            Call XScaling(Box)
            For i = 1 To Ndv
                OptimizeCom.VariabX(i) = OptimizeCom.VariabX(i) / XscaleNM(i)
            Next i
            constr = True
        Else
            Call XScaling(OptimizeCom.VariabX)
            constr = False
        End If
        On Error Resume Next

        ' Rows 1..Ndv+1 are vertices. Unconstrained, each row copies the point and row j adds 0.1
        ' to variable j, so X=(1,2) gives (1.1,2),(1,2.1),(1,2).
        ReDim W(Ndv + 1, Ndv)   'Predict_DLS matrix of simplex
        If Not constr Then
            For j = 1 To Ndv + 1
                For i = 1 To Ndv
                    W(j, i) = OptimizeCom.VariabX(i)
                    If j = i Then W(j, i) = W(j, i) + 0.1
                Next i
            Next j
        Else
            Call Constrain_Point(OptimizeCom.VariabX)
            For j = 1 To Ndv + 1
                For i = 1 To Ndv
                    ' Each coordinate averages the clamped point with both bounds (point 1, bounds
                    ' 0 and 2 give 1); on the diagonal, Rnd in [0,1) adds an offset in
                    ' [-0.05,0.05).
                    W(j, i) = (OptimizeCom.VariabX(i) + Box(i, 1) + Box(i, 2)) / 3
                    If j = i Then W(j, i) = W(j, i) + 0.1 * (Rnd() - 0.5)
                Next i
            Next j
        End If

        ' The drawing objects are disposed on both the normal path and the error path.
        graph.Dispose()
        font.Dispose()
        brush.Dispose()
        Exit Sub

Err_:
        graph.Dispose()
        font.Dispose()
        brush.Dispose()
        Err.Raise(vbObjectError + 513, , Err.Description)
    End Sub

    Sub Orden(ByRef X(,) As Double, ByRef Y() As Double)
        'Order increasingly the function values
        '   & parameters.

        Dim B(UBound(X, 2)) As Double
        Dim i, j, L As Short
        Dim D As Double
        Dim done As Boolean

        ' Insertion sort: each row from 2 onward bubbles upward while its Y is strictly smaller
        ' than the row above, swapping whole rows through B. Equal values keep their order;
        ' Y=(3,1,2) becomes (1,2,3).
        For j = 2 To UBound(X, 1)
            done = False : i = j - 1
            Do While Not done
                If Y(i + 1) < Y(i) Then
                    D = Y(i)
                    For L = 1 To UBound(X, 2)
                        B(L) = X(i, L)
                    Next L
                    Y(i) = Y(i + 1)
                    For L = 1 To UBound(X, 2)
                        X(i, L) = X(i + 1, L)
                    Next L
                    Y(i + 1) = D
                    For L = 1 To UBound(X, 2)
                        X(i + 1, L) = B(L)
                    Next L
                    i = i - 1 : If i = 0 Then done = True
                Else
                    done = True
                End If
            Loop
        Next j
    End Sub

    Private Sub MessageLabel(ByRef Status As Object, ByRef Msg As Object)
        ' All four known statuses produce the same blue text; any other status leaves the label
        ' unchanged.
        Select Case Status
            Case 0
                Label_msg.ForeColor = Color.Blue
                Label_msg.Text = Msg
            Case 1
                Label_msg.ForeColor = Color.Blue
                Label_msg.Text = Msg
            Case 2
                Label_msg.ForeColor = Color.Blue
                Label_msg.Text = Msg
            Case -1
                Label_msg.ForeColor = Color.Blue
                Label_msg.Text = Msg
        End Select


    End Sub

    Sub AddEscapeOperands()

        Noperand = (Noperand + 1)
        ' ReDim Preserve grows every parallel operand array by one and keeps the existing entries,
        ' so all arrays stay indexed by the same operand number.
        ReDim Preserve OpeType(Noperand), jsOpe(Noperand), jeOpe(Noperand), jOpe(Noperand), OpeTgtMode(Noperand), OpeTarget(Noperand), OpeWeight(Noperand), OpeObj(Noperand), OpeRefY(Noperand), OpeRefX(Noperand), OpeElmt(Noperand), OpeValue(Noperand), OpeWeightedValue(Noperand)
        OpeType(Noperand) = "GE_ESCF" : OpeObj(Noperand) = 0# : OpeRefY(Noperand) = 0 : OpeRefX(Noperand) = 0#
        jsOpe(Noperand) = 1 : jeOpe(Noperand) = Msurf : OpeTarget(Noperand) = 0# : OpeTgtMode(Noperand) = "TGT" : OpeWeight(Noperand) = 1#
        Dim Value As Double
        Dim Elmt As Double
        ' The element comes from EscapeF, and the value is its squared deviation from target 0
        ' times weight 1; for example, Elmt=0.3 gives 0.09.
        Elmt = EscapeF(GeC, VariabXL)
        OpeElmt(Noperand) = Elmt
        Dim Target As Double = 0
        Dim Weight As Double = 1
        Value = ((Elmt - Target) ^ 2) * Weight
        OpeValue(Noperand) = Value

    End Sub


End Class
