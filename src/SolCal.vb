' Evaluates a fitted function or a spline derivative at a point the user types, and shows the
' result in a small dialog. In fit mode (AspSplineMode 0), FxValue sends the point to
' RevPoland.rpn_calc using the coefficients currently shown on AspFit. In spline mode (1), it
' builds a one-dimensional Akima spline from the selected data range, or reads a two-dimensional
' spline from a file, and displays the x-derivative. The shared DEFINI settings choose the path,
' and the owner form is disabled while this dialog is active. The key handlers reformat each input
' box to scientific notation when Enter is pressed.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class SolCal
	Inherits System.Windows.Forms.Form
	
	' ASP法で得られた解係数を用いて
	' 指定座標点のF( x, y ）を計算します。
	Private Function FxValue(ByRef r As Double, ByRef rb As Double) As Double
		Const modstr As String = "fxvalue"
		Dim kflg As Short
		Dim fvalue As Double
		Dim fxval As Double
		
		fxval = 0
		fvalue = 0
		
		If (DEFINI.AspIniSolFlag = 0) Then
			' ステップ毎の解係数を用いて計算
			kflg = 1
			' kflg 1 tells rpn_calc to use the per-step coefficients.
			fvalue = RevPoland.rpn_calc(r, rb, kflg)
		ElseIf (DEFINI.AspIniSolFlag = 1) Then 
			' 収束後の解係数を用いて計算
			kflg = 2
			' kflg 2 tells rpn_calc to use the converged coefficients.
			fvalue = RevPoland.rpn_calc(r, rb, kflg)
		Else
			fvalue = 0
			RevPoland.Rpol_Error = 999
		End If
		
		If (RevPoland.Rpol_Error <> 0) Then
			' なにもしない
		Else
			fxval = fvalue
		End If
		FxValue = fxval
	End Function
	
    Private Sub CalExeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CalExeButton.Click
        Const modname As String = "calexebutton"
        Dim q, r As Double
        Dim j As Short
        Dim fxwork As String
        Dim npnt, nx As Short
        Dim msgtxt As String
        Dim totalnum As Integer
        Dim i As Integer
        Dim nxorg, nxend, nyend As Short
        Dim fbnum, skipx, skipy As Short
        Dim work() As Double
        Dim workb() As Double
        Dim Spline3D() As Double
        Dim fx, dfdx, d2fdxdx As Double
        Dim F2d, Df_dx, Df_dy, D2f_dxdy As Double
        ' Backup of the shared coefficient array. Only indices 1 to NPARM are used, so element 0
        ' stays unused.
        Dim IniKeiToriatu(DEFINI.NPARM) As Double
        Dim splineFileOpen As Boolean = False
        On Error GoTo ErrorHandler

        If (DEFINI.AspSplineMode = 0) Then

            ' VB.Val reads the leading number and ignores trailing text, so blank or non-numeric
            ' input evaluates at 0 rather than raising an error.
            q = VB.Val(SolCalx.Text)
            r = VB.Val(SolCalb.Text)
            If (DEFINI.AspIniSolFlag = 0) Then
                ' ステップ毎の解係数を用いて計算
                If (DEFINI.NPARM > 0) Then
                    ' The initial coefficients typed on AspFit temporarily replace the shared
                    ' AspThetaIni values, because FxValue reads only the shared arrays.
                    For i = 1 To DEFINI.NPARM
                        IniKeiToriatu(i) = DEFINI.AspThetaIni(i)
                        DEFINI.AspThetaIni(i) = VB.Val(AspFit.IniKei(CShort(i)).Text)
                    Next 
                End If
                DEFINI.AspSolCalFxv = FxValue(q, r)
                ' The saved values are restored right after evaluation, so the dialog never
                ' changes the fit's stored initial coefficients.
                If (DEFINI.NPARM > 0) Then
                    For i = 1 To DEFINI.NPARM
                        DEFINI.AspThetaIni(i) = IniKeiToriatu(i)
                    Next 
                End If
                SolCalFx.ForeColor = System.Drawing.Color.Red
            ElseIf (DEFINI.AspIniSolFlag = 1) Then 
                ' 収束後の解係数を用いて計算
                DEFINI.AspSolCalFxv = FxValue(q, r)
                If (DEFINI.NPARM > 0) Then
                    For i = 1 To DEFINI.NPARM
                        ' The converged coefficients get the same save, overwrite, evaluate and
                        ' restore treatment, using the SolKei boxes and AspTheta.
                        IniKeiToriatu(i) = DEFINI.AspTheta(i)
                        DEFINI.AspTheta(i) = VB.Val(AspFit.SolKei(CShort(i)).Text)
                    Next 
                End If
                DEFINI.AspSolCalFxv = FxValue(q, r)
                If (DEFINI.NPARM > 0) Then
                    For i = 1 To DEFINI.NPARM
                        DEFINI.AspTheta(i) = IniKeiToriatu(i)
                    Next 
                End If
                SolCalFx.ForeColor = System.Drawing.ColorTranslator.FromOle(&HC000)
            End If

            ' Magnitudes of 9999999.99999 or more switch to exponent format, so the fixed
            ' six-decimal layout never grows too wide.
            If (Math.Abs(DEFINI.AspSolCalFxv) >= 9999999.99999#) Then
                fxwork = VB6.Format(DEFINI.AspSolCalFxv, "###0.000000E+00")
            Else
                fxwork = VB6.Format(DEFINI.AspSolCalFxv, "########0.000000")
            End If
            ' Each @ placeholder fills from the right, so the text is right-aligned in a
            ' 16-character field padded with spaces.
            SolCalFx.Text = VB6.Format(fxwork, "@@@@@@@@@@@@@@@@")

            SolCalx.Focus()

        ElseIf (DEFINI.AspSplineMode = 1) Then
            q = VB.Val(SolCalx.Text)
            r = VB.Val(SolCalb.Text)
            If (DEFINI.AspD3data = 1) Then
                '一次元スプライン計算実行時のNOBSTのrwsize設定処理
                DEFINI.AspStepSV = VB.Val(CObj(AspFit2.Controls("StepS")).Text)
                DEFINI.AspStepEV = VB.Val(CObj(AspFit2.Controls("StepE")).Text)
                ' Number of data points in the selected range. For example, StepS 3 and StepE 7
                ' gives 5, the smallest count that is accepted.
                RevPoland.NOBSt = DEFINI.AspStepEV - DEFINI.AspStepSV + 1
                If (RevPoland.NOBSt < 5) Then
                    MsgBox("一次元スプライン補間には5個以上のデータが必要です。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    SolCalx.Focus()
                    Exit Sub

                End If
                'Aspline計算実行時の1Sp計算呼出し処理
                nxorg = DEFINI.AspStepSV : nxend = DEFINI.AspStepEV
                nx = nxend - nxorg + 1
                ' Spline buffer size grows by five per point. For example, nx = 5 gives 3 + 5 + 16
                ' - 1 = 23, so Spline3D has 24 elements.
                npnt = 3 + nx + (nx - 1) * 4 - 1
                ReDim work(nx - 1)
                ReDim workb(nx - 1)
                ReDim Spline3D(npnt)

                ' Copies the selected slice of Xdata/Ydata into zero-based arrays for the spline
                ' builder.
                For j = 1 To nx
                    work(j - 1) = DEFINI.Xdata(nxorg + j - 1)
                    workb(j - 1) = DEFINI.Ydata(nxorg + j - 1)
                Next j
                ' The point must lie between the first and last x of the slice; otherwise the
                ' routine exits before building anything.
                If ((q < work(0)) Or (work(nx - 1) < q)) Then
                    msgtxt = "指定座標" & CStr(q) & "が補間区域内にありません。"
                    MsgBox(msgtxt, MsgBoxStyle.OkOnly, DEFINI.AppName)
                    SolCalx.Focus()
                    Exit Sub

                End If

                ' アキマスプライン法のスプライン関数を求める
                CuSpline.BuildAkimaSpline(work, workb, nx, Spline3D)

                ' スプライン関数を微分
                CuSpline.SplineDifferentiation(Spline3D, q, dfdx, fx, d2fdxdx)
                ' Only the first derivative is kept as the result; fx and d2fdxdx are discarded.
                DEFINI.AspSolCalFxv = dfdx

            ElseIf (DEFINI.AspD3data = 2) Then
                ' ２５Ｋ仕様のデータ読み込み
                FileOpen(9, "SplineBuilded", OpenMode.Input)
                splineFileOpen = True
                ' The first value is the total element count. Element 0 is set to that count, and
                ' the remaining totalnum-1 values fill indices 1 onward.
                Input(9, totalnum)
                ReDim Spline3D(totalnum - 1)
                Spline3D(0) = totalnum
                For i = 1 To totalnum - 1
                    Input(9, Spline3D(i))
                Next i
                FileClose(9)
                splineFileOpen = False

                ' Elements 2 and 3 of the loaded buffer give the sizes used to dimension work and
                ' workb.
                fbnum = CShort(Spline3D(2))

                skipy = CShort(Spline3D(3))
                skipx = fbnum - 1
                nyend = skipy - 1

                ReDim work(skipx)
                ReDim workb(nyend)
                ' Both coordinates are checked against the stored DEFINI bounds before the 2D
                ' evaluation, and the focus goes back to the offending box.
                If ((q < DEFINI.as_xdmin) Or (DEFINI.as_xdmax < q)) Then
                    msgtxt = "指定座標 " & CStr(q) & " が補間区域内にありません。"
                    MsgBox(msgtxt, MsgBoxStyle.OkOnly, DEFINI.AppName)
                    SolCalx.Focus()
                    Exit Sub
                End If
                If ((r < DEFINI.as_xbmin) Or (DEFINI.as_xbmax < r)) Then
                    msgtxt = "指定座標 " & CStr(r) & "が補間区域内にありません。"
                    MsgBox(msgtxt, MsgBoxStyle.OkOnly, DEFINI.AppName)
                    SolCalb.Focus()
                    Exit Sub
                End If

                ' ２次元スプライン関数とその偏導関数の計算
                BiSpline.SplineDifferentiation2D(Spline3D, q, r, Df_dx, Df_dy, F2d, D2f_dxdy)
                ' As in the 1D case, only the x partial derivative is displayed.
                DEFINI.AspSolCalFxv = Df_dx

            End If

            SolCalFx.ForeColor = System.Drawing.Color.Blue
            fxwork = VB6.Format(DEFINI.AspSolCalFxv, "scientific")
            SolCalFx.Text = VB6.Format(fxwork, "@@@@@@@@@@@@@@@@")
            SolCalx.Focus()
        End If

        Exit Sub

ErrorHandler: 
        ' Closes file 9 only if the failure happened between its open and close, so a handle is
        ' not left open.
        If splineFileOpen Then FileClose(9)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox("予期しないエラーが発生しました--" & modname, MsgBoxStyle.OkOnly, DEFINI.AppName)

    End Sub
	
	Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
		' The owner form is also re-enabled in FormClosed, so focus is restored however the dialog
		' closes.
		Me.Close()
		If (DEFINI.AspSplineMode = 0) Then
			AspFit.Enabled = True
			CObj(AspFit.Controls("SolCalButton")).Focus()
		ElseIf (DEFINI.AspSplineMode = 1) Then 
			AspFit2.Enabled = True
			CObj(AspFit2.Controls("SplinePointButton")).Focus()
		End If
	End Sub
	
	Private Sub SolCal_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Keeping the dialog on top while disabling the owner form makes the owner unusable until
		' the dialog closes.
		Me.TopMost = True
		If (DEFINI.AspSplineMode = 0) Then
			AspFit.Enabled = False
		ElseIf (DEFINI.AspSplineMode = 1) Then 
			AspFit2.Enabled = False
		End If
	End Sub
	
	Private Sub SolCal_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		If (DEFINI.AspSplineMode = 0) Then
			AspFit.Enabled = True
			CObj(AspFit.Controls("SolCalButton")).Focus()
		ElseIf (DEFINI.AspSplineMode = 1) Then 
			AspFit2.Enabled = True
			CObj(AspFit2.Controls("SplinePointButton")).Focus()
		End If
	End Sub
	
	Private Sub SolCalx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolCalx.Click
		' マウスをクリックすると、既存データをすべて選択状態にする
		SolCalx.SelectionStart = SolCalx.TextLength
		SolCalx.SelectAll()
	End Sub
	
	Private Sub SolCalx_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolCalx.Enter
		' Tag keeps the text as it was on entry, so Escape in KeyUp can restore it.
		SolCalx.Tag = SolCalx.Text
		' フォーカスを獲得すると、既存データをすべて選択状態にする
		SolCalx.SelectionStart = SolCalx.TextLength
		SolCalx.SelectAll()
	End Sub
	
	Private Sub SolCalx_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SolCalx.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		' キーを押したときの処理
		Select Case KeyCode
			' The Down arrow moves to the second coordinate box. All other keys are marked handled
			' here.
			Case System.Windows.Forms.Keys.Down
				SolCalb.Focus()
				
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	
	Private Sub SolCalx_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SolCalx.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		' キーを押したときの処理
		Dim msg As String
		Dim msg1 As String
		
		msg1 = VB.Chr(KeyAscii)
		msg = vbBack
		' msg ends up as a carriage return, so only Enter reaches the first Case. Every other
		' character goes to InpFloat.
		msg = vbCr
		
		Select Case msg1
			Case msg
				' Clearing TempText stops the Leave handler from parsing and reformatting the same
				' value a second time.
				TempText = ""
				AspSolCalxv = VB.Val(SolCalx.Text)
				
				Dim fxx As String = VB6.Format(AspSolCalxv, "scientific")
				SolCalx.Text = VB6.Format(fxx, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
				
				'　半角数字のキーの処理
			Case Else
				' InpFloat edits the box itself, and KeyAscii is zeroed so the TextBox does not
				' insert the character again.
				InpFloat(SolCalx, 16, msg1, 1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		
		' After any handled key, the whole text is reselected, so the next keystroke replaces the
		' value.
		If (KeyAscii = 0) Then
			eventArgs.Handled = True
			SolCalx.SelectionStart = SolCalx.TextLength
			SolCalx.SelectAll()
		End If
	End Sub
	
	Private Sub SolCalx_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SolCalx.KeyUp
		If e.KeyCode = Keys.Escape Then
			SolCalx.Text = SolCalx.Tag
			' 全て選択状態にする
			SolCalx.SelectionStart = SolCalx.TextLength
			SolCalx.SelectAll()
		End If
	End Sub
	
	Private Sub SolCalx_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SolCalx.Leave
		' The box is reformatted on leaving only while TempText is non-empty; after Enter it is
		' already formatted.
		If TempText <> "" Then
			TempText = ""
			AspSolCalxv = VB.Val(SolCalx.Text)
			
			Dim fxx As String = VB6.Format(AspSolCalxv, "scientific")
			SolCalx.Text = VB6.Format(fxx, "@@@@@@@@@@@@@@@@")
		Else
		End If
	End Sub
	
	Private Sub SolCalb_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SolCalb.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		Select Case KeyCode
			' The Up arrow returns to the x box, mirroring Down in SolCalx.
			Case System.Windows.Forms.Keys.Up
				SolCalx.Focus()
			Case Else
		End Select
	End Sub

    Private Sub SolCalb_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SolCalb.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim msg As String
        Dim msg1 As String

        msg1 = Chr(KeyAscii)
        msg = vbBack
        msg = vbCr

        Select Case msg1
            ' Enter commits the b value into AspSolCalbv and rewrites it in scientific notation.
            Case msg
                TempText = ""
                AspSolCalbv = VB.Val(SolCalb.Text)


                Dim fxx As String = VB6.Format(AspSolCalbv, "scientific")
                SolCalb.Text = VB6.Format(fxx, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0

                '　半角数字のキーの処理
            Case Else
                InpFloat(SolCalb, 16, msg1, 1)
                KeyAscii = 0
        End Select


        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub
	
	Private Sub SolCalb_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SolCalb.Leave
		' Same deferred reformat as SolCalx_Leave, applied to the b coordinate.
		If TempText <> "" Then
			TempText = ""
			AspSolCalbv = VB.Val(SolCalb.Text)
			
			Dim fxx As String = VB6.Format(AspSolCalbv, "scientific")
			SolCalb.Text = VB6.Format(fxx, "@@@@@@@@@@@@@@@@")
		Else
		End If
	End Sub
	
End Class
