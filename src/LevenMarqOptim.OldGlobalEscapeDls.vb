' Runs a gradient-escape global search on top of damped least squares fitting. The starting
' variables are first fitted to a local solution with LMNoLinearFit. Escape operands are then
' added, and each pass fits with escape terms switched on, fits again with them off, and compares
' the plain figure of merit (FMT) against the pass's starting FMT. EscapeHVtemp and IncludeEscFlag
' are set before each getFunct or LMNoLinearFit call to pick plain or escape-augmented evaluation.
' The passes end on cancel, when an improved solution lies farther than EscapeDtTV from the first
' local solution, or after EscIterMaxV passes. The best variables are then written back, operands
' restored, and results and elapsed time shown.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Math
Partial Friend Class LevenMarqOptim
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "

	'Windows フォーム デザイナで必要です。
#End Region 


    '----------------Gradient Esc used in Optimization ------------------------

	'****************** Gradient Escapeイタレーション回数*************************
	Public Sub zzzzzzGE_DLS()

		' The arrays below are used 1-based: ReDim allocates index 0, but every loop starts at 1.
		Dim Ndat, ic, iv As Integer
		Dim zzPosX, zzPosY As Single
		Dim strprso As String
		Dim yfitted(,) As Double
		Dim Chi2 As Double
		Dim yobs(), initGuess() As Double
		' The drawing surface, font and brush are disposed on both exits: cancel after the first
		' fit, and normal completion.
		Dim zzCG As Graphics = OptimHyouji.CreateGraphics()
		Dim zzfont As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
		Dim zzBrush As New SolidBrush(Color.Black)
		Dim zzSize As New SizeF()
		Dim emptyArr() As Double = {}
		Dim Ystart, Yfinish, Escape_val, Gd_inc As Double
		Dim Itest, icv As Integer
		Dim dist, vh As Double
		Dim eciter As Short = 0
		Dim elseiter As Short = 10
		Dim esciter As Short = 0
		Dim rmsA As String
		Dim rmsD As Double
		Dim rmsD2, rmsD2wsum As Double
		Dim vwt As Double
		Dim Esc_start, Esc_finish, LdistV As Double
		Dim strRMStmp As String = ""

		' Times the whole run, including the first fit, all escape passes and the final
		' evaluation.
		Dim stopW As New Stopwatch()
		stopW.Reset()
		stopW.Start()

		' The lens drawing window is disabled while optimizing and re-enabled on cancel or at the
		' end.
		If LensDrawnFlag = 1 Then
			LensDrawG.Enabled = False
		End If
		MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow)
		If Language = "ENG" Then
			MessageLabel(1, "Exec  ...")
		Else
			MessageLabel(1, "実行中...")
		End If
		' Swapping the buttons lets the user request a stop. InterruptQuit is checked after each
		' LMNoLinearFit call.
		Controls("LMexeButton").Visible = False			'実行ボタンを消す
		Controls("EscButton").Visible = True 			'中止ボタンを出す
        Esc_ON = 0                          '1--Optimization中に【実行】ボタンでなく【中止】ボタンが押された（Pending Command）

		' Copies targets and current operand values into the arrays passed to the fitter. yfitted
		' uses only column 1.
		Ndat = Noperand
		ReDim yfitted(Ndat, 1)
		ReDim yobs(Ndat)
		For iv = 1 To Ndat
			yobs(iv) = OpeTarget(iv)
		Next iv
		For iv = 1 To Ndat
			yfitted(iv, 1) = OpeValue(iv)
		Next iv

		' initGuess keeps the starting variables for the baseline FMT and the global-best reset.
		Nparmv = Nvariab
		ReDim initGuess(Nparmv)
		For iv = 1 To Nparmv
			initGuess(iv) = VariabX(iv)
		Next iv

        '----------  Set Initial FMT = FMT before optimization-----------

        '****************Calculate Initial 実行前FMTと解---------------
        IncludeEscFlag = 0
        EscapeHVtemp = -1
		' The baseline FMT is reported at the end as the "before" value and seeds GlobalBestFMT.
		Esc0FMT = getFunct(initGuess, 0)      '最適化前のFMT
		OpeStartFmt = Esc0FMT
		Ystart = OpeStartFmt
		GlobalBestFMT = Ystart

		' All working vectors start at the initial guess, so a cancel before any improvement still
		' has valid values.
		For iv = 1 To Nvariab   'Initial solution set to temporal GE solution
			BestC(iv) = initGuess(iv)
			GeC(iv) = initGuess(iv)
			GlobalBestC(iv) = initGuess(iv)
		Next iv

		' Configures a plain first fit: numerical derivatives, no escape terms, iteration cap
		' DlsIterMaxV. EscIterSave = 0 marks that no escape pass has run yet.
		Deriv_Approx = True				'微分を数値的に行うフラグ
		EscapeHVtemp = -1.0#   'Normal DLS calc 
		icv = 0                         '+++++++Optimization (Dls procedure　（初期点を局所解に最適化） LM非線型最小
		Itest = DlsIterMaxV
		EscIterSave = 0
		IncludeEscFlag = 0               'As called from DLS, does not include Esc func

		' GeC is updated in place to the local solution. icv later becomes ItsSave.
		LMNoLinearFit(yfitted, yobs, GeC, Chi2, icv, Itest)
       	'----- +++++++++Optimization done 
        If InterruptQuit = 1 Then     'LMグローバルの中断ボタンある？
			' Cancel during the first fit applies the partly fitted GeC, re-evaluates it, restores
			' the buttons and windows, and returns without any escape pass.
			stopW.Stop()
			Controls("LMexeButton").Visible = True
			Controls("EscButton").Visible = False
			InterruptQuit = 0
			For iv = 1 To Nvariab
				VariabX(iv) = GeC(iv)
			Next iv
			EscapeHVtemp = -1
			getFunct(GeC, 1)
			If Language = "ENG" Then
				MsgBox("User Cancel", vbOKOnly, AppName)
			Else
				MsgBox("中止ボタンで終了しました", vbOKOnly, AppName)
			End If
			CloseButton.Enabled = True
			CloseButton.Focus()
			Cursor.Current = Cursors.Default
			If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
			zzCG.Dispose() : zzfont.Dispose() : zzBrush.Dispose()
            Exit Sub
        End If

		' VariabXL keeps the first local solution as the reference point for every pass's
		' distance. GlobalBestC and GlobalBestFMT are reset to the starting point, so only a pass
		' whose plain FMT beats Ystart replaces them.
		For iv = 1 To Nvariab
			VariabXL(iv) = GeC(iv)                  'ローカル解
			BestC(iv) = GeC(iv)
			GlobalBestC(iv) = initGuess(iv)
		Next iv
		DlsFMT = getFunct(GeC, 1)                 'ローカル解の計算
		GlobalBestFMT = Ystart             '2016．7．11
		If Language = "ENG" Then
			MessageLabel(1, "Exec  ... Ini-DLS FMT " + DlsFMT.ToString("0.000E00") + " ")
		Else
            MessageLabel(1, "実行中... Ini-DLS FMT " + DlsFMT.ToString("0.000E00") + " ")
        End If
		' Escape height and width start from EscapeHsV and EscapeWsV on every run and grow
		' geometrically per pass.
		EscapeHV = EscapeHsV        '2016.1.10 変数でなく本来の値を使用
		EscapeHVtemp = EscapeHV        '2016.1.10
		EscapeWV = EscapeWsV     '2016.1.10
		AddEscapeOperands()   'Program include Escape, at Gradient Esc Iteratino

        '----------LOOP of Esc Iter (Main LOOP)
        If Language = "ENG" Then
			' The log header and column titles depend on the detail mode (GE_SolDist or
			' DevelopMode). Detail mode adds the EscFMT column and a legend.
			GEmessage = vbNewLine + vbNewLine + "***** GE Processing *****" + vbNewLine
			GEmessage += "Starting FMT (FMT of Starting data)= " + Esc0FMT.ToString("0.000E00") + vbNewLine
			GEmessage += "Local Solution FMT(After DLS optimization)= " + DlsFMT.ToString("0.000E+00") + vbNewLine
			If GE_SolDist = 1 Or DevelopMode = 1 Then
                strRMStmp = "・Estart0 is FMT not including Escape Function value." + vbNewLine
                strRMStmp += "・EscFMT is FMT including Escape Function value after DLS." + vbNewLine
                strRMStmp += "・LocalFMT is FMT excluding Escape Function value after DLS." + vbNewLine + vbNewLine
                strRMStmp += "   Esc#        EscH        EscW     Estart0      EscFMT    LocalFMT    Improve DistFromLocSol"
			Else
                strRMStmp += "   Esc#        EscH        EscW    StartFMT   FinishFMT    Improve DistFromLocSol"
			End If
		Else
            GEmessage = vbNewLine + vbNewLine + "***** GEプロセス *****" + vbNewLine
            GEmessage += "スタートFMT(初期データの値)= " + Esc0FMT.ToString("0.000E00") + vbNewLine
            GEmessage += "局所解のFMT(DLSによる最適化後)= " + DlsFMT.ToString("0.000E+00") + vbNewLine
			If GE_SolDist = 1 Or DevelopMode = 1 Then
                strRMStmp = "・Estart0は、指定のH,Wのエスケープ関数値を含まないFMT" + vbNewLine
                strRMStmp += "・EscFMTは、エスケープ関数値を含んでDLS実行後のFMT" + vbNewLine
                strRMStmp += "・LocalFMTは、続いてエスケープ関数値を外してDLS後のFMT" + vbNewLine + vbNewLine
                strRMStmp += "   Esc#        EscH        EscW     Estart0      EscFMT   LocalFMT      改善率   局所解との距離　  保存ファイル"
			Else
                strRMStmp += "   Esc#        EscH        EscW    StartFMT   FinishFMT     改善率   局所解との距離"
			End If
		End If
		GEmessage += strRMStmp + vbNewLine
		' Each pass works on GeC as left by the previous pass. The steps are: plain FMT, escape
		' FMT, fit with escape, fit without escape, plain FMT.
		For esciter = 1 To EscIterMaxV
			EscIterSave = esciter
			IncludeEscFlag = 0                      ' 1------- GE-DLS  Without Esc Function for local Optimization before Gradient Esc ----
			EscapeHVtemp = 0            '----Start Optimization & Add Esc function (start EscHV, EscWV = 0.0)**** FMT VALUE EVAL

            ' On pass 1 this is the plain FMT of the first local solution. Later passes measure
            ' the previous pass's final point.
            Esc_start = getFunct(GeC, 0)        'EscapeHVtemp = 0.0:本来のFMT。大きな値になる
			EscapeHVtemp = EscapeHV        '1------- Gradient Escapeのためのエスケープ変数をも含むGlobal変数　+++++++++
		    IncludeEscFlag = 1    ' Add Esc variables at DLS with EscHV,W. Esc functions added in DLS as boundary value '任意点からDLSの間だけAdd esc
			Esc_finish = getFunct(GeC, 0)      'FMT with Esc Function
			icv = 0
            Itest = DlsIterMaxV
            ' With escape terms active, the fit can push GeC away from the current local minimum.
            LMNoLinearFit(yfitted, yobs, GeC, Chi2, icv, Itest)    'Include Esc when optimize
			'-----local solutioin other than initial solution obtained ----------------
			If InterruptQuit = 1 Then
				If Language = "ENG" Then
					MsgBox("User Cancel", vbOKOnly, AppName)
				Else
					MsgBox("中止ボタンで終了しました", vbOKOnly, AppName)
				End If
				CloseButton.Enabled = True
				Exit For
			End If

        	'-------------------- GradEsc　DLS OPTIMIZATION END----------------
			'**************GEに含まれるEscapeFunctによるFMTの改善
			EscFMT = getFunct(GeC, 0)       'Esc Funct含めた最適化中のFMT  局所解への一部移動を含む
			EscapeHVtemp = 0.0              'ON**  !!! GradEsc-DLS (Include Escを外す):上のEscFMTとの比較で最適化の度合を評価
			icv = 0
            Itest = DlsIterMaxV
            IncludeEscFlag = 0             ' ==0 DLS must not include Escape Function
			' The second fit, without escape terms, settles GeC into a local minimum of the plain
			' merit function.
			LMNoLinearFit(yfitted, yobs, GeC, Chi2, icv, Itest)

			If InterruptQuit = 1 Then
				If Language = "ENG" Then
					MsgBox("User Cancel", vbOKOnly, AppName)
				Else
					MsgBox("中止ボタンで終了しました", vbOKOnly, AppName)
				End If
				CloseButton.Enabled = True
				Exit For
			End If
			'----------------２回目の局所最適化=====================
			'**************GEを外して、FMTを計算 ==========
            LdistV = getFunct(GeC, 0)      ' EscFct外したFMT Local Solution evaluated by FMT LocalDFMT'-------allow as local Opt solution
            If Language = "ENG" Then
                MessageLabel(1, "Exec  ... Current Local FMT" + LdistV.ToString("0.000E00") + " ")
            Else
                MessageLabel(1, "実行中... 現在の局所FMT" + LdistV.ToString("0.000E00") + " ")
            End If

			rmsD = 0.0#
			strRMStmp = ""
			If GE_SolDist = 1 Or DevelopMode = 1 Then
				If Language = "ENG" Then
					strRMStmp = "     -----Details of Distance from Local Solution--------------------------------------" + vbNewLine
				Else
					strRMStmp = "     -----解距離計算内訳---------------------------------------------------------------" + vbNewLine
				End If
			End If

			' Builds a weighted squared distance from the first local solution. Weights by
			' VariabType are CV 1000, NV 10, N1 100 and TH 1, and other types get 0. Example: a CV
			' variable moved by 0.01 adds 1000 × 0.0001 = 0.1.
			For iv = 1 To Nvariab

				vh = 0.0#
				Select Case VariabType(iv)
					Case "CV"
						vh = 1000
					Case "TH"
						vh = 1
					Case "N1"
						vh = 100
                    Case "NV"
                        vh = 10
				End Select

				vwt = vh * (GeC(iv) - VariabXL(iv)) ^ 2
				rmsD = rmsD + vwt

                If GE_SolDist = 1 Or DevelopMode = 1 Then
                    If Language = "ENG" Then
						strRMStmp = strRMStmp + "   Variab Nbr" + RSet(iv.ToString("0"), 3)
						strRMStmp = strRMStmp + "     Sol" + RSet(GeC(iv).ToString("0.000E+00"), 12)
						strRMStmp = strRMStmp + " Loc Sol" + RSet(VariabXL(iv).ToString("0.000E+00"), 12)
						strRMStmp = strRMStmp + "  Diff^2" + RSet(vwt.ToString("0.000E+00"), 12)
						strRMStmp = strRMStmp + " Wgt-Sum" + RSet(rmsD.ToString("0.000E+00"), 12) + vbNewLine
					Else
						strRMStmp = strRMStmp + "     変数番号" + RSet(iv.ToString("0"), 3)
						strRMStmp = strRMStmp + "  現在解" + RSet(GeC(iv).ToString("0.000E+00"), 12)
						strRMStmp = strRMStmp + "  局所解" + RSet(VariabXL(iv).ToString("0.000E+00"), 12)
						strRMStmp = strRMStmp + "    差^2" + RSet(vwt.ToString("0.000E+00"), 12)
						strRMStmp = strRMStmp + "  荷重和" + RSet(rmsD.ToString("0.000E+00"), 12) + vbNewLine
                    End If
                End If
			Next iv

			' Divides by all variables, zero-weight ones included. Example: a sum of 0.1 over 4
			' variables gives sqrt(0.025) ≈ 0.158.
			rmsD = Sqrt(rmsD / Nvariab)

            If GE_SolDist = 1 Or DevelopMode = 1 Then
                ' Padding places the RMS value under the weighted-sum column of the detail rows.
                strRMStmp = strRMStmp + "                                    "  '数値があるべき場所にスペース
                strRMStmp = strRMStmp + "                                        "
                strRMStmp = strRMStmp + "     RMS" + RSet(rmsD.ToString("0.000E+00"), 12) + vbNewLine
            End If

			' Each log row is right-aligned fixed-width fields: pass number, escape H and W, then
			' the FMT columns.
			strprso = RSet(CStr(esciter), 7)
			strprso = strprso + RSet(EscapeHV.ToString("0.000E00"), 12) + RSet(EscapeWV.ToString("0.000E00"), 12)                    '前半部は最適化前

			If GE_SolDist = 1 Or DevelopMode = 1 Then
				strprso = strprso + RSet(Esc_start.ToString("0.000E00"), 12)
				strprso = strprso + RSet(EscFMT.ToString("0.000E00"), 12) + RSet(LdistV.ToString("0.000E00"), 12)
			Else
				strprso = strprso + RSet(Esc_start.ToString("0.000E00"), 12)
				strprso = strprso + RSet(LdistV.ToString("0.000E00"), 12)
			End If

			' An improvement means the plain FMT after both fits is below the pass's starting
			' plain FMT. BestC then follows GeC, and the global best is replaced only if the value
			' is also below GlobalBestFMT.
			If LdistV < Esc_start Then                'Escを外したLDistVで比較
				For iv = 1 To Nvariab
					BestC(iv) = GeC(iv)
				Next iv
				If LdistV < GlobalBestFMT Then
					For iv = 1 To Nvariab
						GlobalBestC(iv) = GeC(iv)
					Next iv
					GlobalBestFMT = LdistV
				End If

				' An improved solution farther than EscapeDtTV from the first local solution
				' counts as a new basin. It is logged and the passes stop. A closer improvement is
				' logged and the search continues with larger escape terms.
				If rmsD > EscapeDtTV Then
					' Percent improvement is relative to the pass start. Example: 2.0E-3 to 1.5E-3
					' gives 25.00%.
					gd_inc = ((Esc_start - LdistV) / Esc_start) * 100

					Esc_start = LdistV   'In the case :局所化し、今までの局所解より改善(Event)

					strprso = strprso + RSet(gd_inc.ToString("0.00"), 10) + "%"                        '改善率
					strprso = strprso + RSet(rmsD.ToString("0.000E00"), 15)                       '距離
					GEmessage = GEmessage + strprso + vbNewLine
					If strRMStmp <> "" Then
						GEmessage = GEmessage + strRMStmp + vbNewLine
					End If         '★★★★★★★★ESCごとの各変数の局所解との差別距離　
					Exit For                    'Go Out from LOOP
				Else
					gd_inc = ((Esc_start - LdistV) / Esc_start) * 100

					Esc_start = LdistV   'In the case :局所化し、今までの局所解より改善　＆距離が小さい(Event)

					strprso = strprso + RSet(gd_inc.ToString("0.00"), 10) + "%"                        '改善率
					strprso = strprso + RSet(rmsD.ToString("0.000E00"), 15)                       '距離
					GEmessage = GEmessage + strprso + vbNewLine
					If strRMStmp <> "" Then
						GEmessage = GEmessage + strRMStmp + vbNewLine
					End If         '★★★★★★★★ESCごとの各変数の局所解との差別距離　

				End If
			Else
				' Without improvement, "--" replaces the percentage, but the distance is still
				' logged.
				strprso = strprso + "       --  "                                          '改善なし
				strprso = strprso + RSet(rmsD.ToString("0.000E00"), 15)
				GEmessage = GEmessage + strprso + vbNewLine
				If strRMStmp <> "" Then
					GEmessage = GEmessage + strRMStmp + vbNewLine                            '★★★★★★★★ESCごとの各変数の局所解との差別距離
				End If
			End If

            '-----Display  and evaluation status in Messagebox
			If esciter = 1 Then
				If Language = "ENG" Then
					OptimHyouji.Text = "Optimization on the way "
				Else
					OptimHyouji.Text = "自動補正の実行途中経過"
				End If

				OptimHyouji.Top = Me.Top
				OptimHyouji.Left = Me.Left + Me.Width
				OptimHyouji.Width = OptimHyoujiWidth
				OptimHyouji.Height = OptimHyoujiHeight
				OptimHyouji.Show()
			End If

			' The progress window is hidden while operands are written, then shown disabled so it
			' cannot be used mid-run.
			OptimHyouji.Hide()

			OperandOut_GeOnTheWay()   'オペランド値表示のためのサブルーチン

			OptimHyouji.Enabled = False
			OptimHyouji.Show()

			' When drawing is requested, the existing lens window is activated, or created once
			' and flagged as drawn.
			If LdrawOpt <> 0 Then
                If LensDrawnFlag = 1 Then       'When Command draw option is checked 
                    LensDrawG.Activate()    '2019/11/11
                    Cursor.Current = Cursors.Default
                Else
                    CreateDrawLens()
                    LensDrawnFlag = 1
                    Cursor.Current = Cursors.Default
                End If
            End If
			LensDrawG.TopMost = True	'非表示になった時上にくるように

            ' Leaving before the scaling keeps EscapeHV and EscapeWV at the last values actually
            ' used.
            If esciter >= EscIterMaxV Then 'Esc +++++++++++++Escのイタレーションはこれでおしまい
                Exit For
			End If

			' Example: EscapeHV 1.0E-3 with EscHscaleV 2 gives 2.0E-3, then 4.0E-3 on later
			' passes.
			EscapeHV = EscapeHV * EscHscaleV            'Esc - Loop
            EscapeWV = EscapeWV * EscWscaleV
		Next esciter
		'-----------+++++++++++++End of LOOP of Escape Iteration Loop esciter Loop
		Noperand -= 1
		EscapeHVtemp = -1

		Controls("LMexeButton").Visible = True
		Controls("EscButton").Visible = False

		' The result is GlobalBestC, which stays at the starting variables unless some pass's
		' plain FMT was below Ystart.
		For iv = 1 To Nvariab: VariabX(iv) = GlobalBestC(iv): GeC(iv) = GlobalBestC(iv): Next iv
		OperandRestore()    'オペランドリンクの再現（局所解にする前）
		' OpeEndFmt is the "after" value shown in the summary.
		OpeEndFmt = getFunct(GeC, 1)                              'After Gradient Esc But no Parametric Esc
		'---------------時間計算
		stopW.Stop()

		Dim ts As String
		' Times under 100 s show three decimals, such as 12.345. Longer times use exponent form,
		' such as 1.23e02.
		If stopW.Elapsed.TotalSeconds < 100 Then
			ts = stopW.Elapsed.TotalSeconds.ToString("0.000")
		Else
			ts = stopW.Elapsed.TotalSeconds.ToString("0.00e00")
		End If
        '---------------
        '終了
		ItsSave = icv
        ' FinishStatus and FinishMessage publish completion and elapsed time for other code to
        ' display.
        FinishStatus = 1                    '=1 when All calculation finished
        If Language = "ENG" Then
            FinishMessage = "Exec Finished　       Elaped " + (ts + "sec")
        Else
            FinishMessage = "実行終了しました。  経過時間 " + (ts + "秒")
        End If
        If LensDrawnFlag = 1 Then
			LensDrawG.Close()
			LensDrawG.Show()
            Cursor.Current = Cursors.Default
		Else
			CreateDrawLens()
			LensDrawFlag = 1
			Cursor.Current = Cursors.Default
		End If

		If Language = "ENG" Then
			OptimHyouji.Text = "Optimization result"
		Else
			OptimHyouji.Text = "自動補正の実行結果"
		End If
		OptimHyouji.Top = Me.Top
		OptimHyouji.Left = Me.Left + Me.Width
		OptimHyouji.Width = OptimHyoujiWidth
		OptimHyouji.Height = OptimHyoujiHeight
		OptimHyouji.Enabled = True      'Largeの場合下にも出る
		OptimHyouji.Show()
		' Clears the result surface and draws the before and after FMT values, one per line.
		zzCG.Clear(Color.White)
		Dim s As String
		If Language = "ENG" Then
			s = "FMT(Figure of Merit Function) before optimization = "
		Else
			s = "自動補正実行前の評価関数値FMT(Figure of Merit Function) = "
		End If

		s = s + OpeStartFmt.ToString("0.00000E+00") + vbNewLine
		s = s + OpeEndFmt.ToString("0.00000E+00") + vbNewLine

		zzCG.DrawString(s, zzfont, Brushes.Black, zzPosX, zzPosY)

		OptimHyouji.Hide()
        ' Writes the final operand output while the result window is hidden, then shows it again.
        OperandOut()                     'コマンド出力（）オペランド出力の後　＊＊＊

        OptimHyouji.Show()
        '----------------------- Clossing ----------------------------
		MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow)
		If LensDrawnFlag = 1 Then
			LensDrawG.TopMost = True
		End If

		If LensDrawnFlag = 1 Then
			LensDrawG.Enabled = True
		End If
		' Returns focus to this form after the other windows have been shown.
		Me.Activate()			'念のため
		zzCG.Dispose() : zzfont.Dispose() : zzBrush.Dispose()

	End Sub


End Class
