' Two form routines drive Levenberg-Marquardt fitting through LMNoLinearFit, using
' NMinterface.getFunct to score a variable vector and sharing all inputs and results through the
' global OptimizeCom, ComAnalysis and DEFINI objects. xxxxxGE_Simplex fits once to reach a local
' solution, then repeats an escape cycle: it fits with ComAnalysis.EscapeHVtemp set to the current
' height, fits again with it set to 0, and keeps the result only if the merit beats the best so
' far. MinimizationLMP runs a single timed fit and reports whether it stopped before the iteration
' limit. Arrays are 1-based, sized by OptimizeCom.Noperand and OptimizeCom.Nvariab, and index 0 is
' left unused. Both routines disable the lens drawing window while they run and re-enable it at
' the end.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System

Partial Friend Class LevenMarqOptim
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Runs a local fit, then escape cycles that tune H and W, and stops after the first escape,
	''' the first try that fails to improve, a cancel, or IterEscNo (10) tries; the final values are
	''' always taken from BestC.
	''' </summary>
	Sub xxxxxGE_Simplex()
		'Parameterは全てGlobal変数で渡されること
		'
		'                 Error Status                Error Message
		'                        1                  --- No Error  Normal End   ---　(FinishStatus=1)
		'
        Dim OptimhyoujiGraphics As Drawing.Graphics = OptimHyouji.CreateGraphics()  'optimhyoujiダイアログへの参照

        Dim HyoujiString As String 'DlsOptim.optimhyoujiに送る文字
        Dim HyoujiStringFont As New Font("ＭＳ 明朝", 10, FontStyle.Regular) 'フォント定義
        Dim foreBrush As New SolidBrush(Drawing.Color.Black) '輝線定義
        Dim NormalOpeN As Integer '通常のOperand数すなわち収差FMT用オペランド数→後にoperand(0)へ

        Dim OPfmt(,) As Double
        Dim OPtar() As Double
        Dim Variable() As Double 'パラメータが入る配列
        Dim StringSize As New SizeF
		Dim Nsize As Integer
		Dim i As Integer ' loop counter
		Dim tod As Double
		Dim resParam(-1) As Double

        Dim PosLeft As Single
        Dim PosTop As Single
        Dim OperandN As Short
        Dim EscFMT0 As Double
        Dim dlsFMTstart As Double
        Dim ChiSquare As Double
        Dim FMTsave As Integer
        Dim Improve_Ratio As Double
        Dim message1 As String
        Dim dlsFMTEsc As Double
        Dim SimplexFMT As Double
        Dim DistFromLocal As Double
        Dim Piyo3 As Double
        Dim message2 As String
        Dim iterEsc As Short = 0
        Dim IterEscNo As Short = 10
        Dim n_count As Short = 0

		If ComAnalysis.LensDrawnFlag = 1 Then LensDrawG.Enabled = False

        ' Selects the lens grid cell at LDcol, LDrow before fitting; the same cell is selected
        ' again after the results are shown.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)

        If ComAnalysis.Language = "ENG" Then   'ENG add 2014/02/16
            Call MessageLabel(1, "Exec  ...")
        Else
            Call MessageLabel(1, "実行中...") 'ENG add 2014/02/16
        End If

		' Swaps the run button for the escape button while fitting and clears ComAnalysis.Esc_ON
		' before the first fit starts.
		CObj(Me.Controls("LMexeButton")).Visible = False
		CObj(Me.Controls("EscButton")).Visible = True
		ComAnalysis.Esc_ON = 0

        NormalOpeN = OptimizeCom.Noperand

        ' ReDim with upper bound NormalOpeN gives indices 0..NormalOpeN; the loops below fill only
        ' 1..NormalOpeN, so a model with 3 operands uses slots 1 to 3 and slot 0 stays 0.
        ReDim OPfmt(NormalOpeN, 1), OPtar(NormalOpeN)   '20140120 NormalOpeNに＋１

		For i = 1 To NormalOpeN
			OPtar(i) = OptimizeCom.OpeTarget(i)
		Next 

		For i = 1 To NormalOpeN
			OPfmt(i, 1) = OptimizeCom.OpeValue(i)
		Next 

		'リニアライズした変数をNMinterfaceへ渡すためのsize計算とSimplex用配列変数の定義
		DEFINI.NPARMV = OptimizeCom.Nvariab
		ReDim Variable(DEFINI.NPARMV)
		For i = 1 To DEFINI.NPARMV	'可変パラメータをNMinterfaceへの受け渡し用配列変数に代入
			Variable(i) = OptimizeCom.VariabX(i)	'VariabXの単位値はSIのmmでコントロールパネル上の単位値からこうして渡す
		Next 

		ComAnalysis.EscapeHVtemp = -1
		' The merit of the untouched start values is stored twice: Esc0FMT for the GE report
		' header and OpeStartFmt for the result window.
		OptimizeCom.Esc0FMT = NMinterface.getFunct(Variable, 0)   'add 99.07.19
		OptimizeCom.OpeStartFmt = OptimizeCom.Esc0FMT
        dlsFMTstart = OptimizeCom.OpeStartFmt
		' BestC and GeC both start as the panel values, so a cancel during the first fit still
		' leaves GeC holding a complete vector.
		For i = 1 To OptimizeCom.Nvariab
			OptimizeCom.BestC(i) = Variable(i)
			OptimizeCom.GeC(i) = Variable(i)
		Next i

		Interface1.Deriv_Approx = True   '2011.6.29
		ComAnalysis.EscapeHVtemp = -1

        '-----------------LeveMarq FITTING----------------------------------
        FMTsave = 0
        ' FMTsave goes in as 0 and comes back as the iteration count, the same position
        ' MinimizationLMP reads as iterNo; the code after the call reads the fitted values back
        ' out of GeC.
        Call LMNoLinearFit(OPfmt, OPtar, OptimizeCom.GeC, ChiSquare, FMTsave, ComAnalysis.DlsIterMaxV)
        ' A cancel during the first fit copies whatever GeC holds into VariabX, scores it with
        ' mode 1, restores the buttons and leaves before any escape work, disposing the drawing
        ' objects on the way out.
        If ComAnalysis.InterruptQuit = 1 Then
            CObj(Me.Controls("LMexeButton")).Visible = True
            CObj(Me.Controls("EscButton")).Visible = False
            ComAnalysis.InterruptQuit = 0
            For i = 1 To OptimizeCom.Nvariab
                OptimizeCom.VariabX(i) = OptimizeCom.GeC(i)
            Next i
            ComAnalysis.EscapeHVtemp = -1
            ' Mode 1 is passed to getFunct only when final values are committed, here and at the
            ' ends of both routines; every scoring step during fitting passes 0.
            Call NMinterface.getFunct(OptimizeCom.GeC, 1)
            If ComAnalysis.Language = "ENG" Then
                MsgBox("User Cancel", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("中止ボタンで終了しました", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
            CloseButton.Enabled = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If ComAnalysis.LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            OptimhyoujiGraphics.Dispose()
            HyoujiStringFont.Dispose()
            foreBrush.Dispose()
            Exit Sub
        End If
        '-----------------LeveMarq FITTING----------------------------------

        For i = 1 To OptimizeCom.Nvariab
            ' VariabXL keeps the local solution fixed for the whole escape loop; each try's
            ' distance is measured from it, while BestC moves as better results are found.
            OptimizeCom.VariabXL(i) = OptimizeCom.GeC(i)
            OptimizeCom.BestC(i) = OptimizeCom.GeC(i)
        Next i

        ' DlsFMT is the local solution's merit; dlsFMTstart is reset to it, so the first escape
        ' try has to beat the local solution rather than the raw start.
        OptimizeCom.DlsFMT = NMinterface.getFunct(OptimizeCom.GeC, 0)
        dlsFMTstart = OptimizeCom.DlsFMT
        ' H and W start again from EscapeHsV and EscapeWsV on every run, so scaling from an
        ' earlier run does not carry over.
        ComAnalysis.EscapeHV = ComAnalysis.EscapeHsV
        ComAnalysis.EscapeHVtemp = ComAnalysis.EscapeHV
        ComAnalysis.EscapeWV = ComAnalysis.EscapeWsV

        Call AddEscapeOperands()

        ' 補正過程の表題描画 ENG add 2014/02/16
        If ComAnalysis.Language = "ENG" Then
            ' Builds the header of the GE report in GEmessage; each escape try below appends one
            ' fixed-width row under the column titles written here.
            OptimizeCom.GEmessage = vbCrLf & vbCrLf & "***** GE Processing *****" & vbCrLf
            OptimizeCom.GEmessage = OptimizeCom.GEmessage & "Starting FMT(FMT of Starting data)= " & OptimizeCom.Esc0FMT.ToString("0.000E00") & vbCrLf
            OptimizeCom.GEmessage = OptimizeCom.GEmessage & "Local Solution FMT(After Simplex optimization)= " & OptimizeCom.DlsFMT.ToString("0.000E+00") & vbCrLf
            message1 = "・Estart0 is the FMT not including Escape Function value." & vbCrLf
            message1 = message1 & "・EscFMT is the FMT including Escape Function value after Simplex." & vbCrLf
            message1 = message1 & "・LocalFMT is the FMT excluding Escape Function value after Simplex." & vbCrLf & vbCrLf
            message1 = message1 & "   Esc#        EscH        EscW     Estart0      EscFMT    LocalFMT  ImprovRate  DistFromLocSol"
        Else
            OptimizeCom.GEmessage = vbCrLf & vbCrLf & "***** GEプロセス *****" & vbCrLf
            OptimizeCom.GEmessage = OptimizeCom.GEmessage & "スタートFMT(初期データのFMT)= " & OptimizeCom.Esc0FMT.ToString("0.000E00") & vbCrLf
            OptimizeCom.GEmessage = OptimizeCom.GEmessage & "スタートFMT(Simplexによる最適化後)= " & OptimizeCom.DlsFMT.ToString("0.000E00") & vbCrLf
            message1 = "・Estart0は、指定のH,Wのエスケープ関数値を含まないFMT" & vbCrLf
            message1 = message1 & "・EscFMTは、エスケープ関数値を含んでSimplex実行後のFMT" & vbCrLf
            message1 = message1 & "・LocalFMTは、続いてエスケープ関数値を外してSimplex後のFMT" & vbCrLf & vbCrLf
            message1 = message1 & "   Esc#        EscH        EscW     Estart0      EscFMT    LocalFMT    改善率          DLS解との距離"
        End If
        OptimizeCom.GEmessage = OptimizeCom.GEmessage & message1 & vbCrLf

        ' --- GE optimization (Optimization box - Optimization process section) -
        For iterEsc = 1 To IterEscNo
            ' EscFMT0 is scored with EscapeHVtemp at 0 and fills the Estart0 column; EscapeHVtemp
            ' is then set to the current H for the escape fit.
            ComAnalysis.EscapeHVtemp = 0
            EscFMT0 = NMinterface.getFunct(OptimizeCom.GeC, 0)
            ComAnalysis.EscapeHVtemp = ComAnalysis.EscapeHV
            dlsFMTEsc = NMinterface.getFunct(OptimizeCom.GeC, 0)
            FMTsave = 0
            ' First fit of the cycle, run while EscapeHVtemp equals EscapeHV; its merit is stored
            ' in EscFMT.
            Call LMNoLinearFit(OPfmt, OPtar, OptimizeCom.GeC, ChiSquare, FMTsave, ComAnalysis.DlsIterMaxV)
            ' A cancel here leaves only the loop, so the routine still finishes through the normal
            ' path with BestC, keeping any improvement found by earlier tries.
            If ComAnalysis.InterruptQuit = 1 Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("User Cancel", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("中止ボタンで終了しました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If

                ComAnalysis.InterruptQuit = 0
                CloseButton.Enabled = True
                Exit For
            End If

            OptimizeCom.EscFMT = NMinterface.getFunct(OptimizeCom.GeC, 0)
            ' The second fit of the cycle runs with EscapeHVtemp at 0 from the point the escape
            ' fit reached, and its merit, SimplexFMT, is what gets judged.
            ComAnalysis.EscapeHVtemp = 0

            FMTsave = 0
            Call LMNoLinearFit(OPfmt, OPtar, OptimizeCom.GeC, ChiSquare, FMTsave, ComAnalysis.DlsIterMaxV)
            If ComAnalysis.InterruptQuit = 1 Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("User Cancel", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("中止ボタンで終了しました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                ComAnalysis.InterruptQuit = 0
                CloseButton.Enabled = True
                Exit For
            End If
            SimplexFMT = NMinterface.getFunct(OptimizeCom.GeC, 0)
            DistFromLocal = 0
            For i = 1 To OptimizeCom.Nvariab
                ' Root-mean-square step from the local solution: with 2 variables differing by 0.3
                ' and 0.4 the sum is 0.25, divided by 2 is 0.125, and the root is about 0.354.
                DistFromLocal = DistFromLocal + (OptimizeCom.GeC(i) - OptimizeCom.VariabXL(i)) ^ 2
            Next

            ' With Nvariab 0 this is 0/0, which is NaN for Double, so the distance test below is
            ' false.
            DistFromLocal = Math.Sqrt(DistFromLocal / OptimizeCom.Nvariab)

            'Simplex解のFMTをSimplexFMTに置き、改善されているかどうかチェック
            message1 = RSet(iterEsc, 7)
            ' RSet right-justifies each value in a fixed width (7 for the try number, 12 for each
            ' number) so the rows line up under the header.
            message1 = message1 + RSet(ComAnalysis.EscapeHV.ToString("0.000E00"), 12) & RSet(ComAnalysis.EscapeWV.ToString("0.000E00"), 12)
            message1 = message1 & RSet(EscFMT0.ToString("0.000E00"), 12)
            message1 = message1 & RSet(OptimizeCom.EscFMT.ToString("0.000E00"), 12) & RSet(SimplexFMT.ToString("0.000E00"), 12)
            ' dlsFMTstart starts as DlsFMT, the merit of the local solution after the first fit. After
            ' each improving try it drops to that try's SimplexFMT, so every later try must beat the
            ' best value found so far.
            If SimplexFMT < dlsFMTstart Then
                For i = 1 To OptimizeCom.Nvariab
                    OptimizeCom.BestC(i) = OptimizeCom.GeC(i)
                Next i
                ' A better merit that also lies farther than EscapeDtTV from the local solution
                ' counts as an escape and ends the loop; a better merit close to it is logged as
                ' an improvement and the loop goes on with a larger H and W.
                If DistFromLocal > ComAnalysis.EscapeDtTV Then
                    ' Percentage gain over the best so far: best 2.0 and new 1.5 give (2.0 - 1.5)
                    ' / 2.0 * 100 = 25.
                    Improve_Ratio = (dlsFMTstart - SimplexFMT) / dlsFMTstart * 100
                    dlsFMTstart = SimplexFMT
                    If ComAnalysis.Language = "ENG" Then
                        message1 = message1 & "  Escaped  "   'ENG modify 2014/02/16
                    Else
                        message1 = message1 & "  エスケープ成功  "
                    End If
                    message1 = message1 & RSet(DistFromLocal.ToString("0.000E00"), 15)

                    OptimizeCom.GEmessage = OptimizeCom.GEmessage & message1 & vbCrLf

                    Exit For
                Else
                    Improve_Ratio = (dlsFMTstart - SimplexFMT) / dlsFMTstart * 100
                    dlsFMTstart = SimplexFMT
                    If ComAnalysis.Language = "ENG" Then
                        ' The "00.00" format pads to two integer digits, so 25 shows as 25.00 and
                        ' 5 as 05.00.
                        message1 = message1 & "  " & Improve_Ratio.ToString("00.00") & "% improved "  'ENG modify 2014/02/16
                    Else
                        message1 = message1 & "  " & Improve_Ratio.ToString("00.00") & "%改善      "
                    End If
                    message1 = message1 & RSet(DistFromLocal.ToString("0.000E00"), 15)

                    OptimizeCom.GEmessage = OptimizeCom.GEmessage & message1 & vbCrLf
                End If
            Else
                ' No gain: GeC is put back to the best vector so the final copy and later use see
                ' it, the row is logged with "--", and the loop stops.
                For i = 1 To OptimizeCom.Nvariab
                    OptimizeCom.GeC(i) = OptimizeCom.BestC(i)
                Next i
                message1 = message1 & "  --  "
                message1 = message1 & RSet(DistFromLocal.ToString("0.000E00"), 15)

                OptimizeCom.GEmessage = OptimizeCom.GEmessage & message1 & vbCrLf

                Exit For
            End If  'in case of less
            ' H and W are scaled only when another try follows, so the finish message reports the
            ' values used in the last try; with H 1e-3 and scale 2 the tries use 1e-3, 2e-3, 4e-3
            ' and so on.
            If iterEsc < IterEscNo Then
                ComAnalysis.EscapeHV *= ComAnalysis.EscHscaleV
                ComAnalysis.EscapeWV *= ComAnalysis.EscWscaleV
            End If
        Next iterEsc

        OptimizeCom.Noperand = OptimizeCom.Noperand - 1
        ComAnalysis.EscapeHVtemp = -1
        CObj(Me.Controls("LMexeButton")).Visible = True
        CObj(Me.Controls("EscButton")).Visible = False

        ' If no try ever improved, BestC still holds the local solution copied after the first
        ' fit, so VariabX ends at that point.
        For i = 1 To OptimizeCom.Nvariab
            OptimizeCom.VariabX(i) = OptimizeCom.BestC(i)
            OptimizeCom.GeC(i) = OptimizeCom.BestC(i)
        Next i
        OptimizeCom.OpeEndFmt = NMinterface.getFunct(OptimizeCom.GeC, 1)
        ' ItsSave receives the iteration count from the last fit that ran, not a total over all
        ' fits.
        OptimizeCom.ItsSave = FMTsave
        OptimizeCom.FinishStatus = 1
        If ComAnalysis.Language = "ENG" Then
            OptimizeCom.FinishMessage = "Exec Finished.    ( H, W )=( " & ComAnalysis.EscapeHV.ToString("0.000") & " , " & ComAnalysis.EscapeWV.ToString("0.000") & " )"  'add 2013/03/09
        Else
            OptimizeCom.FinishMessage = "実行終了しました。( H, W )=( " & ComAnalysis.EscapeHV.ToString("0.000") & " , " & ComAnalysis.EscapeWV.ToString("0.000") & " )"  'add 2013/03/09
        End If

        If ComAnalysis.LensDrawnFlag = 1 Then
            LensDrawG.Close()
            LensDrawG.Show()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If

        If ComAnalysis.Language = "ENG" Then    'ENG add 2014/02/16
            OptimHyouji.Text = "Optimization Result"
        Else
            OptimHyouji.Text = "自動補正の実行結果"
        End If
        ' Places the result window flush with the top of this form and directly to its right.
        OptimHyouji.Top = Me.Top   'Add 99.01.27
        OptimHyouji.Left = Me.Left + Me.Width   'Add 99.01.27
        OptimHyouji.Width = ComAnalysis.OptimHyoujiWidth
        OptimHyouji.Height = ComAnalysis.OptimHyoujiHeight
        OptimHyouji.Show()
        OptimhyoujiGraphics.Clear(Color.White)   'Add 99.01.11
        If ComAnalysis.Language = "ENG" Then    'ENG add 2014/02/16
            HyoujiString = "FMT(Figure of Merit function) before optimization = "
        Else
            HyoujiString = "自動補正実行前の評価関数値FMT = "
        End If

        HyoujiString = HyoujiString & OptimizeCom.OpeStartFmt.ToString("0.00000E+00") & vbCrLf
        HyoujiString = HyoujiString & OptimizeCom.DlsFMT.ToString("0.00000E+00") & vbCrLf
        ' PosLeft and PosTop are never assigned, so they keep the Single default of 0 and the text
        ' is drawn at the window's top left corner.
        OptimhyoujiGraphics.DrawString(HyoujiString, HyoujiStringFont, Brushes.Black, PosLeft, PosTop)
        OptimHyouji.Hide()

        ' The result window is hidden while OperandOut runs and shown again after it.
        Call OptimizeCom.OperandOut()  '99.01.11

        OptimHyouji.Show()

        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
        If ComAnalysis.LensDrawnFlag = 1 Then
            LensDrawG.TopMost = True
        End If
        If ComAnalysis.LensDrawnFlag = 1 Then
            LensDrawG.Enabled = True
        End If
        ' The graphics, font and brush are disposed on this normal path and, separately, on the
        ' first-fit cancel path above.
        OptimhyoujiGraphics.Dispose()
        HyoujiStringFont.Dispose()
        foreBrush.Dispose()
        Me.Activate()
    End Sub
    ''' <summary>
    ''' Single Levenberg-Marquardt fit with no escape cycle; status 1 means it ended before the
    ''' iteration limit, status 2 means it reached the limit or the final scoring raised an error.
    ''' </summary>
    Sub MinimizationLMP()
        'SimplexなしのLevenberg-Marquardt(LMOptim)を使った一般最小化ルーチン
        'Parameterは全てGlobal変数で渡されること

        'Error Status                Error Message
        '       1                   --No Error  Normal End---
        '       2                   ErrObj.Description
        'ルーチンの流れ
        '       Main Procedure
        '                      ( LM Optimによるエレメント補正)
        '
        Dim OptimhyoujiGraphics As Drawing.Graphics = OptimHyouji.CreateGraphics()  'optimhyoujiダイアログへの参照

        Dim HyoujiString As String 'DlsOptim.optimhyoujiに送る文字
        Dim HyoujiStringFont As New Font("ＭＳ 明朝", 10, FontStyle.Regular) 'フォント定義
        Dim foreBrush As New SolidBrush(Drawing.Color.Black) '輝線定義
        Dim NormalOpeN As Integer '通常のOperand数すなわち収差FMT用オペランド数→後にoperand(0)へ
        Dim i As Integer
        Dim Variable() As Double 'パラメータが入る配列
        Dim StringSize As New SizeF
        Dim Nsize As Integer

        Dim PosLeft As Single
        Dim PosTop As Single

        Dim resParam(-1) As Double  'add 2013.2.27
        Dim ChiSquare As Double
        Dim iterNo As Integer
        Dim Matrix1(,) As Double
        Dim OPtar1() As Double
        Dim Minimize_Time As String
        Dim OBJ0 As Double

        ' MinimizeStopWatch times the whole routine up to the report, while ComAnalysis.Test_sw
        ' below times only the fit.
        Dim MinimizeStopWatch As New Stopwatch

        MinimizeStopWatch.Reset()
        MinimizeStopWatch.Start()

        If ComAnalysis.LensDrawnFlag = 1 Then LensDrawG.Enabled = False

        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
        NormalOpeN = OptimizeCom.Noperand
        ' Same 1-based layout as in xxxxxGE_Simplex: the operand values go in column 1 and the
        ' targets in OPtar1.
        ReDim Matrix1(NormalOpeN, 1)
        ReDim OPtar1(NormalOpeN)   '20140120 NormalOpeNに＋１
        For i = 1 To NormalOpeN
            OPtar1(i) = OptimizeCom.OpeTarget(i)
        Next
        For i = 1 To NormalOpeN
            Matrix1(i, 1) = OptimizeCom.OpeValue(i)
        Next

        'リニアライズした変数をNMinterfaceへ渡すためのsize計算とSimplex用配列変数の定義
        DEFINI.NPARMV = OptimizeCom.Nvariab  'General minimization用に変更 99.06.19
        ReDim Variable(DEFINI.NPARMV)
        Call NMinterface.getFunct0()  '変数チェックファンクションコール(2005.7.12)
        For i = 1 To DEFINI.NPARMV	'可変パラメータをNMinterfaceへの受け渡し用配列変数に代入
            Variable(i) = OptimizeCom.VariabX(i) 'VariabXの単位値はSIのmmでコントロールパネル上の単位値からこうして渡す 
        Next
        OptimizeCom.Esc0FMT = NMinterface.getFunct(Variable, 0)   'add 99.07.19
        OptimizeCom.OpeStartFmt = OptimizeCom.Esc0FMT


        '-----------------LeveMarq FITTING----------------------------------
        Interface1.Deriv_Approx = True   '2011.6.29
        ComAnalysis.Test_sw.Reset()
        ComAnalysis.Test_sw.Start()
        iterNo = 0
        ' NMinterface.itermax is both the limit passed to the fit and the bound tested afterwards,
        ' so the two always agree.
        NMinterface.itermax = ComAnalysis.DlsIterMaxV
        ' Clears EscIterSave and IncludeEscFlag before the fit so this plain minimization starts
        ' with them at 0.
        ComAnalysis.EscIterSave = 0
        ComAnalysis.IncludeEscFlag = 0

        ' Variable is updated in place with the fitted values, and iterNo returns the number of
        ' iterations used.
        Call LMNoLinearFit(Matrix1, OPtar1, Variable, ChiSquare, iterNo, NMinterface.itermax)
        ComAnalysis.Test_sw.Stop()

        ' On cancel, VariabX is not updated; Variable is scored with mode 1 and the form is
        ' closed, and the drawing objects are still disposed at the end of the routine.
        If ComAnalysis.InterruptQuit = 1 Then
            ComAnalysis.InterruptQuit = 0
            Call NMinterface.getFunct(Variable, 1)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If ComAnalysis.LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            Me.Close()
        Else
            '最小化最適化によって収斂された変数の値をVariabX()に移す
            For i = 1 To UBound(Variable)
                OptimizeCom.VariabX(i) = Variable(i)
            Next

            ' OperandRestore runs before the final mode-1 scoring, so that scoring sees the
            ' restored operands.
            Call OptimizeCom.OperandRestore()

            Call NMinterface.getFunct(Variable, 1) 'Rewrite parameters with newly optimized values
            ' Any pending Err after the final scoring gives status 2, with Err.Description shown
            ' as the message.
            If Err.Number <> 0 Then

                OptimizeCom.ItsSave = iterNo
                OptimizeCom.FinishStatus = 2  'Not numeric or can't deal with function
                OptimizeCom.FinishMessage = Err.Description    'error message
                Call MessageLabel(2, Err.Description)
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Else
                MinimizeStopWatch.Stop()  '時間測定終わり
                ' Under 100 seconds the time is shown with three decimals (12.3456 gives 12.346);
                ' from 100 up it switches to exponent form (250 gives 2.50e02).
                If MinimizeStopWatch.Elapsed.TotalSeconds < 100.0 Then  '時間測定終わり
                    Minimize_Time = MinimizeStopWatch.Elapsed.TotalSeconds.ToString("0.000")
                Else
                    Minimize_Time = MinimizeStopWatch.Elapsed.TotalSeconds.ToString("0.00e00")
                End If   '時間測定終わり
                ' Stopping below itermax counts as converged (status 1); reaching itermax gives
                ' status 2 with the same wording, but label style 2.
                If iterNo < NMinterface.itermax Then
                    OptimizeCom.ItsSave = iterNo
                    OptimizeCom.FinishStatus = 1  'Finish or cancel normally
                    If ComAnalysis.Language = "ENG" Then
                        OptimizeCom.FinishMessage = "Exec Finished. Iterations: " & Str(OptimizeCom.ItsSave) & " Elapsed  " & Minimize_Time & "sec"   'ENG modify 2014/02/16
                        Call MessageLabel(1, "Exec Finished. Iterations: " & Str(OptimizeCom.ItsSave) & " Elapsed  " & Minimize_Time & "sec")
                    Else
                        OptimizeCom.FinishMessage = "実行終了しました。探索回数: " & Str(OptimizeCom.ItsSave) & " 経過時間 " & Minimize_Time & "秒"   'ENG modify 2014/02/16
                        Call MessageLabel(1, "実行終了しました。探索回数: " & Str(OptimizeCom.ItsSave) & " 経過時間 " & Minimize_Time & "秒")
                    End If
                Else
                    OptimizeCom.ItsSave = iterNo
                    OptimizeCom.FinishStatus = 2
                    If ComAnalysis.Language = "ENG" Then
                        OptimizeCom.FinishMessage = "Exec Finished. Iterations: " & Str(OptimizeCom.ItsSave) & " Elapsed  " & Minimize_Time & "sec"  'ENG modify 2014/02/16
                        Call MessageLabel(2, "Exec Finished. Iterations: " & Str(OptimizeCom.ItsSave) & " Elapsed  " & Minimize_Time & "sec")
                    Else
                        OptimizeCom.FinishMessage = "実行終了しました。探索回数: " & Str(OptimizeCom.ItsSave) & " 経過時間 " & Minimize_Time & "秒"  'ENG modify 2014/02/16
                        Call MessageLabel(2, "実行終了しました。探索回数: " & Str(OptimizeCom.ItsSave) & " 経過時間 " & Minimize_Time & "秒")
                    End If
                End If
                If ComAnalysis.LensDrawnFlag = 1 Then
                    LensDrawG.Close()
                    LensDrawG.Show()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Else
                    ' When no lens drawing is open, one is created and LensDrawFlag is set to 1.
                    ComAnalysis.CreateDrawLens()
                    ComAnalysis.LensDrawFlag = 1
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                End If
                ' OpeEndFmt comes from getFunct0 here, while xxxxxGE_Simplex takes it from the
                ' mode-1 getFunct call.
                OptimizeCom.OpeEndFmt = NMinterface.getFunct0()   'add 99.07.19

                If ComAnalysis.Language = "ENG" Then    'ENG add 2014/02/16
                    OptimHyouji.Text = "Optimization Resurt"
                Else
                    OptimHyouji.Text = "自動補正の実行結果"
                End If

                OptimHyouji.Top = Me.Top   'Add 99.01.27
                OptimHyouji.Left = Me.Left + Me.Width   'Add 99.01.27
                OptimHyouji.Width = ComAnalysis.OptimHyoujiWidth
                OptimHyouji.Height = ComAnalysis.OptimHyoujiHeight

                OptimHyouji.Show()
                OptimhyoujiGraphics.Clear(Color.White)   'Add 99.01.11
                If ComAnalysis.Language = "ENG" Then    'ENG add 2014/02/16
                    HyoujiString = "FMT(Figure of Merit function) before optimization = "
                Else
                    HyoujiString = "自動補正実行前の評価関数値 = "
                End If

                ' Only the start merit is drawn here; the optimized operand values are written by
                ' OperandOut below.
                HyoujiString += OptimizeCom.OpeStartFmt.ToString("0.00000E+00")
                OptimhyoujiGraphics.DrawString(HyoujiString, HyoujiStringFont, Brushes.Black, PosLeft, PosTop)
                OptimHyouji.Hide()

                Call OptimizeCom.OperandOut()  '99.01.11
                OptimHyouji.Show()

                MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)

                If ComAnalysis.LensDrawnFlag = 1 Then LensDrawG.TopMost = True
                If ComAnalysis.LensDrawnFlag = 1 Then LensDrawG.Enabled = True

                Me.Activate()
            End If
        End If
        OptimhyoujiGraphics.Dispose()
        HyoujiStringFont.Dispose()
        foreBrush.Dispose()
    End Sub

End Class
