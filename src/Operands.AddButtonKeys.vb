' Lets arrow keys move focus away from the add button: Up goes to the weight box, Down to the type
' combo box, and Right to the delete button.
Option Strict Off
Option Explicit On
Partial Friend Class Operands
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
#End Region 
    Private Sub AddButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles AddButton.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)

        ' Left and every other key leave focus where it is.
        If KeyCode = System.Windows.Forms.Keys.Up Then
            OpeWeightBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            OpeTypComboBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            DelButton.Focus()
        End If
    End Sub
End Class
