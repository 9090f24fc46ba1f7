' Menu commands of the MIVIRO main form that check the lens data and then start an evaluation or
' open a setup window. Every command first runs the same guard: lens data must be open (EditOpen
' not 0) and no spreadsheet cell may hold unconfirmed text (TempText), with messages in English
' when Language is "ENG" and in Japanese otherwise. The four PSF/MTF routines then add
' command-specific checks, write shared form-level flags and all hand over to RayEval1Open, so the
' flags set just before that call are what sets them apart. The aberration and four-group commands
' show other forms instead of calling RayEval1Open.
Imports System
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports CheckDrive
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Class MIVIRO
    Inherits System.Windows.Forms.Form

#Region "MDI Menu Event"

    ''' <summary>
    ''' Opens the aberration drawing options window after the lens-data guard, resetting the graph
    ''' and drawing flags so the window starts from a clean state.
    ''' </summary>
    Private Sub AbeScale_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AbeScale.Click
        Dim h As String

        GraphReportFlag = 0
        RayInterFace = 0

        ' The guard tests only EditOpen values 0 and 1; any other EditOpen value, or 1 with empty
        ' TempText, passes through and the command runs.
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                h = "Before leaving spreadsheet cell, "
                h = h & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(h, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                h = "データセルに入力中です。"
                h = h & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(h, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If

        End If

        ' This form is disabled before the option window appears; that window is shown modeless
        ' (Show, not ShowDialog), so this method returns at once while the window stays open.
        Enabled = False

        Me.StartPosition = FormStartPosition.Manual
        GraphReportFlag = 0
        AbeDrawG1Flag = 0
        AbeDrawG2Flag = 0
        GraphInterface = 0
        ' Places the option window 50 pixels right of and below this form's top-left corner, e.g.
        ' a form at (200, 100) puts the window at (250, 150).
        AbeDrawOption.Top = Top + 50
        AbeDrawOption.Left = Left + 50
        AbeDrawOption.Show()
        ' TopMost keeps the modeless window above the now-disabled main form.
        AbeDrawOption.TopMost = True

    End Sub

#End Region

#Region "PSF,MTF,発生及び計算"

    ''' <summary>
    ''' Starts an FFT-based PSF evaluation: after the shared guards it selects mode 51 with the FFT
    ''' path and hands over to RayEval1Open.
    ''' </summary>
    Private Sub U_FFT_PSF()
        Dim h As String

        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                h = "Before leaving spreadsheet cell, "
                h = h & vbCrLf & "press Enter-key To validate the input, or press Esc-key To cancel the input."
                MsgBox(h, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                h = "データセルに入力中です。"
                h = h & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(h, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If

        End If

        ' The command proceeds only when the absolute value of Rn at row Msurf - 1, column 1 is
        ' exactly 1, so both 1 and -1 pass; any other value shows the image-space message.
        If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then
            ' On failure the Lens grid cursor moves to column 4 of the row two above the grid's
            ' last row, placing the user on the cell the message refers to.
            LDrow = CShort(Lens.RowCount - 2)
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Me.Lens.CurrentCell = Me.Lens(LDcol, LDrow)
            Exit Sub

        End If
        Dim i As Short = 0, j As Short = 0
        ' ConfirmE is called with both counters starting at 0; a nonzero i afterwards ends the
        ' command without further messages here.
        Call ConfirmE(j, i)
        If i <> 0 Then Exit Sub


        PlotSingleRayFlag = 0
        RayInterFace = 51
        EvalInterFace = 51
        ' FFT2flag = 1 together with FftDirectFlag = 0 picks the FFT path; the direct routines use
        ' the opposite pair, so the two flags are always set as a pair.
        FFT2flag = 1
        FftDirectFlag = 0
        ' DefocusZ is reset to zero on every start, so each evaluation begins at the nominal image
        ' position.
        DefocusZ = 0.0#

        Call RayEval1Open()
    End Sub

    ''' <summary>
    ''' Starts an FFT-based MTF evaluation; it matches the FFT PSF routine except for mode 7 in
    ''' place of 51 and the added iCheckOPD setting.
    ''' </summary>
    Private Sub U_FFT_MTF()
        Dim h As String

        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                h = "Before leaving spreadsheet cell, "
                h = h & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(h, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                h = "データセルに入力中です。"
                h = h & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(h, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If

        End If

        If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then
            LDrow = CShort(Lens.RowCount - 2)
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Me.Lens.CurrentCell = Me.Lens(LDcol, LDrow)
            Exit Sub

        End If
        Dim i As Short = 0, j As Short = 0
        Call ConfirmE(j, i)
        If i <> 0 Then Exit Sub
        PlotSingleRayFlag = 0
        RayInterFace = 7
        EvalInterFace = 7
        FFT2flag = 1
        FftDirectFlag = 0
        ' Of the four evaluation routines, only the two MTF ones set iCheckOPD; the PSF ones leave
        ' whatever value it already holds.
        iCheckOPD = 2
        DefocusZ = 0.0#

        Call RayEval1Open()

    End Sub

    ''' <summary>
    ''' Starts a direct (non-FFT) PSF evaluation, with an extra guard that refuses the command when
    ''' TrialFlag is 1.
    ''' </summary>
    Private Sub U_Direct_PSF()
        Dim h As String

        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                h = "Before leaving spreadsheet cell, "
                h = h & vbCrLf & "press Enter-key To validate the input, or press Esc-key To cancel the input."
                MsgBox(h, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                h = "データセルに入力中です。"
                h = h & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(h, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If

        End If

        ' The TrialFlag check comes after the edit guard but before the image-space check, so
        ' users with TrialFlag 1 never reach the grid repositioning.
        If TrialFlag = 1 Then
            If Language = "ENG" Then
                MsgBox("Not available for Unregistered user.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Exit Sub
        End If

        If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then
            LDrow = CShort(Lens.RowCount - 2)
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Me.Lens.CurrentCell = Me.Lens(LDcol, LDrow)
            Exit Sub

        End If

        Dim i As Short = 0, j As Short = 0
        Call ConfirmE(j, i)
        If i <> 0 Then Exit Sub

        PlotSingleRayFlag = 0
        RayInterFace = 51
        EvalInterFace = 51
        ' Direct path: FFT2flag cleared and FftDirectFlag set, the reverse of the FFT routines.
        FFT2flag = 0
        FftDirectFlag = 1
        DefocusZ = 0.0#

        Call RayEval1Open()

    End Sub

    ''' <summary>
    ''' Starts a direct MTF evaluation: mode 7, direct path, iCheckOPD 2, behind the same TrialFlag
    ''' guard as the direct PSF routine.
    ''' </summary>
    Private Sub U_Direct_MTF()
        Dim h As String

        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                h = "Before leaving spreadsheet cell, "
                h = h & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(h, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                h = "データセルに入力中です。"
                h = h & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(h, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        End If

        If TrialFlag = 1 Then
            If Language = "ENG" Then
                MsgBox("Not available for Unregistered user.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Exit Sub
        End If
        If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then
            LDrow = CShort(Lens.RowCount - 2)
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Me.Lens.CurrentCell = Me.Lens(LDcol, LDrow)
            Exit Sub

        End If
        Dim i As Short = 0, j As Short = 0
        Call ConfirmE(j, i)
        If i <> 0 Then Exit Sub
        PlotSingleRayFlag = 0
        RayInterFace = 7
        EvalInterFace = 7
        FFT2flag = 0
        FftDirectFlag = 1
        ' iCheckOPD = 2 starts each field with the diffraction MTF, as in the FFT MTF command.
        iCheckOPD = 2

        DefocusZ = 0.0#

        Call RayEval1Open()
    End Sub

#End Region

#Region "4群TYPE + ｲﾝﾅｰﾌｫｰｶｽ"
    ''' <summary>
    ''' Sets up the four-group infinite-object inner-focus case and opens the LoadCPO4A dialog
    ''' configured for it.
    ''' </summary>
    Private Sub G4Cam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles G4Cam.Click
        Dim h As String

        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                h = "Before leaving spreadsheet cell, "
                h = h & vbCrLf & "press Enter-key To validate the input, or press Esc-key To cancel the input."
                MsgBox(h, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                h = "データセルに入力中です。"
                h = h & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(h, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If

        End If

        ' Rejects the data as a finite object case when Th(0) is nonzero and below 1e8; for
        ' example 500 is rejected, while 0 or 1e10 passes. This check runs before the image-space
        ' check and uses a fixed Japanese message regardless of Language.
        If Th(0) <> 0 And Th(0) < 100000000.0# Then
            MsgBox("有限遠物点のデータです", MsgBoxStyle.Exclamation, "4群無限+ｲﾝﾅｰﾌｫｰｶｽ")
            Exit Sub
        End If

        If Math.Abs(Rn(Msurf - 1, 1)) <> 1 Then
            LDrow = CShort(Lens.RowCount - 2)
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Me.Lens.CurrentCell = Me.Lens(LDcol, LDrow)
            Exit Sub
        Else
            ' These three values are written before the dialog opens; Finite = 0 agrees with the
            ' check above that let only the infinite case through.
            InnerFlag = 1
            Gunsu = 4
            Finite = 0

            ' The dialog is shared with other group setups, so the labels and group-end fields for
            ' groups 1 to 3 and the inner-focus range fields are switched on here explicitly.
            LoadCPO4A.Text = "4群無限＋ｲﾝﾅｰﾌｫｰｶｽ"
            LoadCPO4A.AgunLastLabel.Visible = True
            LoadCPO4A.AgunLastLabel.Text = "第1群の最終面番号"
            LoadCPO4A.Th1.Visible = True
            LoadCPO4A.BgunLastLabel.Visible = True
            LoadCPO4A.BgunLastLabel.Text = "第2群の最終面番号"
            LoadCPO4A.Th2.Visible = True
            LoadCPO4A.CgunLastLabel.Visible = True
            LoadCPO4A.CgunLastLabel.Text = "第3群の最終面番号"
            LoadCPO4A.Th3.Visible = True
            LoadCPO4A.InLabel1.Visible = True
            LoadCPO4A.InLabel2.Visible = True
            LoadCPO4A.InStart.Visible = True
            LoadCPO4A.InEnd.Visible = True

            ' Cam-related and step controls are hidden or disabled, so in this mode the dialog
            ' accepts only the group boundaries, the inner-focus range and the defocus fields.
            LoadCPO4A.BariType.Visible = False
            LoadCPO4A.CamGaikei.Enabled = False
            LoadCPO4A.CamKaitenkaku.Enabled = False
            LoadCPO4A.Text2.Enabled = False
            LoadCPO4A.Nstep.Enabled = False
            LoadCPO4A.Sstep.Enabled = False
            LoadCPO4A.Estep.Enabled = False
            ' The "@" pattern right-aligns the text in an 11-character field, e.g. "0.05" becomes
            ' seven spaces then "0.05"; Val then skips the leading spaces and reads 0.05, and text
            ' that does not start with a number reads as 0.
            LoadCPO4A.CamDefocus.Text = Support.Format(LoadCPO4A.CamDefocus.Text, "@@@@@@@@@@@")
            CamDefocusV = Val(LoadCPO4A.CamDefocus.Text)
            LoadCPO4A.PreDefocus.Text = Support.Format(LoadCPO4A.PreDefocus.Text, "@@@@@@@@@@@")
            PreDefocusV = Val(LoadCPO4A.PreDefocus.Text)

            ' ShowDialog is modal, so the statement after it runs only once the dialog has closed.
            LoadCPO4A.ShowDialog()
            LoadCPO4A.Th1.Focus()
        End If

    End Sub
#End Region

    Private Sub MIVIRO_QueryAccessibilityHelp(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryAccessibilityHelpEventArgs) Handles Me.QueryAccessibilityHelp
    End Sub


End Class
