' Runs a Nelder–Mead style minimization over the optimization variables, writes diagnostic dumps
' of simplex data to text files, and adds an escape operand to the operand arrays. Minimization1
' records the starting figure of merit, scales the variables in VariabX, builds an n+1 by n vertex
' matrix in p, and hands it to NMsimplex. It then restores the operands and reports the iteration
' count and elapsed time through MessageLabel, and redraws the lens and result windows. The dump
' routines share file number 9 under SavePath, and every routine here reads or writes module-level
' arrays and counters.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class NelderMeadOptim
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one vector to NMOptimTijData.txt: the marker "Before getFunct" truncates the file and
    ''' any other Astring appends. Astring is then written, followed by tp(1..n) on a single row.
    ''' For n=2 the row is a 5-wide label "1" and then two 16-wide fields.
    ''' </summary>
    Private Sub NMOptimTijData(ByRef n As Object, ByRef tp As Object, ByRef Astring As Object)


        Dim prli As String
        Dim rx As Double
        prli = LensHeadder & vbCrLf
        Dim sfile As String = SavePath & "\NMOptimTijData.txt" ' メモ帳へ書き出し

        If Astring = "Before getFunct" Then

            FileOpen(9, sfile, OpenMode.Output)
            PrintLine(9, prli)
            prli = "Simplex内でgetFunctに渡される変数データ"
            PrintLine(9, prli)
        Else

            FileOpen(9, sfile, OpenMode.Append)
            PrintLine(9, prli)
            prli = "Simplex内でgetFunctから返される変数データ"
            PrintLine(9, prli)
        End If
        PrintLine(9, Astring)
        ' A zero or negative count leaves only the headings and Astring in the file.
        If n <= 0 Then FileClose(9) : Exit Sub
        For j As Short = 1 To n
            If j = 1 Then
                ' The label is printed only before the first element, so the whole vector shares
                ' one row.
                rx = j : prli = " " + VB6.Format(VB6.Format(j, "####0"), "@@@@@")
                Print(9, prli)
            End If
            rx = tp(j)
            ' Six-decimal scientific notation; the "@" mask then right-aligns it in 16 characters
            ' so the columns line up.
            prli = VB6.Format(rx, "####0.000000E+00")
            prli = " " + VB6.Format(prli, "@@@@@@@@@@@@@@@@")
            ' Only the last element ends the line, so the n values stay on one row.
            If j = n Then
                PrintLine(9, prli)
            Else
                Print(9, prli)
            End If
        Next j
        FileClose(9)
    End Sub
    ''' <summary>
    ''' Every handled Status (0, 1, 2, -1) shows Msg in blue; any other Status leaves the label
    ''' unchanged.
    ''' </summary>
    Private Sub MessageLabel(ByRef Status, ByRef Msg)

        Select Case Status
            Case 0
                Me.Label_msg.ForeColor = System.Drawing.Color.Blue
                Me.Label_msg.Text = Msg
            Case 1
                Me.Label_msg.ForeColor = System.Drawing.Color.Blue
                Me.Label_msg.Text = Msg
            Case 2
                Me.Label_msg.ForeColor = System.Drawing.Color.Blue
                Me.Label_msg.Text = Msg
            Case Is = -1  'Msgボックスを出さない
                Me.Label_msg.ForeColor = System.Drawing.Color.Blue
                Me.Label_msg.Text = Msg
        End Select

    End Sub
    ''' <summary>
    ''' Always overwrites NMOptimSijData.txt and writes an (n+1) by n matrix, one row per simplex
    ''' vertex, each row prefixed with its row number.
    ''' </summary>
    Public Sub NMOptimSijData(ByRef n As Object, ByRef s As Object)
        Dim prli As String
        Dim rx As Double
        prli = LensHeadder & vbCrLf
        Dim sfile As String = SavePath & "\NMOptimSijData.txt" ' メモ帳へ書き出し

        FileOpen(9, sfile, OpenMode.Output)

        prli = "Minimization1内でSimplexに渡すS(i,j)のマトリックス"
        PrintLine(9, prli)
        If n <= 0 Then FileClose(9) : Exit Sub
        For j As Short = 1 To n + 1
            For jj As Short = 1 To n
                If jj = 1 Then
                    rx = j : prli = " " + VB6.Format(VB6.Format(j, "####0"), "@@@@@")
                    Print(9, prli)
                End If
                rx = s(j, jj)
                prli = VB6.Format(rx, "####0.000000E+00")
                prli = " " + VB6.Format(prli, "@@@@@@@@@@@@@@@@")
                If jj = n Then
                    PrintLine(9, prli)
                Else
                    Print(9, prli)
                End If
            Next jj
        Next j
        FileClose(9)

    End Sub
    ''' <summary>
    ''' The caller's variables must already be in VariabX with Nvariab set; the result is shown in
    ''' OptimHyouji and the lens window.
    ''' </summary>
    Sub Minimization1()
        Dim x(-1) As Double
        Dim fret As Double
        Dim ftol As Double
        Dim n As Short
        Dim i, its As Integer
        Dim j As Short
        Dim p(,) As Double
        Dim XconstrainFlag As Boolean
        Dim xe As Short
        Dim yEe As Short
        Dim FMTAx As Double
        Dim bmpG As System.Drawing.Graphics = OptimHyouji.CreateGraphics
        Dim strYenG As String
        Dim f1GetFunctG As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim dBrushG As New SolidBrush(Drawing.Color.Black)
        Dim SzG As SizeF
        SzG = New SizeF()
        Dim LXG As Single
        Dim LYG As Single
        Dim sw As New Stopwatch
        sw.Reset()
        sw.Start()
        ' The convergence tolerance passed to NMsimplex.
        ftol = 1.0E-12
        n = Nvariab  'NMでの変数の数
        ' Val yields 0 for non-numeric text; i is also compared with its afterwards to decide the
        ' finish status.
        i = Val(TextBox_Iters.Text)  '収束の繰返しの最大数
        NM_ItMaxSave = i

        ' Baseline figure of merit, taken before any scaling; it is printed in the result window
        ' later.
        OpeStartFmt = getFunct0() 'Min1に入る前にStartPosition終了時の評価関数値を求める'
        ReDim Box(n, 2)
        '----------NM変数Xのスケーリングと制約条件内への移動------
        On Error Resume Next
        ' With error resumption active from here on, failures in scaling, setup or the simplex do
        ' not stop the routine; they are caught by the Err.Number test after OperandRestore.
        If RangeBox <> "" Then
            getConstrainBox(Box)
            XScaling(Box)
            For xe = 1 To n
                ' In the constrained case each variable is divided by its XscaleNM factor, so the
                ' search runs on scaled values.
                VariabX(xe) /= XscaleNM(xe)
            Next
            XconstrainFlag = True
        Else
            XScaling(VariabX)
            XconstrainFlag = False
        End If
        '-----------繰り返し数iでのまわりn+1の評価係数のセット-----------

        ReDim p(n + 1, n)

        If XconstrainFlag = False Then

            ' Vertex k (k ≤ n) adds 0.1 to coordinate k and vertex n+1 is the unshifted point. For
            ' example, x=(1,2) gives (1.1,2), (1,2.1), (1,2).
            For xe = 1 To n + 1

                For yEe = 1 To n
                    p(xe, yEe) = VariabX(yEe)
                    If xe = yEe Then p(xe, yEe) = p(xe, yEe) + 0.1
                Next
            Next
        Else

            Constrain_Point(VariabX)

            For xe = 1 To n + 1

                For yEe = 1 To n
                    ' Each coordinate is the mean of the current value and both Box columns, e.g.
                    ' x=1 with Box 0 and 2 gives 1. The diagonal then gets a jitter in [-0.05,
                    ' 0.05) from Rnd; vertex n+1 gets none.
                    p(xe, yEe) = (VariabX(yEe) + Box(yEe, 1) + Box(yEe, 2)) / 3 'n次元問題においてn+1の頂点を作る方法：（a＋L)/3,a=中心位置,L=Min.側と正側の探索幅
                    If xe = yEe Then p(xe, yEe) = p(xe, yEe) + 0.1 * (Rnd() - 0.5)
                Next
            Next
        End If
        ' The lens drawing window is disabled for the run and re-enabled near the end of
        ' either branch.
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
        '------------------Min1のサブルーチンを作動しMinをさがし、結果をソート-------------------

        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
        ' Escape counters are reset so that each run starts without earlier escape history.
        EscIterSave = 0
        IncludeEscFlag = 0
        ' x starts empty and is later passed to getFunct, and its is compared with the cap i
        ' below.
        NMsimplex(p, x, fret, ftol, i, its, XconstrainFlag)
        ' --------end of Min1--------------

        OperandRestore()

        ' Error path: status 2 with the error text, and the lens window is re-enabled without a
        ' redraw.
        If Err.Number <> 0 Then 'I don't intend this, but Err.number may be not zero, whichever.
            ItsSave = its
            FinishStatus = 2
            FinishMessage = Err.Description
            MessageLabel(2, Err.Description)
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Else
            sw.Stop()
            Dim diSeconds As String
            ' Below 100 s the time is fixed-point (12.3456 gives "12.346"); otherwise exponent
            ' form (123.4 gives "1.23e02").
            If sw.Elapsed.TotalSeconds < 100 Then
                diSeconds = sw.Elapsed.TotalSeconds.ToString("0.000")
            Else
                diSeconds = sw.Elapsed.TotalSeconds.ToString("0.00e00")
            End If
            ' Finishing with its below the cap gives status 1, and reaching the cap gives status
            ' 2; the message text is the same in both cases.
            If its < i Then

                ItsSave = its
                FinishStatus = 1
                If Language = "ENG" Then FinishMessage = "Exec Finished. Iters: " & Str(ItsSave) & " Elapsed " & diSeconds & "sec" : MessageLabel(1, "Exec Finished. Iters: " & Str(ItsSave) & " Elapsed " & diSeconds & "sec")
                If Language <> "ENG" Then FinishMessage = "実行終了しました。探索回数: " & Str(ItsSave) & " 経過時間 " & diSeconds & "秒" : MessageLabel(1, "実行終了しました。探索回数: " & Str(ItsSave) & " 経過時間 " & diSeconds & "秒")
            Else

                ItsSave = its
                FinishStatus = 2
                If Language = "ENG" Then FinishMessage = "Exec Finished. Iters: " & Str(ItsSave) & " Elapsed " & diSeconds & "sec" : MessageLabel(2, "Exec Finished. Iters: " & Str(ItsSave) & " Elapsed " & diSeconds & "sec")
                If Language <> "ENG" Then FinishMessage = "実行終了しました。探索回数: " & Str(ItsSave) & " 経過時間 " & diSeconds & "秒" : MessageLabel(2, "実行終了しました。探索回数: " & Str(ItsSave) & " 経過時間 " & diSeconds & "秒")

            End If
            j = 1
            ' Evaluates the result point; OpeEndFmt ends up as the getFunct0 value assigned right
            ' after.
            FMTAx = getFunct(x, 1)
            If LensDrawnFlag = 1 Then
                ' An existing lens window is closed and reshown to redraw it; otherwise a new one
                ' is created.
                LensDrawG.Close()
                LensDrawG.Show()
                Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Else
                CreateDrawLens()
                LensDrawFlag = 1
                Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
            OpeEndFmt = FMTAx

            OpeEndFmt = getFunct0()
            '----評価関数値などの表示-------------
            If Language = "ENG" Then OptimHyouji.Text = "Optimization Result" Else OptimHyouji.Text = "自動補正の実行結果"
            OptimHyouji.Top = Me.Top : OptimHyouji.Left = Me.Left + Me.Width
            OptimHyouji.Width = OptimHyoujiWidth
            OptimHyouji.Height = OptimHyoujiHeight
            OptimHyouji.Show()

            bmpG.Clear(System.Drawing.Color.White)

            If Language = "ENG" Then
                strYenG = "FMT(Figure of Merit function) before optimization = "
            Else
                strYenG = "自動補正実行前の評価関数値="
            End If
            strYenG += OpeStartFmt.ToString("0.00000E+00")
            ' The window is hidden while OperandOut runs, then shown and updated so the text is
            ' drawn on the refreshed surface. LXG and LYG are never assigned, so the text lands at
            ' (0,0).
            OptimHyouji.Hide()
            OperandOut()
            OptimHyouji.Show()
            OptimHyouji.Update()
            bmpG.DrawString(strYenG, f1GetFunctG, Brushes.Black, LXG, LYG)

            MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
            If LensDrawnFlag = 1 Then LensDrawG.TopMost = True
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            Me.Activate()
        End If
        ' Both branches reach here, so the graphics, font and brush are released on every path.
        bmpG.Dispose()
        f1GetFunctG.Dispose()
        dBrushG.Dispose()


    End Sub
    ''' <summary>
    ''' Appends one GE_ESCF operand spanning surfaces 1..Msurf with target 0 and weight 1. EscapeF
    ''' is evaluated on VariabX or, when DLSflag is nonzero, on GeC. Noperand is incremented first,
    ''' so the operand arrays need room for the new index.
    ''' </summary>
    Public Sub AddEscapeOperandsForNMS()
        Noperand += 1

        OpeType(Noperand) = "GE_ESCF"
        OpeObj(Noperand) = 0
        OpeRefY(Noperand) = 0
        OpeRefX(Noperand) = 0
        jsOpe(Noperand) = 1
        jeOpe(Noperand) = Msurf
        OpeTarget(Noperand) = 0 : OpeTgtMode(Noperand) = "TGT" : OpeWeight(Noperand) = 1.0
        Dim eee As Double
        If DLSflag = 0 Then
            eee = EscapeF(VariabX, VariabXL)
        Else
            eee = EscapeF(GeC, VariabXL)
        End If
        OpeElmt(Noperand) = eee
        Dim tgeeeO As Double = 0.0
        Dim weeeO As Double = 1.0
        ' Squared deviation times weight, e.g. eee=0.3 gives 0.09.
        OpeValue(Noperand) = (eee - tgeeeO) ^ 2 * weeeO
    End Sub
End Class
