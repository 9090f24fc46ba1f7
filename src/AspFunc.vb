' A form for entering a function name, one or two variable names and a function definition, which
' can then be syntax-checked or passed to RegFile for saving. Checking resets the parser's shared
' state (error flag, pointers, the ISCode table and stdout) before running expr2rpn on the
' definition. Saving first runs a license check, then validates the fields, sets the shared Asp*
' variables and AspFileFlag, and opens RegFile with a suggested file name. Enter and arrow keys
' move focus between the fields. MIVIRO is hidden while this form is active and shown again when
' it closes.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class AspFunc
    Inherits System.Windows.Forms.Form
    Private Sub AspFuncCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AspFuncCancel.Click
        Me.Close()
    End Sub
    '
    Private Sub CheckFunc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckFunc.Click
        ' expr2rpn reads and updates these shared counters, so they are reset on every check;
        ' otherwise a previous check's error count or stack position would carry into this one.
        Rpol_Error = 0
        s_pointer = 1
        stk_pointer = 0
        Istack_Count = 0
        Dim i As Short
        ' Slots 1 to 200 of ISCode are marked empty with -1 before parsing.
        For i = 1 To 200
            ISCode(i) = -1
        Next i
        stdout = ""
        ISCX = -1
        AspFuncTitle = FuncName.Text
        AspFuncVar = VarName.Text
        ' The second variable is read only when AspD3func is 2; otherwise AspFuncVar2 keeps its
        ' earlier value.
        If (AspD3func = 2) Then
            AspFuncVar2 = VarName2.Text
        End If
        AspStdIn = FuncDef.Text
        If (AspFuncTitle = "") Or (AspFuncVar = "") Or (AspStdIn = "") Then
            MsgBox("関数,関数名,あるいは説明変数が定義されていません", MsgBoxStyle.OkOnly, AppName)
        ElseIf (AspD3func = 2) And (AspFuncVar2 = "") Then
            MsgBox("第2説明変数が定義されていません", MsgBoxStyle.OkOnly, AppName)
        Else
            Call expr2rpn(AspStdIn)  'RevPoland文法チェックをパスする
            ' Any positive Rpol_Error after expr2rpn means an unsuitable character was found;
            ' passing means only that basic grammar was accepted.
            If (Rpol_Error > 0) Then
                MsgBox("関数定義の記述に不適切な文字があります", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("基本的な文法チェックはパスしました。", MsgBoxStyle.OkOnly, AppName)
            End If
        End If
    End Sub
    Public Sub EditExist_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EditExist.Click
        Dim Index As Short = EditExist.GetIndex(eventSender)
        ' The value 101 differs from the 11 set by FuncSave_Click, so the two ways of opening
        ' RegFile can be told apart.
        AspFileFlag = 101
        RegFile.Show()
        RegFile.TopMost = True
    End Sub
    Private Sub AspFunc_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' The main form is hidden while this form is active and restored in FormClosed.
        MIVIRO.Visible = False
    End Sub
    Private Sub AspFunc_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        MIVIRO.Visible = True
    End Sub
    Private Sub FuncName_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles FuncName.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Shift holds the modifier bits of KeyData shifted down by 16; Down moves to FuncSave and
        ' Up moves to VarName.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Down Then
            FuncSave.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            VarName.Focus()
        End If
    End Sub
    Private Sub FuncName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FuncName.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Key As String = Chr(KeyAscii)
        ' Setting KeyAscii to 0 turns the character into NUL and marks it handled, so no carriage
        ' return is typed into the box.
        If Key = vbCr Then
            KeyAscii = 0
            FuncSave.Focus()
        Else

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    Private Sub FuncSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FuncSave.Click
        Dim errFlag As Short
        ' When DLLflag is 0 the in-program Check2DriveSerial is used; otherwise the library
        ' version is called with the license fields.
        If DLLflag = 0 Then
            errFlag = Check2DriveSerial()
        Else
            Dim CheckLib As New CheckDrive.Common
            errFlag = CheckLib.Check2DriveSerial(RelStageFlag, Language, UserInfo1, UserInfo2, UserInfo3, TermDates1, TermDates2, UserRandom, HostEther, IssueDateV, TermLimitV, BaseDateV)
        End If
        ' An errFlag below 2 ends the process at once with End and shows no message.
        If errFlag < 2 Then
            End
        Else
            '　追加 2015/9/10
            If Date.FromOADate(TermLimitV) < DateValue(Now) Then
                MsgBox("ライセンスの有効期限が切れています。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
                End
                '　追加 2015/9/10
            ElseIf DateValue(Now) < Date.FromOADate(IssueDateV) Then
                MsgBox("ライセンスの有効期間外です。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
                End
            End If
        End If

        ' AspFileFlag becomes 11 before the fields are validated, so it stays 11 even when a
        ' message stops RegFile from opening.
        AspFileFlag = 11
        AspFuncTitle = FuncName.Text
        AspFuncVar = VarName.Text
        If (AspD3func = 2) Then
            AspFuncVar2 = VarName2.Text
        End If
        AspStdIn = FuncDef.Text
        If (AspFuncTitle = "") Or (AspFuncVar = "") Or (AspStdIn = "") Then
            MsgBox("関数,関数名,あるいは説明変数が定義されていません", MsgBoxStyle.OkOnly, AppName)
        ElseIf (AspD3func = 2) And (AspFuncVar2 = "") Then
            MsgBox("第2説明変数が定義されていません", MsgBoxStyle.OkOnly, AppName)
        Else
            ' For example, a name of sinx fills FileMei with sinx.FNC.
            RegFile.Controls.Item("FileMei").Text = Me.Controls.Item("FuncName").Text & ".FNC"
            RegFile.Show()
            RegFile.TopMost = True
        End If
    End Sub
    ''' <summary>
    ''' Takes the key code ByRef and zeroes it for 13 (Enter), so Enter is discarded while other
    ''' keys pass through unchanged.
    ''' </summary>
    Private Sub Fx_KeyPress(ByRef KeyAscii As Short)
        Select Case KeyAscii
            Case 13
                KeyAscii = 0
        End Select
    End Sub

    Private Sub VarName_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VarName.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Down moves to FuncSave and Right moves to VarName2.
        If KeyCode = System.Windows.Forms.Keys.Down Then
            FuncSave.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            VarName2.Focus()
        End If
    End Sub

    Private Sub VarName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VarName.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Key As String = Chr(KeyAscii)
        ' Enter moves to VarName2 whether or not AspD3func is 2.
        If Key = vbCr Then
            KeyAscii = 0
            VarName2.Focus()
        Else

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub VarName2_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VarName2.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Down cycles back to FuncName and Left returns to VarName.
        If KeyCode = System.Windows.Forms.Keys.Down Then
            FuncName.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            VarName.Focus()
        End If
    End Sub

    Private Sub VarName2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VarName2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Key As String = Chr(KeyAscii)
        ' Enter also cycles back to FuncName, completing the loop FuncName, VarName, VarName2.
        If Key = vbCr Then
            KeyAscii = 0
            FuncName.Focus()
        Else

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
End Class
