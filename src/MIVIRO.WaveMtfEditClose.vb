' Event handlers on the main form for its lens editor: launching the calculator, starting two
' wavefront-MTF evaluations, opening the lens-drawing condition window and closing the editor.
' Every handler except the calculator first checks DEFINI.EditOpen (0 means no lens data is open).
' All of them refuse to act while DEFINI.TempText holds an unfinished cell entry. The two MTF
' handlers then require an air image space and call DEFINI.ConfirmE. Only then do they set the
' shared ComAnalysis fields and call RayEval1Open. Closing the editor either hides every editor
' control and resets the shared edit state, or hands off to a save routine.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "

#End Region 

	''' <summary>
	''' Opens the system calculator as a separate process; the Shell return value in P is not used
	''' afterwards.
	''' </summary>
	Public Sub Dentaku_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dentaku.Click
		Dim Index As Short = Dentaku.GetIndex(eventSender)
		Dim P As Object
		
		' Only the unfinished-entry guard is applied here, so the calculator can be opened even
		' when no lens data is loaded.
		If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
			Dim Ans0 As String
			If ComAnalysis.Language = "ENG" Then
				Ans0 = "Before leaving spreadsheet cell, "
				Ans0 = Ans0 & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input." '** Translated 150110
			Else
				Ans0 = "データセルに入力中です。"
				Ans0 = Ans0 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ " '** Translated 150110
			End If
			MsgBox(Ans0, MsgBoxStyle.Critical, DEFINI.AppName)
			Exit Sub
		End If
		P = Shell("Calc.exe", AppWinStyle.NormalFocus)
	End Sub

	''' <summary>
	''' Starts the wavefront MTF evaluation that uses interface code 61; apart from that code it
	''' matches DMTFkirchhoff_Click step for step.
	''' </summary>
	Public Sub DMTFfft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DMTFfft.Click
		
		Dim Ans0 As String
		If ComAnalysis.Language = "ENG" Then
			' EditOpen = 0 is tested first, so the unfinished-entry message only appears when data
			' is actually open.
			If DEFINI.EditOpen = 0 Then
				MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName) '** Translated 150110
				Exit Sub
			End If
			If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
				Ans0 = "Before leaving spreadsheet cell, "
				Ans0 = Ans0 & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input." '** Translated 150110
				MsgBox(Ans0, MsgBoxStyle.Critical, DEFINI.AppName)
				Exit Sub
			End If
		Else
			If DEFINI.EditOpen = 0 Then
				MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
				Exit Sub
			End If
			If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
				Ans0 = "データセルに入力中です。"
				Ans0 = Ans0 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ " '** Translated 150110
				MsgBox(Ans0, MsgBoxStyle.Critical, DEFINI.AppName)
				Exit Sub
			End If
		End If
		' Rn(Msurf - 1, 1) is the value tested for the last medium before the image; Abs lets both
		' 1 and -1 pass, while a value such as 1.5 fails and the evaluation is refused.
		If System.Math.Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
			' Before the message, the grid cursor is moved to column 4 of the second-to-last row
			' so the user lands on the cell to change.
			ComAnalysis.LDrow = Lens.RowCount - 2
			ComAnalysis.LDcol = 4
			If ComAnalysis.Language = "ENG" Then
				MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName) '** Translated 150110
			Else
				MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
			End If
			Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
			Exit Sub
		End If
		
		Dim Mesg_Renamed As Short = 0
        Dim Dammy As Short = 0
        ' ConfirmE runs after the input checks; if it leaves Mesg_Renamed nonzero, the evaluation
        ' is abandoned before any ComAnalysis field is changed.
        DEFINI.ConfirmE(Dammy, Mesg_Renamed)
		If Mesg_Renamed Then Exit Sub
		
		' PlotSingleRayFlag and DefocusZ are reset to 0 on each launch, so values left by an
		' earlier run are not reused.
		ComAnalysis.PlotSingleRayFlag = 0
		ComAnalysis.RayInterFace = 61 ' Not used in Ray Eval
		ComAnalysis.EvalInterFace = 61 ' Not used in Ray Eval
		ComAnalysis.DefocusZ = 0 ' Not used in Ray Eval
		' RayEval1Open is the common entry point for both MTF menu items; they are told apart only
		' by the interface values set just above.
		RayEval1Open()

	End Sub
	''' <summary>
	''' Same guards and launch sequence as DMTFfft_Click, but with interface code 6.
	''' </summary>
	Public Sub DMTFkirchhoff_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DMTFkirchhoff.Click
		
		Dim Ans0 As String
		If ComAnalysis.Language = "ENG" Then
			If DEFINI.EditOpen = 0 Then
				MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName) '** Translated 150110
				Exit Sub
			End If
			If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
				Ans0 = "Before leaving spreadsheet cell, "
				Ans0 = Ans0 & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input." '** Translated 150110
				MsgBox(Ans0, MsgBoxStyle.Critical, DEFINI.AppName)
				Exit Sub
			End If
		Else
			If DEFINI.EditOpen = 0 Then
				MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
				Exit Sub
			End If
			If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
				Ans0 = "データセルに入力中です。"
				Ans0 = Ans0 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ " '** Translated 150110
				MsgBox(Ans0, MsgBoxStyle.Critical, DEFINI.AppName)
				Exit Sub
			End If
		End If
		If System.Math.Abs(DEFINI.Rn(DEFINI.Msurf - 1, 1)) <> 1 Then
			
			ComAnalysis.LDrow = Lens.RowCount - 2
			ComAnalysis.LDcol = 4
			If ComAnalysis.Language = "ENG" Then
				MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, DEFINI.AppName) '** Translated 150110
			Else
				MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, DEFINI.AppName)
			End If
			Lens.CurrentCell = Lens.Item(ComAnalysis.LDcol, ComAnalysis.LDrow)
			Exit Sub
		End If
		
		Dim Mesg_Renamed As Short = 0
        Dim Dammy As Short = 0
        DEFINI.ConfirmE(Dammy, Mesg_Renamed)
		If Mesg_Renamed Then Exit Sub
		
		ComAnalysis.PlotSingleRayFlag = 0
		ComAnalysis.RayInterFace = 6 ' Not used in Ray Eval
		ComAnalysis.EvalInterFace = 6 ' Not used in Ray Eval
		ComAnalysis.DefocusZ = 0 ' Not used in Ray Eval
		RayEval1Open() ' call up Ray Eval.frm
	End Sub
	
	''' <summary>
	''' Opens the lens-drawing condition window after the same open-data and unfinished-entry guards
	''' as the MTF handlers.
	''' </summary>
	Public Sub DrawCondition_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DrawCondition.Click
        Dim Ans0 As String
        If ComAnalysis.Language = "ENG" Then
            If DEFINI.EditOpen = 0 Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, DEFINI.AppName) '** Translated 150109
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                Ans0 = "Before leaving spreadsheet cell, "
                Ans0 = Ans0 & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input." '** Translated 150109
                MsgBox(Ans0, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        Else
            If DEFINI.EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
            If DEFINI.EditOpen = 1 And DEFINI.TempText <> "" Then
                Ans0 = "データセルに入力中です。"
                Ans0 = Ans0 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ " '** Translated 150110
                MsgBox(Ans0, MsgBoxStyle.Critical, DEFINI.AppName)
                Exit Sub
            End If
        End If

        ' The window is placed at a fixed offset (OutLCX, OutLCY) from this form's top-left
        ' corner, so it follows the main form wherever it has been moved.
        LensDrawCondition.Left = Me.Left + ComAnalysis.OutLCX
        LensDrawCondition.Top = Me.Top + ComAnalysis.OutLCY
        LensDrawCondition.Show()

    End Sub
    ''' <summary>
    ''' Closes the lens editor; an unfinished cell entry takes priority, then an empty editor is
    ''' simply torn down, otherwise the user is asked whether to save.
    ''' </summary>
    Private Sub EditClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EditClose.Click
        Dim Ans As String = ""
        ' Clearing the current cell first means the next line can set the pending cell again and
        ' have the selection move there.
        Lens.CurrentCell = Nothing
        If DEFINI.TempText <> "" Then ' 入力中のセルがある場合は、そちらにフォーカスを
            ' The cell being typed into is reselected so the user can finish or cancel it with
            ' Enter or Esc; nothing is closed in this case.
            Lens.CurrentCell = Lens.Item(DEFINI.TempCol, DEFINI.TempRow)
        Else
            ' An invisible grid means nothing is displayed, so the editor is reset without asking
            ' to save.
            If Lens.Visible = False Then ' データを新規表示していないので Closeボタンをクリック
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("No Lens in Lens Editor.", 0, DEFINI.AppName) '** Translated 150110
                Else
                    MsgBox("表示データがありません。", 0, DEFINI.AppName)
                End If
                ' EditOpen and NewDataFlag go back to 0 so the other handlers treat the editor as
                ' closed.
                DEFINI.EditOpen = 0
                DEFINI.NewDataFlag = 0
                Kakunin.Visible = False
                Me.Controls("LensListButton").Visible = False
                Me.Controls("EditorComment").Visible = False
                Me.Controls("EditLabel").Visible = False
                EditCloseLabel.Visible = False
                EditClose.Visible = False
                EditIns.Visible = False
                EditDel.Visible = False
                EditCopy.Visible = False
                EditCut.Visible = False
                EditPaste.Visible = False
                LensDrawButton.Visible = False
                TraButton.Visible = False
                ParaxLabel.Visible = False
                AspDataLabel.Visible = False
                AspDataName.Visible = False
                Lens.Visible = False
                Me.Text = DEFINI.CopyRight
                If DEFINI.DemoFlag <> 0 Then
                    Me.Text = DEFINI.AppName & " Lite " & DEFINI.VerNbr
                End If
                DEFINI.NEditLines = 0
            Else
                ' The question depends on LensOrAsp: 1 for lens data, 2 for aspheric boundary
                ' data.
                If ComAnalysis.Language = "ENG" Then
                    If DEFINI.LensOrAsp = 1 Then ' レンズ図データの場合
                        Ans = "Save current lens?" '** Translated 150110
                    ElseIf DEFINI.LensOrAsp = 2 Then ' Aspecicバウンダリーデータの場合
                        Ans = "Save current data?" '** Translated 150110
                    End If
                Else
                    If DEFINI.LensOrAsp = 1 Then ' レンズ図データの場合
                        Ans = "現在のレンズデータを保存しますか。"
                    ElseIf DEFINI.LensOrAsp = 2 Then ' Aspecicバウンダリーデータの場合
                        Ans = "現在の測定データを保存しますか。"
                    End If
                End If
                Dim YesNo As Object
                YesNo = MsgBoxStyle.YesNo
                ' MessageBox returns a DialogResult that is held in an Object; with Option Strict
                ' Off it compares equal to MsgBoxResult, since Yes is 6 and No is 7 in both
                ' enumerations.
                Dim Ans2 As Object = MessageBox.Show(Me, Ans, DEFINI.AppName, MessageBoxButtons.YesNo)
                If Ans2 = MsgBoxResult.Yes Then
                    Dim HostIDCheckSerialOK As Object
                    If ComAnalysis.DLLflag = 0 Then 'DLL使わない
                        ' The drive-serial check runs either through DEFINI or through the
                        ' CheckDrive.Common library, depending on DLLflag; both return a value
                        ' tested the same way.
                        HostIDCheckSerialOK = DEFINI.Check2DriveSerial()
                    Else
                        Dim Check As New CheckDrive.Common
                        HostIDCheckSerialOK = Check.Check2DriveSerial(ComAnalysis.RelStageFlag, ComAnalysis.Language, DEFINI.UserInfo1, DEFINI.UserInfo2, DEFINI.UserInfo3, DEFINI.TermDates1, DEFINI.TermDates2, DEFINI.UserRandom, DEFINI.HostEther, DEFINI.IssueDateV, DEFINI.TermLimitV, DEFINI.BaseDateV)
                    End If
                    ' A result below 2 ends the whole program at once with End, skipping any save.
                    If HostIDCheckSerialOK < 2 Then End
                    If ComAnalysis.Language = "ENG" Then
                        ' When RelStageFlag is 777888 no date check is made; otherwise today's
                        ' date must lie between IssueDateV and TermLimitV, both read as OLE
                        ' Automation dates.
                        If ComAnalysis.RelStageFlag = 777888 Then
                            'おかしい、特別版でない
                        ElseIf System.DateTime.FromOADate(DEFINI.TermLimitV) < DateValue(Now) Then '
                            ' End stops the application immediately, without closing forms in the
                            ' usual way.
                            MsgBox("Out of licensed term." & vbCrLf & "Program terminates.", vbOKOnly, DEFINI.AppName) '** Translated 150110
                            End
                        ElseIf DateValue(Now) < System.DateTime.FromOADate(DEFINI.IssueDateV) Then
                            MsgBox("Out of licensed term." & vbCrLf & "Program terminates.", vbOKOnly, DEFINI.AppName) '** Translated 150110
                            End
                        End If
                    Else
                        If ComAnalysis.RelStageFlag = 777888 Then
                            'おかしい、特別版でない
                        ElseIf System.DateTime.FromOADate(DEFINI.TermLimitV) < DateValue(Now) Then
                            MsgBox("ライセンスの有効期限が切れています。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                            End
                        ElseIf DateValue(Now) < System.DateTime.FromOADate(DEFINI.IssueDateV) Then
                            MsgBox("ライセンスの有効期間外です。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                            End
                        End If
                    End If

                    ' For lens data, ConfirmE must pass before the save dialog opens; if it fails,
                    ' the sub exits and NEditLines keeps its value.
                    If DEFINI.LensOrAsp = 1 Then ' レンズ図データの場合
                        Dim Mesg_Renamed As Short = 0
                        Dim Dammy As Short = 0
                        DEFINI.ConfirmE(Dammy, Mesg_Renamed)
                        If Mesg_Renamed Then Exit Sub
                        ComAnalysis.SaveLensFileDialog()
                    ElseIf DEFINI.LensOrAsp = 2 Then ' Aspecicバウンダリーデータの場合
                        ' Aspheric data is saved through the RegFile form, with AspFileFlag set to
                        ' 6 and the form kept on top; the editor controls stay visible after
                        ' saving.
                        DEFINI.AspFileFlag = 6
                        RegFile.Show()
                        RegFile.TopMost = True
                    End If
                ElseIf Ans2 = MsgBoxResult.No Then
                    ' Declining to save discards the data and hides the same editor controls as
                    ' the empty-editor branch.
                    DEFINI.EditOpen = 0
                    DEFINI.NewDataFlag = 0
                    Kakunin.Visible = False
                    Me.Controls("LensListButton").Visible = False
                    Me.Controls("EditorComment").Visible = False
                    LensDrawButton.Visible = False
                    TraButton.Visible = False
                    Me.Controls("EditLabel").Visible = False
                    EditCloseLabel.Visible = False
                    EditClose.Visible = False
                    EditIns.Visible = False
                    EditDel.Visible = False
                    EditCopy.Visible = False
                    EditCut.Visible = False
                    EditPaste.Visible = False
                    AspDataLabel.Visible = False
                    AspDataName.Visible = False
                    Lens.Visible = False
                    Me.Text = DEFINI.CopyRight
                    If DEFINI.DemoFlag <> 0 Then
                        Me.Text = DEFINI.AppName & " Lite " & DEFINI.VerNbr
                    End If
                    ParaxLabel.Visible = False
                    ' The No branch also closes the LensDrawG window.
                    LensDrawG.Close()
                End If
                ' Reached after either answer, unless a branch above has already left the sub or
                ' ended the program.
                DEFINI.NEditLines = 0
            End If
        End If
    End Sub

End Class
