' Handles the main form's menu commands that load one glass vendor's data into the catalog window
' or start a spot-diagram, MTF or PSF analysis. Every analysis handler works in the same order. It
' refuses when no lens data is open or a grid cell edit is pending, and refuses when the last
' medium entry does not have magnitude 1. It then lets DEFINI.ConfirmE veto the run, sets shared
' mode fields and opens an evaluation window. The window opened last reads whatever RayInterFace,
' EvalInterFace, FFT2flag, FftDirectFlag, iCheckOPD, DefocusZ and PlotSingleRayFlag hold at that
' moment, so each handler must assign them before that call. Messages are in English only when
' Language equals "ENG"; any other value gives the Japanese text.
Option Strict Off
Option Explicit On

Imports System.Resources


Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the Catalog form with one vendor's glass data. Only the open-data and pending-edit
    ''' guards apply here: there is no image-medium check and no ConfirmE call, because nothing is
    ''' traced.
    ''' </summary>
    Private Sub HIKARIctlg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HIKARIctlg.Click
        Dim s As String

        If Language = "ENG" Then
            ' EditOpen 0 stops every guarded handler. Only the value 1 is tested for a pending
            ' edit, so an EditOpen value other than 0 or 1 passes both checks.
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not open.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            ' A non-empty TempText while EditOpen is 1 counts as an uncommitted cell entry, and
            ' the user must commit or cancel it before any command here runs.
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "Before leaving spreadsheet cell, "
                s = s & vbCrLf & "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "データセルに入力中です。"
                s = s & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        ' The catalog is closed before GlassOut runs, so a catalog already on screen is taken down
        ' first and then shown again with the newly loaded data and title.
        Catalog.Close()

        ' The vendor string passed to GlassOut is the only thing that picks which data is loaded;
        ' the title set next must be kept in step with it by hand.
        GlassOut("Hikari")
        'load Hikari Glass data at the Catalog form
        Catalog.Text = "Hikari Glass Catalog - Refractive Index"
        Catalog.Show()

    End Sub


    ''' <summary>
    ''' Identical to the Hikari handler except for the vendor string given to GlassOut and the
    ''' window title.
    ''' </summary>
    Private Sub SumitaCtlg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SumitaCtlg.Click
        Dim s As String

        If Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not open.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "Before leaving spreadsheet cell, "
                s = s & vbCrLf & "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "データセルに入力中です。"
                s = s & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        Catalog.Close()

        GlassOut("Sumita")
        'load Sumita Glass data at the Catalog form
        Catalog.Text = "Sumita Glass Catalog - Refractive Index"
        Catalog.Show()

    End Sub


    ''' <summary>
    ''' Identical to the Hikari handler except for the vendor string given to GlassOut and the
    ''' window title.
    ''' </summary>
    Private Sub OHARActlg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OHARActlg.Click
        Dim s As String

        If Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not open.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "Before leaving spreadsheet cell, "
                s = s & vbCrLf & "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "データセルに入力中です。"
                s = s & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        Catalog.Close()

        GlassOut("Ohara")
        'load Ohara Glass data at the Catalog form
        Catalog.Text = "Ohara Glass Catalog - Refractive Index"
        Catalog.Show()


    End Sub

    ''' <summary>
    ''' Opens a single spot-diagram evaluation through RayEval1Open. The handler runs the full guard
    ''' chain, then the image-medium check, then ConfirmE, then sets the mode fields.
    ''' </summary>
    Private Sub SingleSpot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SingleSpot.Click
        Dim s As String
        If Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And (DEFINI.TempText <> "") Then
                s = "Before leaving spreadsheet cell, "
                s = s & vbCrLf & "press Enter-key To validate the input, or press Esc-key To cancel the input."
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "データセルに入力中です。"
                s = s & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        ' The entry of Rn at row Msurf - 1, column 1 must have absolute value exactly 1. For
        ' example 1 and -1 pass, while 1.5 or 1.0003 are rejected because the comparison is exact.
        If Math.Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            ' Before returning, the grid cursor is moved to column 4 of the row at RowCount - 2,
            ' so the user lands on that cell to correct it.
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)

            Exit Sub

        End If
        ' nextsurface is passed to ConfirmE as 0 in every handler; only ConfirmError is read back.
        Dim ConfirmError As Short = 0
        Dim nextsurface As Short = 0

        ' ConfirmE reports back through ConfirmError. Zero lets the analysis go on, and any other
        ' value cancels it before any flag below is changed.
        DEFINI.ConfirmE(nextsurface, ConfirmError)

        If ConfirmError <> 0 Then Exit Sub

        'plot spot diagram at an object point
        PlotSingleRayFlag = 0
        ' RayInterFace and EvalInterFace always get the same code in this file: 2 for spot
        ' diagrams, 7 for MTF and 51 for PSF.
        RayInterFace = 2
        EvalInterFace = 2
        ' DefocusZ is reset to 0 on every launch, so a defocus left from an earlier run does not
        ' carry into this one.
        DefocusZ = 0
        ' RayEval1Open reads the mode fields assigned just above, so any new mode field must be
        ' set before this call.
        RayEval1Open()
    End Sub

    ''' <summary>
    ''' Like SingleSpot, but it opens RayEval2G as a modal dialog with MultiComaSpot set to 1
    ''' instead of going through RayEval1Open.
    ''' </summary>
    Private Sub MultipleSpot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MultipleSpot.Click
        Dim s As String
        If Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And (DEFINI.TempText <> "") Then
                s = "Before leaving spreadsheet cell, "
                s = s & vbCrLf & "press Enter-key To validate the input, or press Esc-key To cancel the input."
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "データセルに入力中です。"
                s = s & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If


        If Math.Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)

            Exit Sub
        End If

        Dim ConfirmError As Short = 0
        Dim nextsurface As Short = 0

        DEFINI.ConfirmE(nextsurface, ConfirmError)

        If ConfirmError <> 0 Then Exit Sub
        'Exec image analysis 
        RayInterFace = 2
        EvalInterFace = 2
        PlotSingleRayFlag = 0
        DefocusZ = 0
        ' A Manual start position is needed for the Top and Left values below to take effect. The
        ' dialog opens 30 pixels right of and below this form's corner, at a fixed 630 by 320
        ' size.
        RayEval2G.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        RayEval2G.Top = Me.Top + 30
        RayEval2G.Left = Me.Left + 30
        RayEval2G.Width = 630
        RayEval2G.Height = 320
        ' MultiComaSpot is set to 1 here; no handler in this file sets it back, so it keeps that
        ' value after the dialog closes.
        MultiComaSpot = 1
        ' ShowDialog blocks until the dialog is closed, so this handler returns only after the
        ' user dismisses it.
        RayEval2G.ShowDialog()

    End Sub

    ''' <summary>
    ''' Has no guards of its own. It dispatches on GRMMTF: 0 calls U_FFT_PSF, and any other value
    ''' calls U_Direct_PSF.
    ''' </summary>
    Private Sub PSF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PSF.Click
        If GRMMTF = 0 Then
            U_FFT_PSF()
        Else
            U_Direct_PSF()
        End If
    End Sub

    ''' <summary>
    ''' Starts the FFT-based MTF evaluation with mode code 7. This handler has no trial-user check,
    ''' unlike Direct_Mtf.
    ''' </summary>
    Private Sub FFT_MTF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FFT_Mtf.Click
        Dim s As String
        If Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "Before leaving spreadsheet cell, "
                s = s & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "データセルに入力中です。"
                s = s & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If
        If Math.Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)

            Exit Sub

        End If
        Dim ConfirmError As Short = 0
        Dim nextsurface As Short = 0

        DEFINI.ConfirmE(nextsurface, ConfirmError)
        If ConfirmError <> 0 Then Exit Sub

        PlotSingleRayFlag = 0
        RayInterFace = 7
        EvalInterFace = 7
        ' The FFT handlers set FFT2flag 1 and FftDirectFlag 0, and the direct handlers set the
        ' reverse pair. Each handler writes both flags, so the choice never depends on the
        ' previous run.
        FFT2flag = 1
        FftDirectFlag = 0
        ' iCheckOPD is set to 2 only by the two MTF handlers; the PSF and spot handlers leave it
        ' at whatever an earlier run assigned.
        iCheckOPD = 2
        DefocusZ = 0
        RayEval1Open()

    End Sub

    ''' <summary>
    ''' Same flow as FFT_MTF_Click with the flag pair reversed. It also adds the trial-user check
    ''' after the edit guards and before the image-medium check.
    ''' </summary>
    Private Sub Direct_Mtf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Direct_Mtf.Click
        Dim s As String
        If Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "Before leaving spreadsheet cell, "
                s = s & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "データセルに入力中です。"
                s = s & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If
        ' TrialFlag 1 ends the handler before the image-medium check, so a trial user whose medium
        ' is also wrong sees only this message and the grid cursor is not moved.
        If DEFINI.TrialFlag = 1 Then
            If Language = "ENG" Then
                MsgBox("Not available for Unregistered user.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Exit Sub
        End If

        If Math.Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)

            Exit Sub

        End If
        Dim ConfirmError As Short = 0
        Dim nextsurface As Short = 0

        DEFINI.ConfirmE(nextsurface, ConfirmError)
        If ConfirmError <> 0 Then Exit Sub

        PlotSingleRayFlag = 0
        RayInterFace = 7
        EvalInterFace = 7
        ' Direct mode: FFT2flag 0 with FftDirectFlag 1. The mode code stays 7, the same as the FFT
        ' variant.
        FFT2flag = 0
        FftDirectFlag = 1
        iCheckOPD = 2
        DefocusZ = 0
        RayEval1Open()
    End Sub

    ''' <summary>
    ''' Launches the direct PSF evaluation with mode code 51. It includes the trial-user check and
    ''' never assigns iCheckOPD.
    ''' </summary>
    Private Sub Direct_Psf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Direct_Psf.Click
        Dim s As String
        If Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "Before leaving spreadsheet cell, "
                s = s & vbCrLf & "press Enter-key To validate the input, or press Esc-key To cancel the input."
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "データセルに入力中です。"
                s = s & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If
        If DEFINI.TrialFlag = 1 Then
            If Language = "ENG" Then
                MsgBox("Not available for Unregistered user.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Exit Sub
        End If

        ' The image-medium check is the same exact test on Rn as in the spot and MTF handlers,
        ' with the same cursor move to column 4 of row RowCount - 2.
        If Math.Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)

            Exit Sub

        End If
        Dim ConfirmError As Short = 0
        Dim nextsurface As Short = 0

        DEFINI.ConfirmE(nextsurface, ConfirmError)
        If ConfirmError <> 0 Then Exit Sub

        PlotSingleRayFlag = 0
        ' Code 51 is shared by both PSF handlers; only the FFT2flag and FftDirectFlag pair tells
        ' them apart.
        RayInterFace = 51
        EvalInterFace = 51
        FFT2flag = 0
        FftDirectFlag = 1
        DefocusZ = 0
        RayEval1Open()
    End Sub

    ''' <summary>
    ''' FFT counterpart of Direct_Psf_Click. It has no trial-user check, so unregistered users can
    ''' still reach a PSF through this path.
    ''' </summary>
    Private Sub Fft_Psf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fft_Psf.Click
        Dim s As String
        If Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "Before leaving spreadsheet cell, "
                s = s & vbCrLf & "press Enter-key To validate the input, or press Esc-key To cancel the input."
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                s = "データセルに入力中です。"
                s = s & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(s, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        If Math.Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            LDrow = Lens.RowCount - 2
            LDcol = 4
            If Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)

            Exit Sub

        End If

        Dim ConfirmError As Short = 0
        Dim nextsurface As Short = 0

        DEFINI.ConfirmE(nextsurface, ConfirmError)
        If ConfirmError <> 0 Then Exit Sub

        ' PlotSingleRayFlag is set to 0 by every analysis handler here before opening the
        ' evaluation window.
        PlotSingleRayFlag = 0
        RayInterFace = 51
        EvalInterFace = 51
        FFT2flag = 1
        FftDirectFlag = 0
        DefocusZ = 0
        ' RayEval1Open reads mode code 51 with FFT2flag 1 and FftDirectFlag 0, which is the FFT
        ' PSF configuration.
        RayEval1Open()
    End Sub
End Class
