Option Strict Off
Option Explicit On
''' <summary>
''' Key presses the forms make to open their help. Windows Forms raises HelpRequested for an F1
''' press on the focused control, and the form's HelpProvider answers it; KeybdEvent raises the
''' same request directly, so no system keyboard call is needed.
''' </summary>
Module Win7IntFace
    Public Const VK_F1 As Short = &H70S
    Public Const vbKeyF1 As Short = &H70S
    Public Const KEYEVENTF_KEYUP As Short = &H2S

    Public Enum KeyCode
        F1 = &H70
    End Enum

    Public Enum KEYEVENTF
        KEYUP = &H2
    End Enum

    ''' <summary>
    ''' A press of F1 (not its release) asks for help on the active form's focused control; the
    ''' request goes up its parents until one handles it. Other keys do nothing.
    ''' </summary>
    Public Sub KeybdEvent(ByVal bVk As Integer, ByVal bScan As Integer, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
        If bVk <> VK_F1 Or (dwFlags And KEYEVENTF_KEYUP) <> 0 Or Application.OpenForms.Count = 0 Then Exit Sub
        ' Without a window manager no form is marked active; the form opened last is then taken.
        Dim ctl As Control = If(Form.ActiveForm, Application.OpenForms(Application.OpenForms.Count - 1))
        Do While TypeOf ctl Is ContainerControl AndAlso CType(ctl, ContainerControl).ActiveControl IsNot Nothing
            ctl = CType(ctl, ContainerControl).ActiveControl
        Loop
        Dim hevent As New HelpEventArgs(Control.MousePosition)
        Dim raise As System.Reflection.MethodInfo = GetType(Control).GetMethod("OnHelpRequested", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        Do Until ctl Is Nothing OrElse hevent.Handled
            raise.Invoke(ctl, New Object() {hevent})
            ctl = ctl.Parent
        Loop
    End Sub
End Module
