' Dialog for entering, changing or removing the aspheric data of one lens surface: a conic
' constant in NbrCC and four coefficients in NbrAD, NbrAE, NbrAF and NbrAG, for the surface number
' typed in NbrSurf. Each coefficient box passes typed characters to InpFloat. On Enter or on
' leaving, it reformats its value into a 16-character field, using the shared TempText to tell
' whether input is pending. OK writes the boxes into Conic, ASPV and IASPV. Delete zeroes them
' unless the optimization variable list still refers to that surface. Both then rebuild SPCom
' through SetSPcom and copy it into the current cell of MIVIRO's Lens grid. Arrow keys move focus
' down the column NbrSurf, NbrCC to NbrAG, OK, Cancel, Delete, Help, and Right or Left jump
' between the boxes and the buttons.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.Compatibility
Friend Class SpecialData
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Cancel leaves Conic, ASPV and IASPV as they were; anything typed in the boxes is dropped.
	''' </summary>
	Private Sub Cancel_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel_Button.Click
		Close()
		' FormClosed also sets MIVIRO.Enabled, so this repeats that step.
		MIVIRO.Enabled = True
	End Sub
	''' <summary>
	''' Up and Down step through the button column; Handled is never set, so every key keeps its
	''' normal button behaviour.
	''' </summary>
	Private Sub Cancel_Button_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Cancel_Button.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
				Delete_Button.Focus()
			Case System.Windows.Forms.Keys.Up
				OK_Button.Focus()
			Case Else
		End Select
	End Sub
	''' <summary>
	''' Clears the aspheric data of the surface in NbrSurf, but first refuses if that surface still
	''' has a CC, AD, AE, AF or AG entry among the optimization variables.
	''' </summary>
	Private Sub Delete_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Delete_Button.Click
		Dim MessageString As String
		Dim Isurf, jvar, flag As Short
		' Val skips the leading spaces of the right-aligned text, so "    3" gives 3, and an empty
		' box gives 0.
		Isurf = Val(NbrSurf.Text)
		If Nvariab > 0 Then
			flag = 0
			' Variables are held 1-based, with the surface in jVariab and the kind in VariabType;
			' the first entry matching both stops the search. Example: Nvariab = 2, jVariab = {5,
			' 3}, VariabType(2) = "AE", Isurf = 3 gives flag = 1 at jvar = 2.
			For jvar = 1 To Nvariab
				If Isurf = jVariab(jvar) Then
					If VariabType(jvar) = "CC" Then
						flag = 1
						Exit For
					ElseIf VariabType(jvar) = "AD" Then
						flag = 1
						Exit For
					ElseIf VariabType(jvar) = "AE" Then
						flag = 1
						Exit For
					ElseIf VariabType(jvar) = "AF" Then
						flag = 1
						Exit For
					ElseIf VariabType(jvar) = "AG" Then
						flag = 1
						Exit For
					End If
				End If
			Next jvar
			' flag is a Short, so any nonzero value counts as True here.
			If flag Then
				If Language = "ENG" Then
					MessageString = "Aspheric coefficient of this surface is included 'Variable' for Optimization."
					MessageString = MessageString & vbCrLf & "[Delete Asphere] request canceled."
				Else
					MessageString = "指定面の非球面係数が変数指定に含まれています。"
					MessageString = MessageString & vbCrLf & "[非球面指定の解除]リクエストは取消されます。"
				End If
				MsgBox(MessageString, MsgBoxStyle.OkOnly, AppName)
				' Focus goes back to Cancel with the data unchanged and the form still open.
				Cancel_Button.Focus()
				Exit Sub
			End If
		End If
        ' IASPV = 0 marks the surface as not aspheric, and the conic and all four coefficients are
        ' zeroed with it.
        IASPV(Isurf) = 0
        Conic(Isurf) = 0.0#
        ASPV(Isurf, 1) = 0.0#
        ASPV(Isurf, 2) = 0.0#
        ASPV(Isurf, 3) = 0.0#
        ASPV(Isurf, 4) = 0.0#
		' SetSPcom rebuilds SPCom(Isurf), the text that is then written into the grid cell.
		Call SetSPcom(Isurf)
		If Language = "ENG" Then
			MsgBox("Delete Aspheric data of Surf." & CStr(Isurf), MsgBoxStyle.OkOnly, AppName)
		Else
			MsgBox("第" & CStr(Isurf) & "面の非球面指定を削除します", MsgBoxStyle.OkOnly, AppName)
		End If
		' The form is closed before the main table text is set. FormClosed also re-enables MIVIRO.
		Me.Close()
		MIVIRO.Lens.CurrentCell.Value = SPCom(Isurf)
		MIVIRO.Enabled = True
	End Sub
	''' <summary>
	''' FormClosed runs on every close path, including the window's own close box, so MIVIRO is
	''' re-enabled even when no button handler does it.
	''' </summary>
	Private Sub SpecialData_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		MIVIRO.Enabled = True 'Set Form1 Enable
	End Sub
	Private Sub NbrAD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrAD.Click
		NbrAD.SelectAll()
	End Sub
	''' <summary>
	''' Tag keeps the text the box held on entry, and Escape in KeyUp restores it.
	''' </summary>
	Private Sub NbrAD_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrAD.Enter
		NbrAD.Tag = NbrAD.Text
		NbrAD.SelectAll()
	End Sub
	''' <summary>
	''' Up and Down move through the coefficient column and Right jumps to OK. Every other key is
	''' flagged as handled here, and its character still goes on to KeyPress, where all editing
	''' happens.
	''' </summary>
	Private Sub NbrAD_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NbrAD.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
				NbrAE.Focus()
			Case System.Windows.Forms.Keys.Up
				NbrCC.Focus()
			Case System.Windows.Forms.Keys.Right
				OK_Button.Focus()
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	''' <summary>
	''' Every branch sets Handled, so the text box never inserts a character itself; its text
	''' changes only through InpFloat or the reformatting below.
	''' </summary>
	Private Sub NbrAD_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NbrAD.KeyPress
		Dim str1, str2 As String
		Dim X As Double
		Dim textstring As String
		str1 = eventArgs.KeyChar
		str2 = Chr(13)
		' Enter commits only while TempText is non-empty, meaning input is pending. TempText is
		' shared by all five coefficient boxes and is cleared on commit.
		If eventArgs.KeyChar = Chr(13) And Not (TempText = "") Then
			X = Val(NbrAD.Text)
			' Zero is shown in fixed notation and any other value in scientific notation, both
			' right-aligned in 16 characters. For example, 0 gives "        0.000000" and 0.0012
			' gives "     1.20000E-03".
			If X = 0 Then
				textstring = String.Format("{0,16:0.000000}", X)
			Else
				textstring = String.Format("{0,16:0.00000E+00}", X)
			End If
			NbrAD.Text = textstring
			TempText = ""
			eventArgs.Handled = True
            NbrAD.SelectAll()
		ElseIf str1 = str2 And TempText = "" Then '何も入力されていないのにユーザーがリターンキーを入力した場合に
			eventArgs.Handled = True
			NbrAD.SelectAll()
		Else
			' Any other character, Backspace included, is handed to InpFloat with this box, and
			' the whole text is then reselected.
			Call InpFloat(NbrAD, 16, str1, 1)
			eventArgs.Handled = True
            NbrAD.SelectAll()
		End If
	End Sub
	''' <summary>
	''' Escape undoes every edit made since the box gained focus by restoring the Tag text.
	''' </summary>
	Private Sub NbrAD_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NbrAD.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			NbrAD.Text = NbrAD.Tag
			NbrAD.SelectAll()
		End If
	End Sub
	''' <summary>
	''' Leaving with input pending applies the same 16-character formatting as Enter; with nothing
	''' pending the text stays as it is.
	''' </summary>
	Private Sub NbrAD_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NbrAD.Leave
		Dim X As Double
		Dim textstring As String
		If Not (TempText = "") Then
			TempText = ""
			X = Val(NbrAD.Text)
			If X = 0 Then
				textstring = String.Format("{0,16:0.000000}", X)
			Else
				textstring = String.Format("{0,16:0.00000E+00}", X)
			End If
			NbrAD.Text = textstring
		ElseIf TempText = "" Then
		End If
	End Sub
	Private Sub NbrAE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrAE.Click
		NbrAE.SelectAll()
	End Sub
	''' <summary>
	''' Snapshot for Escape, as in NbrAD_Enter.
	''' </summary>
	Private Sub NbrAE_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrAE.Enter
		NbrAE.Tag = NbrAE.Text
		NbrAE.SelectAll()
	End Sub
	''' <summary>
	''' Down goes to NbrAF, Up to NbrAD and Right to OK; other keys are flagged as handled and
	''' continue to KeyPress.
	''' </summary>
	Private Sub NbrAE_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NbrAE.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
				NbrAF.Focus()
			Case System.Windows.Forms.Keys.Up
				NbrAD.Focus()
			Case System.Windows.Forms.Keys.Right
				OK_Button.Focus()
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	''' <summary>
	''' Same commit-and-format rule as NbrAD_KeyPress, applied to NbrAE.
	''' </summary>
	Private Sub NbrAE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NbrAE.KeyPress
		Dim str1, str2 As String
		Dim X As Double
		Dim textstring As String
		str1 = eventArgs.KeyChar
		str2 = Chr(13)
		If eventArgs.KeyChar = Chr(13) And Not (TempText = "") Then
			X = Val(NbrAE.Text)
			If X = 0 Then
				textstring = String.Format("{0,16:0.000000}", X)
			Else
				textstring = String.Format("{0,16:0.00000E+00}", X)
			End If
			NbrAE.Text = textstring
			TempText = ""
			eventArgs.Handled = True
            NbrAE.SelectAll()
		ElseIf str1 = str2 And TempText = "" Then '何も入力されていないのにユーザーがリターンキーを入力した場合に
			eventArgs.Handled = True
			NbrAE.SelectAll()
		Else
			Call InpFloat(NbrAE, 16, str1, 1)
			eventArgs.Handled = True
            NbrAE.SelectAll()
		End If
	End Sub
	Private Sub NbrAE_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NbrAE.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			NbrAE.Text = NbrAE.Tag
			NbrAE.SelectAll()
		End If
	End Sub
	''' <summary>
	''' Formats pending input on exit; TempText is cleared first, so the next box starts with
	''' nothing pending.
	''' </summary>
	Private Sub NbrAE_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NbrAE.Leave
		Dim X As Double
		Dim textstring As String
		If Not (TempText = "") Then
			TempText = ""
			X = Val(NbrAE.Text)
			If X = 0 Then
				textstring = String.Format("{0,16:0.000000}", X)
			Else
				textstring = String.Format("{0,16:0.00000E+00}", X)
			End If
			NbrAE.Text = textstring
		ElseIf TempText = "" Then
		End If
	End Sub
	Private Sub NbrAF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrAF.Click
		NbrAF.SelectAll()
	End Sub
	Private Sub NbrAF_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrAF.Enter
		NbrAF.Tag = NbrAF.Text
		NbrAF.SelectAll()
	End Sub
	''' <summary>
	''' Down goes to NbrAG, Up to NbrAE and Right to OK.
	''' </summary>
	Private Sub NbrAF_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NbrAF.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
				NbrAG.Focus()
			Case System.Windows.Forms.Keys.Up
				NbrAE.Focus()
			Case System.Windows.Forms.Keys.Right
				OK_Button.Focus()
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	''' <summary>
	''' Same commit-and-format rule as NbrAD_KeyPress, applied to NbrAF.
	''' </summary>
	Private Sub NbrAF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NbrAF.KeyPress
		Dim str1, str2 As String
		Dim X As Double
		Dim textstring As String
		str1 = eventArgs.KeyChar
		str2 = Chr(13)
		If eventArgs.KeyChar = Chr(13) And Not (TempText = "") Then
			X = Val(NbrAF.Text)
			If X = 0 Then
				textstring = String.Format("{0,16:0.000000}", X)
			Else
				textstring = String.Format("{0,16:0.00000E+00}", X)
			End If
			NbrAF.Text = textstring
			TempText = ""
			eventArgs.Handled = True
            NbrAF.SelectAll()
		ElseIf str1 = str2 And TempText = "" Then '何も入力されていないのにユーザーがリターンキーを入力した場合に
			eventArgs.Handled = True
			NbrAF.SelectAll()
		Else
			Call InpFloat(NbrAF, 16, str1, 1)
			eventArgs.Handled = True
            NbrAF.SelectAll()
		End If
	End Sub
	Private Sub NbrAF_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NbrAF.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			NbrAF.Text = NbrAF.Tag
			NbrAF.SelectAll()
		End If
	End Sub
	''' <summary>
	''' Same exit formatting as NbrAD_Leave, applied to NbrAF.
	''' </summary>
	Private Sub NbrAF_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NbrAF.Leave
		Dim X As Double
		Dim textstring As String
		If Not (TempText = "") Then
			TempText = ""
			X = Val(NbrAF.Text)
			If X = 0 Then
				textstring = String.Format("{0,16:0.000000}", X)
			Else
				textstring = String.Format("{0,16:0.00000E+00}", X)
			End If
			NbrAF.Text = textstring
		ElseIf TempText = "" Then
		End If
	End Sub
	Private Sub NbrAG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrAG.Click
		NbrAG.SelectAll()
	End Sub
	Private Sub NbrAG_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrAG.Enter
		NbrAG.Tag = NbrAG.Text
		NbrAG.SelectAll()
	End Sub
	''' <summary>
	''' NbrAG is the last coefficient box, so both Down and Right go to OK.
	''' </summary>
	Private Sub NbrAG_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NbrAG.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
				OK_Button.Focus()
			Case System.Windows.Forms.Keys.Right
				OK_Button.Focus()
			Case System.Windows.Forms.Keys.Up
				NbrAF.Focus()
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	''' <summary>
	''' Same commit-and-format rule as NbrAD_KeyPress, applied to NbrAG.
	''' </summary>
	Private Sub NbrAG_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NbrAG.KeyPress
		Dim str1, str2 As String
		Dim X As Double
		Dim textstring As String
		str1 = eventArgs.KeyChar
		str2 = Chr(13)
		If eventArgs.KeyChar = Chr(13) And Not (TempText = "") Then
			X = Val(NbrAG.Text)
			If X = 0 Then
				textstring = String.Format("{0,16:0.000000}", X)
			Else
				textstring = String.Format("{0,16:0.00000E+00}", X)
			End If
			NbrAG.Text = textstring
			TempText = ""
			eventArgs.Handled = True
            NbrAG.SelectAll()
		ElseIf str1 = str2 And TempText = "" Then '何も入力されていないのにユーザーがリターンキーを入力した場合に
			eventArgs.Handled = True
			NbrAG.SelectAll()
		Else
			Call InpFloat(NbrAG, 16, str1, 1)
			eventArgs.Handled = True
            NbrAG.SelectAll()
		End If
	End Sub
	Private Sub NbrAG_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NbrAG.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			NbrAG.Text = NbrAG.Tag
			NbrAG.SelectAll()
		End If
	End Sub
	''' <summary>
	''' Same exit formatting as NbrAD_Leave, applied to NbrAG.
	''' </summary>
	Private Sub NbrAG_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NbrAG.Leave
		Dim X As Double
		Dim textstring As String
		If Not (TempText = "") Then
			TempText = ""
			X = Val(NbrAG.Text)
			If X = 0 Then
				textstring = String.Format("{0,16:0.000000}", X)
			Else
				textstring = String.Format("{0,16:0.00000E+00}", X)
			End If
			NbrAG.Text = textstring
		ElseIf TempText = "" Then
		End If
	End Sub
	Private Sub NbrCC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrCC.Click
		NbrCC.SelectAll()
	End Sub
	Private Sub NbrCC_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrCC.Enter
		NbrCC.Tag = NbrCC.Text
		NbrCC.SelectAll()
	End Sub
	''' <summary>
	''' NbrCC is the top coefficient box: Up returns to NbrSurf and Down goes on to NbrAD.
	''' </summary>
	Private Sub NbrCC_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NbrCC.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
				NbrAD.Focus()
			Case System.Windows.Forms.Keys.Up
				NbrSurf.Focus()
			Case System.Windows.Forms.Keys.Right
				OK_Button.Focus()
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	''' <summary>
	''' The conic constant uses the same 16-character formatting as the four coefficients.
	''' </summary>
	Private Sub NbrCC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NbrCC.KeyPress
		Dim str1, str2 As String
		Dim X As Double
		Dim textstring As String
		str1 = eventArgs.KeyChar
		str2 = Chr(13)
		If eventArgs.KeyChar = Chr(13) And Not (TempText = "") Then
			X = Val(NbrCC.Text)
			If X = 0 Then
				textstring = String.Format("{0,16:0.000000}", X)
			Else
				textstring = String.Format("{0,16:0.00000E+00}", X)
			End If
			NbrCC.Text = textstring
			TempText = ""
			eventArgs.Handled = True
            NbrCC.SelectAll()
		ElseIf str1 = str2 And TempText = "" Then '何も入力されていないのにユーザーがリターンキーを入力した場合に
			eventArgs.Handled = True
			NbrCC.SelectAll()
		Else
			Call InpFloat(NbrCC, 16, str1, 1)
			eventArgs.Handled = True
            NbrCC.SelectAll()
		End If
	End Sub
	Private Sub NbrCC_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NbrCC.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			NbrCC.Text = NbrCC.Tag
			NbrCC.SelectAll()
		End If
	End Sub
	''' <summary>
	''' Same exit formatting as NbrAD_Leave, applied to NbrCC.
	''' </summary>
	Private Sub NbrCC_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NbrCC.Leave
		Dim X As Double
		Dim textstring As String
		If Not (TempText = "") Then
			TempText = ""
			X = Val(NbrCC.Text)
			If X = 0 Then
				textstring = String.Format("{0,16:0.000000}", X)
			Else
				textstring = String.Format("{0,16:0.00000E+00}", X)
			End If
			NbrCC.Text = textstring
		ElseIf TempText = "" Then
		End If
	End Sub
	''' <summary>
	''' Only Down is acted on here; other keys pass on unflagged to KeyPress.
	''' </summary>
	Private Sub NbrSurf_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NbrSurf.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
				NbrCC.Focus() '非球面係数入力欄へ
		End Select
	End Sub
	''' <summary>
	''' Enter moves focus to NbrCC and is not marked handled. Any other character goes to InpInt
	''' with the value 5 and is then suppressed by turning KeyChar into Chr(0).
	''' </summary>
	Private Sub NbrSurf_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NbrSurf.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim str1, str2, str3 As String
		str1 = Chr(KeyAscii)
		str2 = vbBack
		str3 = Chr(13)
		If str1 = str3 Then
			NbrCC.Focus()
		Else
			Call InpInt(NbrSurf, 5, str1)
			KeyAscii = 0
		End If
        ' For Enter, KeyAscii is still 13, so the key passes through unchanged.
        eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	''' <summary>
	''' Right-aligns the surface number to five characters, so "3" becomes "    3", then requires 1
	''' &lt;= NN &lt;= Msurf - 1. With Msurf = 10, the values 0 and 10 are rejected and focus
	''' returns to the box.
	''' </summary>
	Private Sub NbrSurf_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NbrSurf.Leave
		Dim NN As Short
		NbrSurf.Text = VB6.Format(NbrSurf.Text, "@@@@@")
		NN = Val(NbrSurf.Text)
		If NN < 1 Or NN > Msurf - 1 Then
			If Language = "ENG" Then
				MsgBox("Invalid surface number.", MsgBoxStyle.OkOnly, AppName)
			Else
				MsgBox("面番号が適切ではありません", MsgBoxStyle.OkOnly, AppName)
			End If
			NbrSurf.Focus()
		Else
		End If
	End Sub
	''' <summary>
	''' Writes the five boxes into Conic and ASPV(N, 1 to 4) and sets IASPV(N) = 1 to mark the
	''' surface as aspheric. The range of N is checked only in NbrSurf_Leave.
	''' </summary>
	Private Sub OK_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK_Button.Click
		'非球面データを設定する
		Dim N As Short
        N = Val(NbrSurf.Text)
		' Val skips spaces and stops at the first character it cannot read, so "     1.20000E-03"
		' gives 0.0012.
		Conic(N) = Val(NbrCC.Text)
		ASPV(N, 1) = Val(NbrAD.Text)
		ASPV(N, 2) = Val(NbrAE.Text)
		ASPV(N, 3) = Val(NbrAF.Text)
		ASPV(N, 4) = Val(NbrAG.Text)
        IASPV(N) = 1
		Dim dummy As Double
		Dim Nsw As Short
        Call SetSPcom(N)
        Me.Close()
		' The grid cell receives the SPCom text that SetSPcom has just built for surface N.
		MIVIRO.Lens.CurrentCell.Value = SPCom(N)
		MIVIRO.Enabled = True
		dummy = 0
        ' ConfirmE runs after the grid and MIVIRO are updated, and it receives 0 and Nsw still at
        ' its default of 0.
        Call ConfirmE(dummy, Nsw)
	End Sub
	''' <summary>
	''' Left returns to NbrSurf, Up to NbrAG and Down to Cancel.
	''' </summary>
	Private Sub OK_Button_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OK_Button.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
				Cancel_Button.Focus()
			Case System.Windows.Forms.Keys.Left
				NbrSurf.Focus()
			Case System.Windows.Forms.Keys.Up
				NbrAG.Focus()
			Case Else
		End Select
	End Sub
	''' <summary>
	''' The two calls with key code 112 form a press and a release, the second carrying flag 2, so
	''' the help set up in Load responds as if that key had been typed.
	''' </summary>
	Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpButton.Click
		Call KeybdEvent(112, 0, 0, 0)
		Call KeybdEvent(112, 0, 2, 0)
	End Sub
	''' <summary>
	''' Points HelpProvider1 at hlp\MIVIRO.chm beside the executable with topic "2", then sets
	''' captions and the picture by Language. Any value other than "ENG" gives the Japanese texts.
	''' </summary>
	Private Sub SpecialData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim MyFileInfo As System.IO.FileInfo
		MyFileInfo = New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
		HelpProvider1.HelpNamespace = MyFileInfo.Directory.FullName & "\hlp\MIVIRO.chm"
		HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TopicId)
		HelpProvider1.SetHelpKeyword(Me, "2")
		If Language = "ENG" Then
			Me.Text = "Aspheric data"
			OK_Button.Text = "Setup"
			Cancel_Button.Text = "Close"
			Delete_Button.Text = "Delete"
			HelpButton.Text = "Help [F1]"
			Label6.Text = "Surface Number"
			' Both pictures are the same size and share the top-left spot. The language decides
			' which one is shown.
			Picture2.Left = 12
			Picture2.Top = 3
			Picture1.Visible = False
			Picture2.Visible = True
		Else
			Me.Text = "非球面データ"
			OK_Button.Text = "設定"
			Cancel_Button.Text = "閉じる"
			Delete_Button.Text = "非球面指定の解除"
			HelpButton.Text = "ヘルプ [F1]"
			Label6.Text = "面番号"
			Picture1.Left = 12
			Picture1.Top = 3
			Picture2.Visible = False
			Picture1.Visible = True
		End If
		' TopMost keeps the dialog above MIVIRO, which is re-enabled only when this form closes.
		TopMost = True
	End Sub
	''' <summary>
	''' Down goes on to Help, Left to NbrSurf and Up back to Cancel.
	''' </summary>
	Private Sub Delete_Button_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Delete_Button.KeyDown
		Dim KeyCode As Short = e.KeyCode
		Dim Shift As Short = e.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
				HelpButton.Focus()
			Case System.Windows.Forms.Keys.Left
				NbrSurf.Focus()
			Case System.Windows.Forms.Keys.Up
				Cancel_Button.Focus()
			Case Else
		End Select
	End Sub
	''' <summary>
	''' Help ends the column: Down does nothing, Up returns to Delete and Left goes to NbrSurf.
	''' </summary>
	Private Sub HelpButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles HelpButton.KeyDown
		Dim KeyCode As Short = e.KeyCode
		Dim Shift As Short = e.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
			Case System.Windows.Forms.Keys.Left
				NbrSurf.Focus()
			Case System.Windows.Forms.Keys.Up
				Delete_Button.Focus()
			Case Else
		End Select
	End Sub
End Class
