' Runs a results window that opens next to one of three optimisation forms, chosen by the shared
' IoptimState: 1 for Variables, 2 for Operands, and 3 or higher for the optimiser forms. Loading
' the window places and sizes it beside the visible companion form. Closing it closes that
' companion, resets IoptimState to 0, stores the window size, and hands focus back to the lens
' grid in MIVIRO at the saved cell. Copy sends the variable or operand list to VariabClip or
' OperandClip, but only when the user is registered and the list is not empty.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.DateTime


Partial Friend Class OptimHyouji
	Inherits System.Windows.Forms.Form

    Public Sub MenuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuClose.Click
        ' Me.Close raises FormClosed, which also closes the companion form and sets IoptimState to
        ' 0 before the Close call on the next line runs.
        If IoptimState = 1 Then
            Me.Close()
            Variables.Close()

        ElseIf IoptimState = 2 Then
            Me.Close()
            Operands.Close()

        ElseIf IoptimState >= 3 Then
            Me.Close()
            NelderMeadOptim.Close()

        Else
            'IoptimState=0 全閉なので何もしない
        End If

        MIVIRO.Enabled = True

	End Sub

    Public Sub Copy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Copy.Click
        Dim Inp As String = ""

        ' A TrialFlag of 1 blocks copying before any state is checked.
        If TrialFlag = 1 Then
            If Language = "ENG" Then
                MsgBox("Copy does not work for unregistered user.", , AppName)
            Else
                MsgBox("未登録版ではコピーできません。", , AppName)
            End If

            Exit Sub
        End If
        If IoptimState = 1 Then
            ' Copying needs at least one entry. A count of zero or less shows a localised message
            ' and stops.
            If Nvariab <= 0 Then
                If Language = "ENG" Then
                    MsgBox("No variable defined.", , AppName)
                Else
                    MsgBox("変数が設定されていません", , AppName)
                End If

                Exit Sub
            End If
            Dim Iary As Integer = 0
            VariabClip(Inp, Iary)
        ElseIf IoptimState = 2 Then
            If Noperand <= 0 Then
                If Language = "ENG" Then
                    MsgBox("No element defined.", , AppName)
                Else
                    MsgBox("評価関数が設定されていません", , AppName)
                End If

                Exit Sub
            End If
            Dim Iary As Integer = 0
            OperandClip(Inp, Iary)

        ElseIf IoptimState >= 3 Then
            If Noperand <= 0 Then
                If Language = "ENG" Then
                    MsgBox("No element defined.", , AppName)
                Else
                    MsgBox("評価関数が設定されていません", , AppName)
                End If

                Exit Sub
            End If
            Dim Iary As Integer = 0
            OperandClip(Inp, Iary)

        Else
            'IoptimState=0 全閉なので何もしない
        End If


    End Sub


    Private Sub OptimHyouji_Load( _
    ByVal eventSender As System.Object, _
    ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        If Language = "ENG" Then
            MenuClose.Text = "Close"
            Copy.Text = "Copy"
        Else
            MenuClose.Text = "閉じる"
            Copy.Text = "コピー"
        End If

        ' Operands is checked first, so if both forms are visible the window sizes itself for
        ' Operands. For example, a Variables form 600 high gives a height of 540. If neither form
        ' is visible, the previously stored size is reused.
        If Operands.Visible Then
            Me.Left = Operands.Left + Operands.Width
            OptimHyoujiWidth = 800
            OptimHyoujiHeight = Operands.Height
        ElseIf Variables.Visible Then
            Me.Left = Variables.Left + Variables.Width
            OptimHyoujiWidth = 500
            OptimHyoujiHeight = Variables.Height * 0.9
        End If

        Me.Width = OptimHyoujiWidth
        Me.Height = OptimHyoujiHeight

        ' The LensDrawG control is disabled while this window is open and re-enabled in
        ' FormClosed.
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = False
        End If

        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)

        MIVIRO.Lens.Focus()


    End Sub


    Private Sub OptimHyouji_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        If IoptimState = 1 Then
            Variables.Close()
            IoptimState = 0
        ElseIf IoptimState = 2 Then
            Operands.Close()
            IoptimState = 0
        ElseIf IoptimState >= 3 Then
            ' For states 3 and above, both optimiser forms are closed, because either one may be
            ' the companion.
            NelderMeadOptim.Close()
            LevenMarqOptim.Close()
            IoptimState = 0
        Else
            'IoptimState=0 全閉なので何もしない
        End If

        ' The size is saved so the next Load can reuse it when no companion form is visible.
        OptimHyoujiWidth = Me.Width
        OptimHyoujiHeight = Me.Height

        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = True
        End If

        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
        MIVIRO.Lens.Focus()
    End Sub


    Private Sub OptimHyouji_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' Keeps the stored size current whenever the window is shown or hidden.
        OptimHyoujiWidth = Me.Width
        OptimHyoujiHeight = Me.Height
    End Sub

End Class
