' Resets the optimizer's step, damping and escape-step parameters in ComAnalysis and OptimizeCom
' to fixed defaults, then shows them again in their text boxes. Every real value is shown by one
' rule: zero and magnitudes from 0.00001 up to (not including) 100000 use six-decimal fixed point,
' other magnitudes use scientific notation, and the result is right-aligned in 16 characters. The
' EscapeDtTBox handlers share state through the box's Tag. Enter saves the text and Escape
' restores it. Return or leaving the box re-parses the text with Val and applies the display rule
' again, other characters go through DEFINI.InpFloat, and Up or Down moves focus to the
' neighbouring control.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class LevenMarqOptim
    Inherits System.Windows.Forms.Form

    '+++++++++++++ データのリセット ++++++++++++++++++++++++++++++++
    Public Sub MnuReSet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuReSet.Click
        Dim     TempX As Double
        '**************************************************
        '*  Reset parameters to default values            *
        '**************************************************

        ComAnalysis.DampIniV = 0.00000001#
        ComAnalysis.DampScaleV = 10
        ComAnalysis.IterImproveV = 0.001

        OptimizeCom.Diff_Variab = 0.5
        OptimizeCom.Diff_Cv = 0.001
        OptimizeCom.Diff_Th = 0.001
        OptimizeCom.Diff_Conic = 0.001
        OptimizeCom.Diff_Coef = 0.0000001

        OptimizeCom.Diff_Ad = 0.00000001 '(0.00000001)
        ' Each of the next three steps is a thousandth of the one before: 1e-8, then 1e-11, 1e-14
        ' and 1e-17.
        OptimizeCom.Diff_Ae = OptimizeCom.Diff_Ad * 0.001 '(0.00000001/1000)
        OptimizeCom.Diff_Af = OptimizeCom.Diff_Ae * 0.001 '(0.00000001/1000/1000)
        OptimizeCom.Diff_Ag = OptimizeCom.Diff_Af * 0.001 '(0.00000001/1000/1000/1000)
        OptimizeCom.Diff_N1 = 0.0001
        OptimizeCom.Diff_NV = 0.1

        ComAnalysis.EscapeHsV = 0.1
        ComAnalysis.EscapeWsV = 0.1

        ComAnalysis.EscHscaleV = 2
        ComAnalysis.EscWscaleV = 1.3
        ComAnalysis.EscapeDtTV = 3

        Label_msg.Text = ""
        ' The message label goes back to an empty text on the OLE system colour that FromOle
        ' resolves from this code.
        Label_msg.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)

        'パラメータをボックスに戻す
        '=========================
        DlsIterMax.Focus()

        ' DlsIterMaxV is not reset here. Its current value is shown again as an integer,
        ' right-aligned in five characters.
        DlsIterMax.Text = VB6.Format(VB6.Format(ComAnalysis.DlsIterMaxV, "0"), "@@@@@")

        ' Worked example: DampIniV is 1e-8, which is below 0.00001, so the box shows
        ' "1.000000E-08". DampScaleV is 10, which gives "10.000000", and IterImproveV is 0.001,
        ' which gives "0.001000".
        TempX = ComAnalysis.DampIniV
        If TempX = 0 Then
            DampIniBox.Text = VB6.Format(TempX, "0.000000")
        ElseIf (System.Math.Abs(TempX) >= 100000) Or (System.Math.Abs(TempX) < 0.00001) Then
            DampIniBox.Text = VB6.Format(TempX, "0.000000E+00")
        Else
            DampIniBox.Text = VB6.Format(TempX, "0.000000")
        End If
        ' The "@" placeholders pad on the left, so every box holds a 16-character right-aligned
        ' string.
        DampIniBox.Text = VB6.Format(DampIniBox.Text, "@@@@@@@@@@@@@@@@")

        TempX = ComAnalysis.DampScaleV
        If TempX = 0 Then
            DampScaleBox.Text = VB6.Format(TempX, "0.000000")
        ElseIf (System.Math.Abs(TempX) >= 100000) Or (System.Math.Abs(TempX) < 0.00001) Then
            DampScaleBox.Text = VB6.Format(TempX, "0.000000E+00")
        Else
            DampScaleBox.Text = VB6.Format(TempX, "0.000000")
        End If
        DampScaleBox.Text = VB6.Format(DampScaleBox.Text, "@@@@@@@@@@@@@@@@")

        TempX = ComAnalysis.IterImproveV
        If TempX = 0 Then
            IterImproveBox.Text = VB6.Format(TempX, "0.000000")
        ElseIf (System.Math.Abs(TempX) >= 100000) Or (System.Math.Abs(TempX) < 0.00001) Then
            IterImproveBox.Text = VB6.Format(TempX, "0.000000E+00")
        Else
            IterImproveBox.Text = VB6.Format(TempX, "0.000000")
        End If
        IterImproveBox.Text = VB6.Format(IterImproveBox.Text, "@@@@@@@@@@@@@@@@")

        '****** from here for step5 setup parameter
        '===========================================
        EscIterMaxBox.Text = VB6.Format(VB6.Format(ComAnalysis.EscIterMaxV, "0"), "@@@@@")

        TempX = ComAnalysis.EscapeHsV
        If TempX = 0 Then
            EscapeHsBox.Text = VB6.Format(TempX, "0.000000")
        ElseIf (System.Math.Abs(TempX) >= 100000) Or (System.Math.Abs(TempX) < 0.00001) Then
            EscapeHsBox.Text = VB6.Format(TempX, "0.000000E+00")
        Else
            EscapeHsBox.Text = VB6.Format(TempX, "0.000000")
        End If
        EscapeHsBox.Text = VB6.Format(EscapeHsBox.Text, "@@@@@@@@@@@@@@@@")

        TempX = ComAnalysis.EscapeWsV
        If TempX = 0 Then
            EscapeWsBox.Text = VB6.Format(TempX, "0.000000")
        ElseIf (System.Math.Abs(TempX) >= 100000) Or (System.Math.Abs(TempX) < 0.00001) Then
            EscapeWsBox.Text = VB6.Format(TempX, "0.000000E+00")
        Else
            EscapeWsBox.Text = VB6.Format(TempX, "0.000000")
        End If
        EscapeWsBox.Text = VB6.Format(EscapeWsBox.Text, "@@@@@@@@@@@@@@@@")

        TempX = ComAnalysis.EscHscaleV
        If TempX = 0 Then
            EscHscaleBox.Text = VB6.Format(TempX, "0.000000")
        ElseIf (System.Math.Abs(TempX) >= 100000) Or (System.Math.Abs(TempX) < 0.00001) Then
            EscHscaleBox.Text = VB6.Format(TempX, "0.000000E+00")
        Else
            EscHscaleBox.Text = VB6.Format(TempX, "0.000000")
        End If
        EscHscaleBox.Text = VB6.Format(EscHscaleBox.Text, "@@@@@@@@@@@@@@@@")

        TempX = ComAnalysis.EscWscaleV
        If TempX = 0 Then
            EscWscaleBox.Text = VB6.Format(TempX, "0.000000")
        ElseIf (System.Math.Abs(TempX) >= 100000) Or (System.Math.Abs(TempX) < 0.00001) Then
            EscWscaleBox.Text = VB6.Format(TempX, "0.000000E+00")
        Else
            EscWscaleBox.Text = VB6.Format(TempX, "0.000000")
        End If
        EscWscaleBox.Text = VB6.Format(EscWscaleBox.Text, "@@@@@@@@@@@@@@@@")

        TempX = ComAnalysis.EscapeDtTV
        If TempX = 0 Then
            EscapeDtTBox.Text = VB6.Format(TempX, "0.000000")
        ElseIf (System.Math.Abs(TempX) >= 100000) Or (System.Math.Abs(TempX) < 0.00001) Then
            EscapeDtTBox.Text = VB6.Format(TempX, "0.000000E+00")
        Else
            EscapeDtTBox.Text = VB6.Format(TempX, "0.000000")
        End If
        EscapeDtTBox.Text = VB6.Format(EscapeDtTBox.Text, "@@@@@@@@@@@@@@@@")

        ' Only the exact code "ENG" picks the English message. Any other language value gets the
        ' Japanese text.
        If ComAnalysis.Language = "ENG" Then
            MsgBox("Reset the parameters for optimization to default values.", MsgBoxStyle.OkOnly, DEFINI.AppName)
        Else
            MsgBox("最適化の実行パラメータをデフォルト値にリセットしました。", MsgBoxStyle.OkOnly, DEFINI.AppName)
        End If

        ' Focus goes back to the first parameter box after the modal message box closes.
        DlsIterMax.Focus()
    End Sub

    Private Sub EscapeDtTBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EscapeDtTBox.Click
        Call EscapeDtTBox.SelectAll()
    End Sub

    Private Sub EscapeDtTBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EscapeDtTBox.Enter
        'テキストボックスに入力で、戻るデータを格納 
        EscapeDtTBox.Tag = EscapeDtTBox.Text
        Call EscapeDtTBox.SelectAll()
    End Sub

    Private Sub EscapeDtTBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EscapeDtTBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode  'このフックのやり方だと処理されないキー入力があります(例えばアクセントのつくキーなど)
        Dim Shift As Short = eventArgs.KeyData \ &H10000 'Shiftキーの状態は、2バイトシフトにより取得可能
        ' Arrow keys act as field navigation, placing this box between EscWscaleBox and the run
        ' button in the Up/Down order.
        If KeyCode = Keys.Up Then
            EscWscaleBox.Focus()
        ElseIf KeyCode = Keys.Down Then
            LMexeButton.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub EscapeDtTBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EscapeDtTBox.KeyPress
        ' A character whose code needs more than one byte could fall outside Short, but Return and
        ' digits never do.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim X As Double
        Dim txt As String
        Dim Chk As String 'キーデータのチェック

        txt = Chr(KeyAscii)
        Chk = Chr(13)
        '実行されたキーが[RETURN]か調べる
        If txt = Chk Then
            DEFINI.TempText = ""
            '---------数字ボックスに対する処理---------
            X = Val(EscapeDtTBox.Text)
            If X = 0 Then
                EscapeDtTBox.Text = VB6.Format(X, "0.000000")
            ElseIf (System.Math.Abs(X) >= 100000) Or (System.Math.Abs(X) < 0.00001) Then
                EscapeDtTBox.Text = VB6.Format(X, "0.000000E+00")
            Else
                EscapeDtTBox.Text = VB6.Format(X, "0.000000")
            End If
            EscapeDtTBox.Text = VB6.Format(EscapeDtTBox.Text, "@@@@@@@@@@@@@@@@")
            ' Zeroing the key stops the TextBox from inserting a line break.
            KeyAscii = 0
        Else
            ' In this branch the TextBox never inserts the typed character itself. Any change to
            ' the text comes only from DEFINI.InpFloat, called with a 16-character width.
            Call DEFINI.InpFloat(EscapeDtTBox, 16, txt, 0)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        ' Both branches set KeyAscii to 0, so every key press ends up handled and the whole text
        ' is selected again.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            Call EscapeDtTBox.SelectAll()
        End If
    End Sub

    Private Sub EscapeDtTBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EscapeDtTBox.KeyUp
        'ESCキーだけでTagの内容に書き直し
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' This restores the text saved in Tag on Enter, which discards edits made since the
            ' box gained focus. Option Strict Off allows the implicit conversion from Object.
            EscapeDtTBox.Text = EscapeDtTBox.Tag
            Call EscapeDtTBox.SelectAll()
        End If
    End Sub

    Private Sub EscapeDtTBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EscapeDtTBox.Leave
        '------- 値をチェック
        Dim X As Double
        DEFINI.TempText = ""
        ' Leaving applies the same rule as Return, so a value typed without pressing Return is
        ' still normalised. For example, "0.00000123" becomes "1.230000E-06", "123456" becomes
        ' "1.234560E+05" and "2.5" becomes "2.500000".
        X = Val(EscapeDtTBox.Text)
        If X = 0 Then
            EscapeDtTBox.Text = VB6.Format(X, "0.000000")
        ElseIf (System.Math.Abs(X) >= 100000) Or (System.Math.Abs(X) < 0.00001) Then
            EscapeDtTBox.Text = VB6.Format(X, "0.000000E+00")
        Else
            EscapeDtTBox.Text = VB6.Format(X, "0.000000")
        End If
        EscapeDtTBox.Text = VB6.Format(EscapeDtTBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub
End Class
