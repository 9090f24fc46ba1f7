' Menu handlers on the main form check the open lens system, then set shared state and open a
' secondary window. Every handler first rejects the request if no lens data is open or a
' spreadsheet cell is still being edited, and shows its messages in English or Japanese depending
' on the language setting. The inner-focus handler adds optical checks and then rebuilds the
' Tansaku form for an inner-component move. The three graph-report items pick a report type and
' spot mode, then all call GraphReportExe, which sets ComAnalysis flags, precomputes field ratios,
' runs SchemeCalcLongAbe and reopens GraphReport. The draw-option item sets a surface range and
' shows LensDrawOption.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each failed check shows a message and returns before any form is touched, so Tansaku is only
    ''' rebuilt for a system that passes all of them.
    ''' </summary>
    Private Sub _InnerFocus_3_Click(ByVal eventsender As System.Object, ByVal e As System.EventArgs) Handles _InnerFocus_3.Click
        Dim k As Short
        Dim xTmp2 As String
        '追加
        If ComAnalysis.Language = "ENG" Then
            ' EditOpen 0 means no lens data is loaded, and EditOpen 1 with non-empty TempText
            ' means a cell edit is still pending. VB's And evaluates both operands, which is
            ' harmless here because neither has side effects.
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And TempText <> "" Then
                xTmp2 = "Before leaving spreadsheet cell, "
                xTmp2 = xTmp2 & vbCrLf & "press Enter-key to validate the input, Or press Esc-key to cancel the input."
                MsgBox(xTmp2, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And TempText <> "" Then
                xTmp2 = "データセルに入力中です。"
                xTmp2 = xTmp2 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(xTmp2, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        ' Unregistered users are stopped here, after the edit-state checks and before any optical
        ' checks.
        If DEFINI.TrialFlag = 1 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Not available for Unregistered user.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("この機能は、未登録版では使えません。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Exit Sub
        End If

        ' Th(0) must be at least FinInf in magnitude, so the object is treated as infinitely
        ' distant. A value exactly equal to FinInf passes because the test is strictly less than.
        If Math.Abs(DEFINI.Th(0)) < FinInf Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Not available for the lens with finite ( <" & FinInfStr & ") object distance.", MsgBoxStyle.Critical, DEFINI.AppName)

            Else
                MsgBox("この機能は物体距離が無限遠（≧ " & FinInfStr & "）の系に対して適用されます。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Exit Sub
        End If

        ' A nonzero result from CheckReflect over surfaces 1 to Msurf-1 means the system contains
        ' a reflective surface.
        If CheckReflect(1, Msurf - 1) <> 0 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Not available for the lens including the reflective surface.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("反射面を含む系には適用できません", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        Dim Sflg As Short = 0

        ' The scan stops at the first surface whose iSolvCv entry is nonzero, and that one surface
        ' is enough to refuse the move.
        For k = 1 To Msurf - 1
            If iSolvCv(k) <> 0 Then
                Sflg = 1
                Exit For
            End If
        Next

        If Sflg <> 0 Then
            If ComAnalysis.Language = "ENG" Then
                xTmp2 = "Not available for the lens including the 'Curvature Solve' surface. "
                xTmp2 = xTmp2 & vbCrLf & "Remove the solve specification."
            Else
                xTmp2 = "曲率半径の角度ソルブ指定面を含む系には適用できません。"
                xTmp2 = xTmp2 & vbCrLf & "ソルブ指定は解除してください。"
            End If
            MsgBox(xTmp2, MsgBoxStyle.Critical, DEFINI.AppName)
            Exit Sub
        End If

        ' The image-space index must be exactly 1.0 in magnitude, because the comparison uses
        ' exact float equality; a stored value of 1.0001 is rejected. LDrow and LDcol are set
        ' before the message so that CurrentCell can move to column 4 of the second-to-last row,
        ' where the user can correct the value.
        If Math.Abs(DEFINI.Rn(Msurf - 1, 1)) <> 1.0# Then
            LDrow = Lens.RowCount - 2 : LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)
            Exit Sub
        End If
        '像側が空気

        '2012/02/05
        Dim xErflag, xK As Short
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        xErflag = 0 : xK = 0
        ' ConfirmE runs under a wait cursor. Any nonzero xErflag ends the handler here without a
        ' message of its own.
        Call ConfirmE(xK, xErflag)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        If xErflag <> 0 Then Exit Sub

        Mokuteki = 4
        ' With VB default form instances, using Tansaku after Close yields a fresh instance. The
        ' English captions set next therefore apply to the form that Show then displays.
        Hyouji.Close()
        Tansaku.Close()
        'メニュー関係
        If ComAnalysis.Language = "ENG" Then
            Tansaku.ExeCute.Text = "Execute"
            Tansaku.TansakuCancell.Text = "Cancel"
            Tansaku.HelpButton.Text = "Help[F1]"
            Tansaku.MemoShokika.Text = "Clear Memory"
            Tansaku.MemoryHozon.Text = "Save to Memory"
            Tansaku.MemoryHyouji.Text = "Display Memory"
        End If

        Tansaku.Show()
        ' ThTemp is cleared for indexes 0 through Msurf inclusive, which is Msurf+1 entries.
        For k = 0 To Msurf
            DEFINI.ThTemp(k) = 0
        Next
        If ComAnalysis.Language = "ENG" Then
            Tansaku.Text = "Inner Lens Move for finite conjugate"
        Else
            Tansaku.Text = "近距離補正（内部移動）"
        End If
        ' Pressing F1 on Tansaku opens help by topic id rather than by keyword search.
        Tansaku.HelpProvider1.SetHelpNavigator(Tansaku, HelpNavigator.TopicId)
        Tansaku.HelpProvider1.SetHelpKeyword(Tansaku, "15000")

        ' Controls are looked up by name. A name the form lacks returns Nothing, and setting a
        ' property on it then throws.
        Tansaku.Controls("Head").Visible = True
        If ComAnalysis.Language = "ENG" Then
            Tansaku.Controls("Head").Text = "This function explores the position of the indicated inner component to bring the given Object-Image distance retaining overall length and image distance."
        Else
            Tansaku.Controls("Head").Text = "内部レンズ群を移動します。全系の全厚と無限共役時の像点距離は保持して、" & vbCrLf & "指定の物像間距離になる位置を探します。"
        End If
        Tansaku.Controls("FocusLabel").Visible = True
        If ComAnalysis.Language = "ENG" Then
            Tansaku.FocusLabel.Text = "Indicate the inner component to move."
        Else
            Tansaku.Controls("FocusLabel").Text = "移動する内部レンズ群を指定してください"
        End If
        ' The focus-number input is hidden and disabled. The two surface-number inputs are enabled
        ' so that the first and last surfaces of the moving group can be entered.
        Tansaku.Controls("FcsNbr").Visible = False
        Tansaku.Controls("FcsNbr").Enabled = False
        Tansaku.Controls("BariLabel").Visible = True
        If ComAnalysis.Language = "ENG" Then
            Tansaku.BariLabel.Text = "First surf number"
        Else
            Tansaku.Controls("BariLabel").Text = "開始面番号"
        End If
        Tansaku.Controls("BariNbr").Visible = True
        Tansaku.Controls("BariNbr").Enabled = True
        Dim xxxTmp As Object = "     "
        Tansaku.Controls("CompeLabel").Visible = True
        If ComAnalysis.Language = "ENG" Then
            Tansaku.CompeLabel.Text = "Last surf number"
        Else
            Tansaku.Controls("CompeLabel").Text = "最終面番号"
        End If
        Tansaku.Controls("CompeNbr").Visible = True
        Tansaku.Controls("CompeNbr").Enabled = True
        Dim xxxTmp1 As Object = "     "
        Tansaku.Controls("ObjLabel").Visible = False
        Tansaku.Controls("ObjGiven").Visible = False
        Tansaku.Controls("ObjGiven").Enabled = False
        ' The stored values behind the hidden object and back-focus inputs are set to 0 at the
        ' same time as those inputs are hidden.
        DEFINI.ObjGivenV = 0 : Tansaku.Controls("ObjComment").Visible = False
        Tansaku.Controls("DefocusLabel").Visible = True
        If ComAnalysis.Language = "ENG" Then
            Tansaku.Controls("DefocusLabel").Text = "Indicate Object-Image Dist (Image dist in Infinite Conjugate is maintained)"
        Else
            Tansaku.Controls("DefocusLabel").Text = "物像間距離を指定して下さい（無限共役の像点距離を保存）"
        End If
        Tansaku.Controls("BfGiven").Visible = False
        Tansaku.Controls("BfGiven").Enabled = False
        DEFINI.BfGivenV = 0 : Tansaku.Controls("DefocusComment").Visible = False
        Tansaku.Controls("ZtargetLabel").Visible = False
        ' Ztarget is shown while its own label stays hidden, so the DefocusLabel text set above
        ' acts as its prompt for the object-image distance.
        Tansaku.Controls("Ztarget").Visible = True
        Tansaku.Controls("Ztarget").Enabled = True
        Tansaku.Controls("MokuhyoComment").Visible = False
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default


    End Sub


    'MAR.04/2007 ～GRT 2003
    Private Sub GraphReportExe(ByRef Gtype As Short, ByRef Erflag As Short)

        ' Erflag is reset first, so a caller reads 1 only when one of the checks below sets it.
        ' The three drawing flags are also cleared before the report type is chosen.
        Erflag = 0
        ComAnalysis.AbeDrawG1Flag = 0
        ComAnalysis.AbeDrawG2Flag = 0
        ComAnalysis.GraphReportFlag = 0
        ' Gtype 1, 2 and 3 are copied into GraphReportFlag, and any other value leaves it at 0.
        ' The callers pass 1 for fan/spot, 2 for spot/MTF and 3 for fan/MTF.
        If Gtype = 1 Then
            ComAnalysis.GraphReportFlag = 1
        ElseIf Gtype = 2 Then
            ComAnalysis.GraphReportFlag = 2
        ElseIf Gtype = 3 Then
            ComAnalysis.GraphReportFlag = 3
        End If

        Dim xTmp2 As String

        If ComAnalysis.Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Erflag = 1
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And TempText <> "" Then
                xTmp2 = "Before leaving spreadsheet cell, "
                xTmp2 = xTmp2 & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(xTmp2, MsgBoxStyle.Critical, DEFINI.AppName)
                Erflag = 1
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Erflag = 1
                Exit Sub
            End If

            If DEFINI.EditOpen = 1 And TempText <> "" Then
                xTmp2 = "データセルに入力中です。"
                xTmp2 = xTmp2 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(xTmp2, MsgBoxStyle.Critical, DEFINI.AppName)
                Erflag = 1
                Exit Sub
            End If
        End If


        ' The entrance pupil lies on the object surface when Th(0)+EntPupil is within 1e-6 of
        ' zero, for example Th(0)=-10 with EntPupil=10. SCY1 is cleared before returning.
        If Math.Abs(DEFINI.Th(0) + ComAnalysis.EntPupil) <= 0.000001 Then
            If ComAnalysis.Language = "ENG" Then
                xTmp2 = "Stop position is inappropriate."
                xTmp2 = xTmp2 & vbCrLf & "Entrance pupil position is same with object surface."
            Else
                xTmp2 = "絞り面の指定が不適切です"
                xTmp2 = xTmp2 & vbCrLf & "入射瞳が物体面に重なります"
            End If
            MsgBox(xTmp2, MsgBoxStyle.Critical, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0# : Erflag = 1
            Exit Sub

        End If

        Dim k, Erflag2 As Short
        Erflag2 = 0 : k = 0
        Call ConfirmE(k, Erflag2)
        If Erflag2 <> 0 Then Exit Sub '2012/02/05

        ComAnalysis.LenEPplot = 0
        ComAnalysis.LenDummyPlot = 0

        ' This is the same air-in-image-space rule as the inner-focus handler, but here it also
        ' sets Erflag.
        If Math.Abs(DEFINI.Rn(Msurf - 1, 1)) <> 1.0# Then
            LDrow = Lens.RowCount - 2 : LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
            End If
            Lens.CurrentCell = Lens(LDcol, LDrow)
            Erflag = 1
            Exit Sub
        End If
        '像側が空気

        ComAnalysis.DefocusZ = 0#
        Dim m As Short
        ' Field-height ratios are rebuilt only when ray aiming is on and the object distance is at
        ' least 1e8. The field angle FANG*PLObjY(m) is in degrees and must be under 90, and the
        ' first bad field point exits, leaving earlier entries already written.
        For m = 1 To PLObjNbr
            If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 100000000.0# Then
                Dim TanHz As Double
                TanHz = ComAnalysis.FANG * PLObjY(m)
                If Math.Abs(TanHz) >= 90.0# Then
                    If ComAnalysis.Language = "ENG" Then
                        MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    Else
                        MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    End If
                    Erflag = 1
                    Exit Sub
                End If
                ' The ratio is tan(angle)/tan(FANG) after converting degrees to radians. For
                ' example, FANG=20 and PLObjY=0.5 give 10 degrees, and tan10/tan20 is about
                ' 0.1763/0.3640, or roughly 0.484 rather than the linear 0.5.
                TanHz = Math.Tan(TanHz * 3.14159265358979 / 180.0#) / Math.Tan(ComAnalysis.FANG * 3.14159265358979 / 180.0#)
                ComAnalysis.TempObjHtRates(m) = TanHz
            End If
        Next m

        ' RayInterFace and EvalInterFace are both set to 12, single-ray plotting is turned off and
        ' defocus is zeroed before the aberration calculation runs.
        ComAnalysis.RayInterFace = 11 + 1 '2012/02/05 11->12
        ComAnalysis.EvalInterFace = 11 + 1 '2012/02/05 11->12
        ComAnalysis.PlotSingleRayFlag = 0
        ComAnalysis.DefocusZ = 0.0#
        'INTER
        Call SchemeCalcLongAbe()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' GraphReport is closed and shown again so that a fresh instance is built. AddOwnedForm
        ' makes this form its owner, so it stays in front of this form and is minimized and closed
        ' along with it.
        GraphReport.Close()
        GraphReport.Show()
        AddOwnedForm(GraphReport)
        GraphReport.Focus()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default


    End Sub

    ''' <summary>
    ''' Fan/spot report, Gtype 1 with MultiComaSpot 1. Unlike the two MTF items, this handler has no
    ''' registration check.
    ''' </summary>
    Private Sub Mnu_GraphFanSpd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu_GraphFanSpd.Click
        Dim Gtype As Short
        Dim Erflag As Short
        Gtype = 1

        MultiComaSpot = 1 '1:Coma-Spot 0:Spot Diagram
        ' The run counter is increased before GraphReportExe validates anything, so rejected
        ' attempts are counted too.
        ComAnalysis.GraphReportExeCount = ComAnalysis.GraphReportExeCount + 1

        Call GraphReportExe(Gtype, Erflag)
    End Sub

    Private Sub DrawOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawOption.Click
        Dim xTmp2 As String
        If Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And TempText <> "" Then
                xTmp2 = "Before leaving spreadsheet cell, "
                xTmp2 = xTmp2 & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(xTmp2, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And TempText <> "" Then
                xTmp2 = "データセルに入力中です。"
                xTmp2 = xTmp2 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(xTmp2, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        ' These flags are cleared so that the lens-draw window is opened as a call from standard
        ' output rather than from CAD output.
        ComAnalysis.GraphReportFlag = 0
        ComAnalysis.GraphReportLensFlag = 0
        ComAnalysis.LensDrawCallFlag = 0 'REPO 2003 0:lens draw option call from standard output 1: call from cad output

        ' LensDrawOption is placed at an offset of OutLCX and OutLCY from this form's top-left
        ' corner.
        LensDrawOption.Left = Me.Left + ComAnalysis.OutLCX
        LensDrawOption.Top = Me.Top + ComAnalysis.OutLCY
        ' The drawn surface range defaults to the full system, surface 1 through Msurf-1.
        ComAnalysis.LenStaSurf = 1
        ComAnalysis.LenEndSurf = Msurf - 1  '2007/03/27 2->1

        LensDrawOption.Show()

    End Sub

    Private Sub Mnu_GraphFanMtf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu_GraphFanMtf.Click
        Dim Gtype As Short, Erflag As Short

        ' A temporary TopMost form is used as the message box owner so that the box appears above
        ' other windows. The Using block disposes it once the box is closed.
        If TrialFlag = 1 Then
            Using topForm As New Form
                topForm.TopMost = True
                If ComAnalysis.Language = "ENG" Then
                    System.Windows.Forms.MessageBox.Show(topForm, "Not available for Unregistered user")
                Else
                    System.Windows.Forms.MessageBox.Show(topForm, "この機能は、未登録版では使えません。")
                End If
            End Using
            Exit Sub
        End If

        ' Fan/MTF report, Gtype 3 with coma-spot mode, counted in GraphReportExeCount like the
        ' fan/spot item.
        Gtype = 3
        Erflag = 0

        MultiComaSpot = 1  '1:Coma-Spot 0:Spot Diagram
        ComAnalysis.GraphReportExeCount = ComAnalysis.GraphReportExeCount + 1
        ComAnalysis.GRMMTF = ComAnalysis.GRMMTF
        ' GRMMTF 0 selects the FFT method, and any other value selects the direct method.
        If ComAnalysis.GRMMTF = 0 Then
            ComAnalysis.FftDirectFlag = 0 'FFT
        Else
            ComAnalysis.FftDirectFlag = 1 'Direct
        End If

        Call GraphReportExe(Gtype, Erflag)

    End Sub

    Private Sub ParaxLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParaxLabel.Click
    End Sub


    ''' <summary>
    ''' Spot/MTF report, Gtype 2 with MultiComaSpot 0. Unlike the other two report items, it does
    ''' not increase GraphReportExeCount.
    ''' </summary>
    Private Sub Mnu_GraphSpdMtf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu_GraphSpdMtf.Click
        Dim Gtype As Short, Erflag As Short
        If TrialFlag = 1 Then
            Using topForm As New Form
                topForm.TopMost = True
                If ComAnalysis.Language = "ENG" Then
                    System.Windows.Forms.MessageBox.Show(topForm, "Not available for Unregistered user.")
                Else
                    System.Windows.Forms.MessageBox.Show(topForm, "この機能は、未登録版では使えません。")
                End If
            End Using
            Exit Sub
        End If

        Gtype = 2
        Erflag = 0
        MultiComaSpot = 0 '1:Coma-Spot 0:Spot Diagram
        ComAnalysis.GRMMTF = ComAnalysis.GRMMTF

        If ComAnalysis.GRMMTF = 0 Then
            ComAnalysis.FftDirectFlag = 0 'FFT
        Else
            ComAnalysis.FftDirectFlag = 1 'Direct
        End If

        Call GraphReportExe(Gtype, Erflag)

    End Sub
End Class
