' Filters keystrokes for two CamOut text boxes and stores each box's parsed number in a shared
' value when it loses focus. UcamStartx takes a signed integer that is scaled into UcamStartxV.
' YsaidaiJissun takes a decimal that is stored unchanged in YsaidaiJissunV.
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class CamOut
    Inherits System.Windows.Forms.Form

    Private Sub UcamStartx_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UcamStartx.KeyPress
        Dim KeyAscii As Short
        Dim ch As String
        Dim bsp As String
        Dim cr As String
        KeyAscii = Asc(e.KeyChar)
        ch = Chr(KeyAscii)
        bsp = Chr(&H8)
        cr = Chr(&HD)
        ' Enter is left unhandled; every other key is marked handled, so the box changes only
        ' through InpInt and the minus-sign branch below.
        If ch = cr Then Exit Sub

        InpInt(UcamStartx, 5, ch)
        ' A minus is added only to an empty box, so it can only lead the number.
        If (ch = "-" And UcamStartx.Text = "") Then
            UcamStartx.Text = UcamStartx.Text + ch
        End If
        KeyAscii = 0
        e.Handled = True
    End Sub

    Private Sub UcamStartx_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcamStartx.LostFocus
        Dim dblMP As Single
        Dim dblAaStep As Single
        Dim dblAst As Single

        dblMP = (gaikei * pai * kaitenkaku / 360) '5.18
        ' Example: dblMP 10 and NstepV 100 give 0.1 per step, so an entry of 25 stores 2.5 in
        ' UcamStartxV.
        dblAaStep = dblMP / NstepV 'A点1ステップ当たりの移動量を計算 
        TempText = ""
        UcamStartx.Text = VB6.Format(UcamStartx.Text, "@@@@@@")

        dblAst = Val(UcamStartx.Text)
        UcamStartxV = dblAaStep * dblAst

    End Sub

    Private Sub YsaidaiJissun_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles YsaidaiJissun.KeyPress
        Dim KeyAscii As Short
        Dim ch As String
        Dim bsp As String
        Dim cr As String

        KeyAscii = Asc(e.KeyChar)
        ch = Chr(KeyAscii)
        bsp = Chr(&H8)
        cr = Chr(&HD)
        If ch = cr Then Exit Sub
        InpFloat(YsaidaiJissun, 12, ch, 0)
        KeyAscii = 0
        e.Handled = True

    End Sub

    Private Sub YsaidaiJissun_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles YsaidaiJissun.LostFocus

        TempText = ""
        YsaidaiJissun.Text = VB6.Format(YsaidaiJissun.Text, "@@@@@@@@@@@@@")
        YsaidaiJissunV = Val(YsaidaiJissun.Text)

    End Sub

End Class
