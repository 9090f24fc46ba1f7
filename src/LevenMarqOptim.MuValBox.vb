Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class LevenMarqOptim
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter reformats the typed value, and every other key is passed to InpFloat with a width of
    ''' 16 and then swallowed, so both branches end with KeyAscii 0, the key marked handled and the
    ''' text reselected.
    ''' </summary>
    Private Sub MuValBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MuValBox.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Select Case Chr(KeyAscii)
            Case vbCr
                TempText = ""
                Dim wuda As Double
                wuda = Val(MuValBox.Text)
                ' Zero and magnitudes from 1e-5 up to below 1e5 get six fixed decimals, and the
                ' rest get exponent form: 250000 becomes 2.500000E+05, and 0.5 becomes 0.500000.
                If wuda = 0.0# Then
                    MuValBox.Text = VB6.Format(wuda, "0.000000")
                ElseIf Math.Abs(wuda) >= 100000.0# Or Math.Abs(wuda) < 0.00001 Then
                    MuValBox.Text = VB6.Format(wuda, "0.000000E+00")
                Else
                    MuValBox.Text = VB6.Format(wuda, "0.000000")
                End If
                ' The @ mask pads the result to 16 characters, right-aligned.
                MuValBox.Text = VB6.Format(MuValBox.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(MuValBox, 16, Chr(KeyAscii), 0)
                KeyAscii = 0
        End Select
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
            MuValBox.SelectAll()
        End If
	End Sub

	Private Sub MuValBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MuValBox.KeyUp
        ' Escape puts back the text stored in the Tag property.
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            MuValBox.Text = CStr(MuValBox.Tag)
            MuValBox.SelectAll()
        End If
	End Sub

    ''' <summary>
    ''' Leaving the box applies the same normalization as Enter, so the value is formatted either
    ''' way.
    ''' </summary>
    Private Sub MuValBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MuValBox.Leave
        TempText = ""
        Dim Cval As Double
        Cval = Val(MuValBox.Text)
        If Cval = 0.0# Then
            MuValBox.Text = VB6.Format(Cval, "0.000000")
        ElseIf Math.Abs(Cval) >= 100000.0# Or Math.Abs(Cval) < 0.00001 Then
            MuValBox.Text = VB6.Format(Cval, "0.000000E+00")
        Else
            MuValBox.Text = VB6.Format(Cval, "0.000000")
        End If
        MuValBox.Text = VB6.Format(MuValBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub


End Class
