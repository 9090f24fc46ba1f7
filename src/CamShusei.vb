' Dialog that reads two step numbers, MstepBV and NstepBV, validates them against NstepV, rebuilds
' the shared Astep table, and then shows AcamForm. Each box's LostFocus handler parses its text
' and clamps the value. Enter and the arrow keys move focus MstepB → NstepB → ShuseiOK →
' ShuseiCancel, and leaving a box fires its LostFocus, so the values are current before OK runs.
' On OK, Astep gets a straight segment up to NstepBV and points on a circle from RadiusSet beyond
' it.
Partial Public Class CamShusei
    Inherits System.Windows.Forms.Form

    Private Sub ShuseiOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShuseiOK.Click
        Dim PTempPrinX As Double
        Dim PTempPrinY As Double
        Dim PTempPrinRad As Double
        Dim i As Integer         'ｶｳﾝﾀｰ

        '--------------------
        Dim RetError As Integer = 0
        '入力チェック

        If MstepBV <= 0 Or MstepBV >= NstepV Then
            ' Both steps must lie strictly between 0 and NstepV, with NstepBV below MstepBV.
            ' Example: NstepV 1000, MstepBV 600, NstepBV 400 passes; NstepBV 600 gives code 3.
            RetError = 1
        ElseIf NstepBV <= 0 Or NstepBV >= NstepV Then
            RetError = 2
        ElseIf NstepBV >= MstepBV Then
            RetError = 3
        End If

        If RetError <> 0 Then
            MsgBox("ステップ番号が不正です", MsgBoxStyle.Exclamation, "バリ補正")
            MstepB.Focus()
            Exit Sub
        End If

        '----------

        Dim Mp As Double
        Dim BMove As Double
        Dim Tb As Double

        MstepB.Focus()
        Me.Hide()

        '1.円弧の中心と半径を求める
        Mp = (gaikei * pai * kaitenkaku / 360) '5.18

        'A点ステップからA'点ステップまでのステップ間隔を求める
        For i = -5 To NstepV + 5
            ' This first fill exists only so that BtenYV can be read at MstepBV below; the loops
            ' that follow overwrite it.
            Astep(i) = DeltaThV * i
        Next i

        BtenXV = Mp * NstepBV / NstepV 'X1に対するB移動量
        ' Example: DeltaThV 0.01 and MstepBV 600 give BtenYV 6; NstepBV 400 then gives
        ' DeltaTyokusen 0.015, so Astep(400) equals 6 and the straight segment ends on BtenYV.
        BtenYV = Astep(MstepBV)
        DeltaTyokusen = BtenYV / NstepBV 'ｽﾃｯﾌﾟ間隔を求める

        For i = -5 To NstepBV
            Astep(i) = DeltaTyokusen * i
        Next i

        '2006.4.5
        Call RadiusSet(PTempPrinX, PTempPrinY, PTempPrinRad)
        ' The circle's center and radius are copied to the shared Prin values for use outside this
        ' handler.
        PrinCentX = PTempPrinX
        PrinCentY = PTempPrinY
        PrinRadi = PTempPrinRad

        'A点からB点までの輪郭座標を求める
        BMove = Mp * NstepBV / NstepV 'X1に対するB移動量
        ' Spreads the rest of Mp over the remaining steps. Example: Mp 10, NstepV 1000, NstepBV
        ' 400 give BMove 4 and DeltaKyokusen 6/600 = 0.01.
        DeltaKyokusen = (Mp - BMove) / (NstepV - NstepBV) ''1ｽﾃｯﾌﾟあたりの接線移動距離

        For i = NstepBV + 1 To NstepV + 5
            Tb = DeltaKyokusen * i
            ' Takes the upper half of the circle, y = center Y + √(r² − (x − center X)²), at x =
            ' Tb.
            Astep(i) = PTempPrinY + Math.Sqrt(PTempPrinRad ^ 2 - (Tb - PTempPrinX) ^ 2)
        Next i

        '******補正描画******
        AcamForm.Show()
        '6．4．17
    End Sub
    Private Sub ShuseiOK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ShuseiOK.KeyDown
        Dim KeyCode As Short = e.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Down Then
            ShuseiCancel.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            NstepB.Focus()
        End If
    End Sub
    Private Sub ShuseiCancel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ShuseiCancel.KeyDown
        Dim KeyCode As Short = e.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Up Then
            ShuseiOK.Focus()
        End If
    End Sub
    Private Sub ShuseiCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShuseiCancel.Click
        ' Cancel hides both forms and leaves Astep and the step values as they were.
        AcamForm.Visible = False
        Me.Hide()
    End Sub
    Private Sub NstepB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NstepB.KeyPress
        Dim KeyAscii As Short
        Dim ch As String
        Dim bsp As String
        Dim cr As String
        KeyAscii = Asc(e.KeyChar)
        ch = Chr(KeyAscii)
        bsp = Chr(&H8)
        cr = Chr(&HD)
        ' Enter moves focus on, which fires this box's LostFocus and stores NstepBV.
        If ch = cr Then
            ShuseiOK.Focus()
            Exit Sub
        End If
        InpInt(NstepB, 4, ch)
        KeyAscii = 0
        e.Handled = True

    End Sub
    Private Sub NstepB_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles NstepB.LostFocus

        TempText = ""
        ' The five-character format right-aligns the text, and Val skips the leading spaces. An
        ' empty box or a value outside 1..1090 resets only NstepBV to 1; the text stays as
        ' formatted.
        NstepB.Text = Format(NstepB.Text, "@@@@@")
        NstepBV = Val(NstepB.Text)
        If NstepBV < 1 Or NstepBV > 1090 Then
            NstepBV = 1
        End If
    End Sub
    Private Sub MstepB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MstepB.KeyPress
        Dim KeyAscii As Short
        Dim ch As String
        Dim bsp As String
        Dim cr As String

        KeyAscii = Asc(e.KeyChar)
        ch = Chr(KeyAscii)
        bsp = Chr(&H8)
        cr = Chr(&HD)
        ' Enter moves focus on to NstepB, which fires this box's LostFocus and stores MstepBV.
        If ch = cr Then
            NstepB.Focus()
            Exit Sub
        End If
        InpInt(MstepB, 4, ch)
        KeyAscii = 0
        e.Handled = True

    End Sub
    Private Sub MstepB_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MstepB.LostFocus

        TempText = ""
        MstepB.Text = Format(MstepB.Text, "@@@@@")
        MstepBV = Val(MstepB.Text)
        ' Same clamp as NstepB: a value outside 1..1090 sets only MstepBV to 1.
        If MstepBV < 1 Or MstepBV > 1090 Then
            MstepBV = 1
        End If
    End Sub
    Private Sub MstepB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MstepB.KeyDown
        Dim KeyCode As Short = e.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Down Then
            NstepB.Focus()
        End If
    End Sub
    Private Sub NstepB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NstepB.KeyDown
        Dim KeyCode As Short = e.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Up Then
            MstepB.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            ShuseiOK.Focus()
        End If
    End Sub

    Private Sub CamShusei_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Five spaces match the width of the "@@@@@" format used on leaving each box.
        MstepB.Text = "     "
        NstepB.Text = "     "
    End Sub
End Class
