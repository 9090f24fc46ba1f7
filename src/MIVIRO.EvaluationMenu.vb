' Each handler starts one lens-evaluation command from the main form's menu. Every handler runs
' the same guards before doing any work: lens data must be open, no spreadsheet cell may still be
' mid-edit, the image-space medium must pass the air check, and DEFINI.ConfirmE must report no
' error. Only after all guards pass does a handler write its command codes into the shared
' ComAnalysis fields (RayInterFace, EvalInterFace and, for most, PlotSingleRayFlag and DefocusZ).
' It then opens the matching form or calls the matching routine, which can read those fields.
' Messages are in English when ComAnalysis.Language is "ENG" and in Japanese otherwise.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Microsoft.Win32
Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the Rout output form with no graph menu. This is the only command that resets both
    ''' interface codes to -1. It leaves PlotSingleRayFlag and DefocusZ at whatever an earlier
    ''' command set them to.
    ''' </summary>
    Public Sub ParaxialTrace_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ParaxialTrace.Click
        Dim Buf As String

        ' Only the exact string "ENG" picks the English messages. Any other value, including an
        ' empty one, falls through to the Japanese branch.
        If ComAnalysis.Language = "ENG" Then
            ' EditOpen = 0 means no lens data is loaded. A value of 1 with text still pending in
            ' TempText means a cell edit is unfinished. Any other EditOpen value, or 1 with an
            ' empty TempText, passes both tests and continues.
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data Is Not open.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "Before leaving spreadsheet cell, "
                ' Chr(13) followed by Chr(10) is a CR/LF pair, so the message box shows the
                ' instruction on a second line.
                Buf = Buf & Chr(13) & Chr(10) & "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "データセルに入力中です。"
                Buf = Buf & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If


        ' Reads column 1 of the row at index Msurf - 1, the last surface row. Because Abs is
        ' applied first, both 1 and -1 pass. For example, a value of 1.5 fails, shows the message
        ' and cancels the command.
        If Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            ' The failing cell's position is kept in ComAnalysis.LDrow and LDcol rather than in
            ' locals, so it stays readable after the handler exits. The row is the second from the
            ' bottom of the grid.
            ComAnalysis.LDrow = Lens.RowCount - 2
            ComAnalysis.LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            ' DataGridView.Item takes the column index first and the row index second. That is why
            ' LDcol comes before LDrow here.
            Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
            Exit Sub
        End If
        Dim LensError As Short = 0
        Dim Pn As Short = 0
        ' LensError starts at 0 and is read after the call. Any nonzero value ends the command
        ' silently, because no message is shown here.
        DEFINI.ConfirmE(Pn, LensError)
        If LensError <> 0 Then
            Exit Sub
        End If

        ' Command codes are written only after every guard has passed. A cancelled command
        ' therefore leaves the codes from the previous command in place.
        ComAnalysis.RayInterFace = -1
        ComAnalysis.EvalInterFace = -1

        ' The main form is disabled before Rout is shown and stays disabled after this handler
        ' returns. Menu clicks on it are blocked until something sets Enabled back to True.
        Me.Enabled = False

        ' Rout is configured before Show, so it first appears with the graph menu hidden and the
        ' Copy item visible.
        Rout.MnuGraph.Visible = False
        Rout.Copy.Visible = True
        Rout.Show()
    End Sub

    ''' <summary>
    ''' Uses the same guard sequence as the other handlers. It then opens the RayEval1 path with
    ''' code 51 in both interface fields.
    ''' </summary>
    Public Sub PSPfft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PSPfft.Click
        Dim Buf As String
        If ComAnalysis.Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data Is Not open.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "Before leaving spreadsheet cell, "
                Buf = Buf & Chr(13) & Chr(10) & "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "データセルに入力中です。"
                Buf = Buf & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        If Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            ComAnalysis.LDrow = Lens.RowCount - 2
            ComAnalysis.LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
            Exit Sub
        End If

        Dim LensError As Short = 0
        Dim Pn As Short = 0
        DEFINI.ConfirmE(Pn, LensError)
        If LensError <> 0 Then
            Exit Sub
        End If

        ' PlotSingleRayFlag and DefocusZ are cleared so that the evaluation opened next starts
        ' with no single-ray plot and zero defocus, whatever an earlier command left there.
        ComAnalysis.PlotSingleRayFlag = 0
        ComAnalysis.RayInterFace = 51
        ComAnalysis.EvalInterFace = 51
        ComAnalysis.DefocusZ = 0

        ' RayEval1Open is shared by this handler, PSPKirchhoff_Click and SpotDiagram_Click. The
        ' only difference between them is the interface code written just above the call (51, 5
        ' and 2).
        RayEval1Open()

    End Sub

    ''' <summary>
    ''' Same flow as PSPfft_Click, except that code 5 is written to both interface fields before
    ''' RayEval1Open is called.
    ''' </summary>
    Public Sub PSPKirchhoff_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PSPKirchhoff.Click
        Dim Buf As String

        If ComAnalysis.Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "Before leaving spreadsheet cell, "
                Buf = Buf & Chr(13) & Chr(10) & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "データセルに入力中です。"
                Buf = Buf & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If
        If Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            ComAnalysis.LDrow = Lens.RowCount - 2
            ComAnalysis.LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
            Exit Sub
        End If

        Dim LensError As Short = 0
        Dim Pn As Short = 0
        DEFINI.ConfirmE(Pn, LensError)
        If LensError <> 0 Then
            Exit Sub
        End If

        ' These are the same resets as in PSPfft_Click. Only the interface code differs.
        ComAnalysis.PlotSingleRayFlag = 0
        ComAnalysis.RayInterFace = 5
        ComAnalysis.EvalInterFace = 5
        ComAnalysis.DefocusZ = 0

        RayEval1Open()

    End Sub
    ''' <summary>
    ''' Opens RayEval2 at a fixed size, 600 by 480, placed 30 units right of and below the main
    ''' form's top-left corner. The main form stays enabled.
    ''' </summary>
    Public Sub RayAbeForObj_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayAbeForObj.Click
        Dim Buf As String

        If ComAnalysis.Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data Is Not open.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "Before leaving spreadsheet cell, "
                Buf = Buf & Chr(13) & Chr(10) & "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "データセルに入力中です。"
                Buf = Buf & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        If Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            ComAnalysis.LDrow = Lens.RowCount - 2
            ComAnalysis.LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
            Exit Sub
        End If

        Dim LensError As Short = 0
        Dim Pn As Short = 0
        DEFINI.ConfirmE(Pn, LensError)
        If LensError <> 0 Then
            Exit Sub
        End If

        ' This handler and RayAbeForObjGraph_Click both write code 11. They differ only in which
        ' form they then show.
        ComAnalysis.RayInterFace = 11
        ComAnalysis.EvalInterFace = 11

        ComAnalysis.PlotSingleRayFlag = 0
        ComAnalysis.DefocusZ = 0

        ' StartPosition must be Manual before Show. Without it, Windows Forms would ignore the Top
        ' and Left values set below.
        RayEval2.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        RayEval2.Top = Me.Top + 30
        RayEval2.Left = Me.Left + 30
        RayEval2.Width = 600
        RayEval2.Height = 480

        ' Show is modeless, so the handler returns straight away and the main form stays usable.
        RayEval2.Show()
    End Sub

    ''' <summary>
    ''' Opens RayEval2G, the graph form, with code 11. Its position comes from the shared offsets
    ''' OutPX and OutPY instead of the fixed 30 used for RayEval2.
    ''' </summary>
    Public Sub RayAbeForObjGraph_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayAbeForObjGraph.Click
        Dim Buf As String
        If ComAnalysis.Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "Before leaving spreadsheet cell, "
                Buf = Buf & Chr(13) & Chr(10) & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "データセルに入力中です。"
                Buf = Buf & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If
        If Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            ComAnalysis.LDrow = Lens.RowCount - 2
            ComAnalysis.LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
            Exit Sub
        End If

        Dim LensError As Short = 0
        Dim Pn As Short = 0
        DEFINI.ConfirmE(Pn, LensError)
        If LensError <> 0 Then
            Exit Sub
        End If

        ComAnalysis.RayInterFace = 11
        ComAnalysis.EvalInterFace = 11

        ComAnalysis.PlotSingleRayFlag = 0
        ComAnalysis.DefocusZ = 0

        RayEval2G.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        ' With OutPX = 40 and OutPY = 20 and the main form at Left 100, Top 50, the form opens at
        ' Left 140, Top 70.
        RayEval2G.Top = Me.Top + ComAnalysis.OutPY
        RayEval2G.Left = Me.Left + ComAnalysis.OutPX
        RayEval2G.Width = 630
        RayEval2G.Height = 320
        ' MultiComaSpot is reset to 0 just before Show, so any value left by an earlier command is
        ' overwritten before RayEval2G can read it.
        ComAnalysis.MultiComaSpot = 0
        RayEval2G.Show()

    End Sub

    ''' <summary>
    ''' Runs the full guard sequence but writes no command codes. It only places AbeDrawOption 100
    ''' to the right of and 50 below the main form and shows it.
    ''' </summary>
    Public Sub RayAbePlotCond_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayAbePlotCond.Click
        Dim Buf As String

        If ComAnalysis.Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "Before leaving spreadsheet cell, "
                Buf = Buf & Chr(13) & Chr(10) & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "データセルに入力中です。"
                Buf = Buf & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        If Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            ComAnalysis.LDrow = Lens.RowCount - 2
            ComAnalysis.LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
            Exit Sub
        End If

        Dim LensError As Short = 0
        Dim Pn As Short = 0
        DEFINI.ConfirmE(Pn, LensError)
        If LensError <> 0 Then
            Exit Sub
        End If

        ' AbeDrawOption's StartPosition is not set here. Whether these Top and Left values stick
        ' depends on how that form is configured.
        AbeDrawOption.Top = Me.Top + 50
        AbeDrawOption.Left = Me.Left + 100
        AbeDrawOption.Show()
    End Sub
    ''' <summary>
    ''' Writes code 0 to both interface fields, clears PlotSingleRayFlag and calls RayTraceOpen.
    ''' DefocusZ is left unchanged.
    ''' </summary>
    Public Sub RayTrace_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayTrace.Click
        Dim Buf As String

        If ComAnalysis.Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data Is Not open.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "Before leaving spreadsheet cell, "
                Buf = Buf & Chr(13) & Chr(10) & "press Enter-key To validate the input, Or press Esc-key To cancel the input."
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "データセルに入力中です。"
                Buf = Buf & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        If Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            ComAnalysis.LDrow = Lens.RowCount - 2
            ComAnalysis.LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
            Exit Sub
        End If

        Dim LensError As Short = 0
        Dim Pn As Short = 0
        DEFINI.ConfirmE(Pn, LensError)
        If LensError <> 0 Then
            Exit Sub
        End If


        ' These writes come after ConfirmE, so RayTraceOpen always sees 0 in both fields for this
        ' command.
        ComAnalysis.RayInterFace = 0
        ComAnalysis.EvalInterFace = 0
        ComAnalysis.PlotSingleRayFlag = 0

        RayTraceOpen()
    End Sub
    ''' <summary>
    ''' Uses the RayEval1Open path with code 2. It resets PlotSingleRayFlag and DefocusZ in the same
    ''' way as the PSP commands.
    ''' </summary>
    Public Sub SpotDiagram_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SpotDiagram.Click
        Dim Buf As String

        If ComAnalysis.Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "Before leaving spreadsheet cell, "
                Buf = Buf & Chr(13) & Chr(10) & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "データセルに入力中です。"
                Buf = Buf & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If
        If Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            ComAnalysis.LDrow = Lens.RowCount - 2
            ComAnalysis.LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
            Exit Sub
        End If

        Dim LensError As Short = 0
        Dim Pn As Short = 0
        DEFINI.ConfirmE(Pn, LensError)
        If LensError <> 0 Then
            Exit Sub
        End If

        ComAnalysis.PlotSingleRayFlag = 0
        ComAnalysis.RayInterFace = 2
        ComAnalysis.EvalInterFace = 2
        ComAnalysis.DefocusZ = 0

        RayEval1Open()
    End Sub
    ''' <summary>
    ''' Calls Seidel3 directly instead of opening a form. It writes -2 to both interface fields and
    ''' disables the main form first.
    ''' </summary>
    Public Sub Seidel3abe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Seidel3abe.Click
        Dim Buf As String

        If ComAnalysis.Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "Before leaving spreadsheet cell, "
                Buf = Buf & Chr(13) & Chr(10) & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            ElseIf DEFINI.EditOpen = 1 And "" <> DEFINI.TempText Then
                Buf = "データセルに入力中です。"
                Buf = Buf & Chr(13) & Chr(10) & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(Buf, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        If Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
            ComAnalysis.LDrow = Lens.RowCount - 2
            ComAnalysis.LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
            Exit Sub
        End If

        Dim LensError As Short = 0
        Dim Pn As Short = 0
        DEFINI.ConfirmE(Pn, LensError)
        If LensError <> 0 Then
            Exit Sub
        End If

        ComAnalysis.RayInterFace = -2   'Seidel
        ComAnalysis.EvalInterFace = -2

        ' True_Renamed is an ordinary Short local holding 1. Its name reflects that True is a
        ' reserved word and cannot be used as a variable name.
        Dim True_Renamed As Short
        Dim Msurf1 As Short
        Dim Disp As Double
        True_Renamed = 1
        ' Msurf is copied into a local Short, so the argument passed to Seidel3 is a variable
        ' separate from DEFINI.Msurf.
        Msurf1 = DEFINI.Msurf
        Disp = 1

        ' The main form is disabled before Seidel3 runs, as in ParaxialTrace_Click, and nothing in
        ' this handler enables it again afterwards.
        Me.Enabled = False

        ' The three arguments are the flag 1, the surface count copied above, and Disp = 1.
        Seidel3(True_Renamed, Msurf1, Disp)

    End Sub
End Class
