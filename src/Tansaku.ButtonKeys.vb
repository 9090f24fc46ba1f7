' Lets the Up and Down arrow keys move focus along a fixed vertical chain of buttons on the
' Tansaku form: ExeCute, TansakuCancell, HelpButton, MemoShokika, MemoryHozon. A click on
' HelpButton is turned into two calls for key code 112.
Option Strict Off
Option Explicit On

Partial Friend Class Tansaku
	Inherits System.Windows.Forms.Form

    Private Sub HelpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpButton.Click
        ' Passes key code 112 first with flag 0 and then with flag 2; the two calls stay in this
        ' order.
        Win7IntFace.KeybdEvent(112, 0, 0, 0)
        Win7IntFace.KeybdEvent(112, 0, 2, 0)
    End Sub

    Private Sub HelpButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles HelpButton.KeyDown
        Dim KeyCode As Short = e.KeyCode
        ' Integer division moves the modifier bits down, so Shift+Up (KeyData &H10026) gives 1,
        ' Ctrl gives 2 and Alt gives 4.
        Dim Shift As Short = e.KeyData \ &H10000

        ' Down moves focus only while MemoShokika is visible, so focus never goes to a hidden
        ' button; otherwise this handler changes nothing.
        If (KeyCode = System.Windows.Forms.Keys.Up) Then
            Me.TansakuCancell.Focus()
        ElseIf (KeyCode = System.Windows.Forms.Keys.Down And MemoShokika.Visible) Then
            Me.MemoShokika.Focus()
        End If
    End Sub

    Private Sub TansakuCancell_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TansakuCancell.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000
        ' TansakuCancell sits between ExeCute above and HelpButton below.
        If (KeyCode = System.Windows.Forms.Keys.Up) Then
            Me.ExeCute.Focus()
        ElseIf (KeyCode = System.Windows.Forms.Keys.Down) Then
            Me.HelpButton.Focus()
        End If
    End Sub

    Private Sub MemoShokika_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MemoShokika.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000
        ' MemoShokika sits between HelpButton above and MemoryHozon below.
        If (KeyCode = System.Windows.Forms.Keys.Up) Then
            Me.HelpButton.Focus()
        ElseIf (KeyCode = System.Windows.Forms.Keys.Down) Then
            Me.MemoryHozon.Focus()
        End If
    End Sub

End Class
