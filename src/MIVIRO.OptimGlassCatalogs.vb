' Menu handlers on the main form start the lens tools and the glass catalog viewers. Each handler
' first refuses to run if no lens data is open or if a grid cell is still being edited. The
' optimization handlers also need the Rn value at the last surface to have magnitude exactly 1,
' which the message calls an air image space, and they need ConfirmE to leave Icontinu at zero.
' They then set the shared DLSflag and GEflag pair, disable the main form, show the dialog, set
' IoptimState to 3 and focus the dialog's first control. The catalog handlers load text or call
' GlassOut before they show a viewer window.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.IO
Imports System.Drawing.Printing
Imports System.Text

Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

#Region "Lens menu"

    ''' <summary>
    ''' Opens SagBox with the surface number taken from the grid's current row, and the value Clap
    ''' gives for that row as the starting height.
    ''' </summary>
    Private Sub MenuSag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSag.Click
        Dim message As String
        ' Any Language other than "ENG" gets the Japanese messages; the two branches apply the
        ' same checks. EditOpen = 0 means no lens is loaded. EditOpen = 1 with non-empty TempText
        ' means a cell edit is still pending, so running now would miss the typed value.
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "Before leaving spreadsheet cell, "
                message = message & vbCrLf & "press Enter-key To validate the input, or press Esc-key To cancel the input."
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "データセルに入力中です。"
                message = message & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        End If

        ' The test is an exact equality on the magnitude, so a value such as 1.0001 is rejected.
        ' On failure the grid cursor moves to column 4 of the second-to-last row so the user lands
        ' on the cell to change.
        If Not Math.Abs(Rn(Msurf - 1, 1)) = 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Lens.CurrentCell = Lens.Item(LDcol, LDrow)
            Exit Sub
        End If

        ' Specify the surface No. to be modified
        Dim Q As Short
        ' LDrow is the grid's current row. It is used directly as the surface index, so the
        ' command acts on whatever surface row was selected last.
        Q = LDrow
        Dim CurrentRadius As Double
        CurrentRadius = Clap(Q)
        Dim CurrentDistance As Double
        CurrentDistance = 0.0#
        SagBox.SurfNbrBox.Text = VB6.Format(Q, "0")
        SagBox.SurfNbrBox.Text = VB6.Format(SagBox.SurfNbrBox.Text, "@@@@@")
        ' Zero is handled on its own because it would otherwise fall below the 0.00001 threshold
        ' and be shown as 0.000000E+00. Values at or above 100000 or below 0.00001 use scientific
        ' notation; all others use fixed six decimals, so 12.5 becomes "12.500000".
        If CurrentRadius = 0 Then
            SagBox.Ybox.Text = VB6.Format(CurrentRadius, "0.000000")
        ElseIf Math.Abs(CurrentRadius) >= 100000 Or Math.Abs(CurrentRadius) < 0.00001 Then
            SagBox.Ybox.Text = VB6.Format(CurrentRadius, "0.000000E+00")
        Else
            SagBox.Ybox.Text = VB6.Format(CurrentRadius, "######0.000000")
        End If
        ' The 16 "@" placeholders right-align the text in a 16-character field, so "12.500000" (9
        ' characters) gets 7 leading spaces. Text longer than 16 characters is not cut.
        SagBox.Ybox.Text = VB6.Format(SagBox.Ybox.Text, "@@@@@@@@@@@@@@@@")
        ' CurrentDistance is always 0.0 at this point, so only the first branch runs and Xbox
        ' always starts as "0.000000".
        If CurrentDistance = 0 Then
            SagBox.Xbox.Text = VB6.Format(CurrentDistance, "0.000000")
        ElseIf Math.Abs(CurrentDistance) >= 100000 Or Math.Abs(CurrentDistance) < 0.00001 Then
            SagBox.Xbox.Text = VB6.Format(CurrentDistance, "0.000000E+00")
        Else
            SagBox.Xbox.Text = VB6.Format(CurrentDistance, "######0.000000")
        End If
        SagBox.Xbox.Text = VB6.Format(SagBox.Xbox.Text, "@@@@@@@@@@@@@@@@")
        SagBox.NsagStepBox.Text = VB6.Format(Q, "0")
        SagBox.NsagStepBox.Text = VB6.Format(SagBox.NsagStepBox.Text, "@@@@@")

        ' The main form stays disabled while the dialog is open, which blocks edits to the lens
        ' data underneath; nothing in this handler turns it back on. StartPosition must be Manual
        ' for the Top and Left offsets from the main form to be honoured when the form is shown.
        Me.Enabled = False
        SagBox.Top = Me.Top + 150
        SagBox.Left = Me.Left + 50
        SagBox.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        SagBox.Show()
        ' Focus is requested after Show because a control on a hidden form cannot take focus.
        SagBox.SurfNbrBox.Focus()
    End Sub

    ''' <summary>
    ''' Starts damped least squares optimization (DLSflag 1, GEflag 0) in the LevenMarqOptim dialog.
    ''' </summary>
    Private Sub DlsOptim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDlsOptim.Click
        Dim message As String
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "Before leaving spreadsheet cell, "
                message = message & vbCrLf & "press Enter-key To validate the input, or press Esc-key To cancel the input."
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "データセルに入力中です。"
                message = message & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        End If

        If Not Math.Abs(Rn(Msurf - 1, 1)) = 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Lens.CurrentCell = Lens.Item(LDcol, LDrow)
            Exit Sub
        End If
        ' Trial users are limited by surface count here, unlike the GE commands, which block trial
        ' use completely. The cursor goes back to the unchanged LDcol/LDrow.
        If TrialFlag = 1 And Msurf > 10 Then
            If Language = "ENG" Then
                MsgBox("Unregistered user cannot use this command for the lens with more than 10 surfaces.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("未登録版の[自動補正]は10面以下のレンズに対してだけ有効です。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Lens.CurrentCell = Lens.Item(LDcol, LDrow)
            Exit Sub
        End If

        Dim Icontinu As Short
        Dim IretZ As Short
        Icontinu = 0
        IretZ = 0
        ' Only Icontinu is read after the call; any nonzero value cancels the command before flags
        ' or windows change.
        ConfirmE(IretZ, Icontinu)
        If Icontinu <> 0 Then Exit Sub

        Me.Enabled = False
        ' These are absolute screen coordinates, not offsets from the main form as in
        ' MenuSag_Click.
        LevenMarqOptim.Top = 150
        LevenMarqOptim.Left = 50
        LevenMarqOptim.Width = 400
        LevenMarqOptim.Height = 600

        DLSflag = 1 : GEflag = 0
        ' Clearing the current cell ends any grid selection before the dialog takes over.
        Lens.CurrentCell = Nothing
        LevenMarqOptim.Show()
        ' IoptimState is set only after the dialog is shown, and every optimization handler in
        ' this region sets it to 3.
        IoptimState = 3
        LevenMarqOptim.DlsIterMax.Focus()
    End Sub

    ''' <summary>
    ''' Same LevenMarqOptim dialog as DlsOptim_Click, but with GEflag = 1 and a 500-pixel width
    ''' instead of 400. Trial users are turned away before the air check.
    ''' </summary>
    Private Sub MenuGE_DLS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuGE_DLS.Click
        Dim message As String
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "Before leaving spreadsheet cell, "
                message = message & vbCrLf & "press Enter-key To validate the input, or press Esc-key To cancel the input."
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "データセルに入力中です。"
                message = message & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        End If

        Dim Icontinu As Short
        Dim IretZ As Short

        If TrialFlag = 1 Then
            ' A temporary TopMost form is the owner, so the message box appears above other
            ' windows. The Using block disposes the form once the box is dismissed.
            Using F4 As New System.Windows.Forms.Form
                F4.TopMost = True
                If Language = "ENG" Then
                    System.Windows.Forms.MessageBox.Show(F4, "Not available for Unregistered user.")
                Else
                    System.Windows.Forms.MessageBox.Show(F4, "この機能は、未登録版では使えません。")
                End If
            End Using
            Exit Sub
        End If

        If Not Math.Abs(Rn(Msurf - 1, 1)) = 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Lens.CurrentCell = Lens.Item(LDcol, LDrow)
            Exit Sub
        End If

        Icontinu = 0
        IretZ = 0

        ConfirmE(IretZ, Icontinu)
        If Icontinu <> 0 Then Exit Sub

        Me.Enabled = False
        LevenMarqOptim.Top = 150
        LevenMarqOptim.Left = 50
        LevenMarqOptim.Width = 500
        LevenMarqOptim.Height = 600

        DLSflag = 1 : GEflag = 1
        Lens.CurrentCell = Nothing
        LevenMarqOptim.Show()
        IoptimState = 3
        LevenMarqOptim.DlsIterMax.Focus()
    End Sub
    ''' <summary>
    ''' Opens VigSet with the same flag pair as DLS optimization (1, 0). Unlike the other
    ''' optimization commands, it does not check the image-space medium or the trial status.
    ''' </summary>
    Private Sub MenuVigSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVigSet.Click
        Dim message As String
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "Before leaving spreadsheet cell, "
                message = message & vbCrLf & "press Enter-key To validate the input, or press Esc-key To cancel the input."
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "データセルに入力中です。"
                message = message & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        End If

        Dim Icontinu, IretZ As Short
        Icontinu = 0
        IretZ = 0

        ConfirmE(IretZ, Icontinu)
        If Icontinu <> 0 Then Exit Sub

        Me.Enabled = False
        ' The position comes from the main form plus the shared OutPX/OutPY offsets, with no
        ' StartPosition change here.
        VigSet.Top = Top + OutPY
        VigSet.Left = Left + OutPX
        VigSet.Width = 600
        VigSet.Height = 400

        DLSflag = 1 : GEflag = 0
        VigSet.Show()
        IoptimState = 3
        VigSet.ObjY1.Focus()

    End Sub
    ''' <summary>
    ''' Saves user glass data only when the MyGlassCtlg file already exists under Sav; otherwise it
    ''' exits silently without creating the file.
    ''' </summary>
    Private Sub MyCtlgSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyCtlgSave.Click
        Dim GlassCtlgPath As String
        GlassCtlgPath = My.Application.Info.DirectoryPath & "\Sav\MyGlassCtlg"

        If System.IO.File.Exists(GlassCtlgPath) Then
            SaveUserGlass()
        Else
            Exit Sub
        End If
        ' SendKeys queues an Esc keystroke to whichever window has focus once the save returns.
        System.Windows.Forms.SendKeys.Send("{ESC}")
    End Sub
    ''' <summary>
    ''' Starts the GE search with Nelder-Mead (DLSflag 0, GEflag 1). The window size and position
    ''' are left as NelderMeadOptim has them.
    ''' </summary>
    Private Sub MenuGE_NMS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuGE_NMS.Click

        Dim message As String
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "Before leaving spreadsheet cell, "
                message = message & vbCrLf & "press Enter-key To validate the input, or press Esc-key To cancel the input."
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "データセルに入力中です。"
                message = message & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        End If
        ' Trial users are blocked before the air check, so they never have the cursor moved.
        If TrialFlag = 1 Then
            If Language = "ENG" Then
                MsgBox("Not available for Unregistered user.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Exit Sub
        End If

        If Not Math.Abs(Rn(Msurf - 1, 1)) = 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            End If
            Lens.CurrentCell = Lens.Item(LDcol, LDrow)
            Exit Sub
        End If

        Dim Icontinu, IretZ As Short
        Icontinu = 0
        IretZ = 0

        ConfirmE(IretZ, Icontinu)
        If Icontinu <> 0 Then Exit Sub

        Me.Enabled = False

        DLSflag = 0 : GEflag = 1
        Lens.CurrentCell = Nothing
        NelderMeadOptim.Show()
        IoptimState = 3
        ' Focus goes to the run button rather than to an input field, unlike the LevenMarqOptim
        ' handlers.
        NelderMeadOptim.NMexeButton.Focus()
    End Sub
#End Region
#Region "My catalog"
    ''' <summary>
    ''' Only a pending cell edit blocks this command, so the user catalog can be viewed even when no
    ''' lens data is open.
    ''' </summary>
    Private Sub MyCatalog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyCatalog.Click
        If EditOpen = 1 And Not TempText = "" Then
            Dim message As String
            If Language = "ENG" Then
                message = "Before leaving spreadsheet cell, "
                message = message & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
            Else
                message = "データセルに入力中です。"
                message = message & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
            End If
            MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If

        Dim DirIn As String
        DirIn = My.Application.Info.DirectoryPath & "\Sav\"
        If System.IO.File.Exists(DirIn & "\MyGlassCtlg") Then
            ' The file is decoded as Shift_JIS, so catalogs with Japanese text must be saved in
            ' that encoding to read back correctly.
            Dim Freader As New StreamReader(DirIn & "\MyGlassCtlg", System.Text.Encoding.GetEncoding("shift_jis"))
            ' The whole file goes into the shared FileText before ELSMSG is closed and shown again
            ' with the new title. A missing file makes the command do nothing, with no message.
            FileText = Freader.ReadToEnd()
            Freader.Close()
            ELSMSG.Close()
            If Language = "ENG" Then
                ELSMSG.Text = "MIVIRO_MyGlassCatalog"
            Else
                ELSMSG.Text = "MIVIRO_MyGlassカタログ"
            End If
            ELSMSG.Show()
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Shows the Schott catalog by filling Catalog through GlassOut("Schott"). The same lens-open
    ''' and pending-edit checks as the optimization commands apply.
    ''' </summary>
    Private Sub SchottCtlg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchottCtlg.Click
        Dim message As String
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not open.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "Before leaving spreadsheet cell, "
                message = message & vbCrLf & "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "データセルに入力中です。"
                message = message & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        End If

        ' Closing the default instance first disposes any open copy, so GlassOut and the new title
        ' act on a fresh Catalog form rather than adding to an old one.
        Catalog.Close()
        GlassOut("Schott")
        Catalog.Text = "Schott Glass Catalog - Refractive Index"
        Catalog.Show()
    End Sub
    ''' <summary>
    ''' Same steps as SchottCtlg_Click, but with "Hoya" passed to GlassOut and used in the window
    ''' title.
    ''' </summary>
    Private Sub HOYActlg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HOYActlg.Click
        Dim message As String
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not open.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "Before leaving spreadsheet cell, "
                message = message & vbCrLf & "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            If EditOpen = 1 And Not TempText = "" Then
                message = "データセルに入力中です。"
                message = message & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
        End If

        ' The order Close, GlassOut, title, Show matches the Schott handler; keep the two handlers
        ' the same if either one changes.
        Catalog.Close()
        GlassOut("Hoya")
        Catalog.Text = "Hoya Glass Catalog - Refractive Index"
        Catalog.Show()
    End Sub

#End Region

End Class
