' Handles the object-side entry boxes of the paraxial setup dialog and the button that commits
' them. Each box edits only a temp copy (tempSCY0, tempObjNA, tempFANG, tempFNBY) when Enter is
' pressed or focus leaves. It clamps the value, sets the temp field or aperture mode, moves the
' "*" marker to that mode, reformats the text and calls FieldSet or ApertSet. TempText acts as a
' shared pending-edit flag: a commit happens only while it is non-empty, and each commit clears
' it. ParaSetButton_Click copies every temp value into the live globals, relabels the lens grid
' and closes the dialog unless ConfirmE leaves i non-zero.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports System.Math

Partial Friend Class ParaxialSetup
	Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
#End Region
	
	Private Sub ParaSetButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ParaSetButton.Click
		
		Dim LastASTOP As Short
		Dim i, j, k As Short
		Dim THEX As Double
		
		' Aperture mode 4 is the working F-number set by WorkFnbr. On a switch from a mode below 3
		' to mode 3 or 4, curvature solves on surfaces 1 to Msurf-1 are cleared, their "S" marks
		' in grid column 1 are blanked, and the user is told.
		If (tempSysApertureSpec = 3 Or tempSysApertureSpec = 4) And SysApertureSpec < 3 Then
			For k = 1 To Msurf - 1
				iSolvCv(k) = 0
				CvSolV(k) = 0
				If My.Forms.MIVIRO.Lens(1, k).Value = "S" Then
					My.Forms.MIVIRO.Lens(1, k).Value = " "
				End If
			Next 
			If Language = "ENG" Then
				MsgBox("System Aperture was changed from Objct side to Image side, _" & Chr(13) & Chr(10) & "                then CV-Solve deleted.", MsgBoxStyle.OKOnly, AppName)
			Else
				MsgBox("視野指定が像側に変更されたので、CV-Solveは解除します", MsgBoxStyle.OKOnly, AppName)
			End If
			
		End If
		
		SysApertureSpec = tempSysApertureSpec
		SysFieldSpec = tempSysFieldSpec
		
		SAY0 = tempSAY0
		SAY1 = tempSAY1
		
		ImgNA = tempImgNA
		ObjNA = tempObjNA
		
		FNBY = tempFNBY
		
		SCY0 = tempSCY0
		SCY1 = tempSCY1
		
		ImgHT = tempImgHT
		FANG = tempFANG
		
		SysMag = tempSysMag
		
		SysObj = tempSysObj
		SysBack = tempSysBack
		
		SysFnp = tempSysFnp
		SysSnp = tempSysSnp
		
		LastASTOP = ASTOP
		
		ASTOP = tempASTOP
		
		EntPupil = tempEntPupil
		ExtPupil = tempExtPupil
		
		My.Forms.MIVIRO.Lens.Rows(LastASTOP).HeaderCell.Value = LastASTOP.ToString("00")
		If Language = "ENG" Then
			My.Forms.MIVIRO.Lens.Rows(ASTOP).HeaderCell.Value = "STP" & ASTOP.ToString("00")
		Else
			My.Forms.MIVIRO.Lens.Rows(ASTOP).HeaderCell.Value = "絞り面" & ASTOP.ToString("00")
		End If
		
		
		'Surface Data ObjcctSurface
		Th(0) = SysObj
		' The object distance goes into Th(0) and the back distance into Th(Msurf-1). Both are
		' mirrored into grid column 2 of rows 0 and Msurf-1 through LenDot6format.
		THEX = SysObj
		My.Forms.MIVIRO.Lens.Rows(0).Cells(2).Value = LenDot6format(THEX)
		Th(Msurf - 1) = SysBack
		THEX = SysBack
		My.Forms.MIVIRO.Lens.Rows(Msurf - 1).Cells(2).Value = LenDot6format(THEX)
		
		IASTOP(1) = IASTOP(1)
		' IASTOP(2) receives the newly chosen stop surface.
		IASTOP(2) = ASTOP
		
		' i is zeroed before ConfirmE. A non-zero i afterwards returns early, leaving this dialog
		' open and the main form disabled.
		i = 0
		j = 0
		ConfirmE(j, i)
		If i <> 0 Then Exit Sub
		
		' The main form is re-enabled only after this dialog closes, on the success path.
		Me.Close()
		My.Forms.MIVIRO.Enabled = True
	End Sub
	
	
	''' <summary>
	''' Enter with a pending edit commits the object height. Enter with nothing pending is only
	''' swallowed. Any other character is passed to InpFloat together with the limit 16 and flag 1,
	''' and the caret is kept at the end.
	''' </summary>
	Private Sub ObjectHeight_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ObjectHeight.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim EnterChar As String
		Dim InChar As String = Chr(KeyAscii)
		EnterChar = vbCr
		
		If InChar = EnterChar And TempText <> "" Then
			Dim TEX1d As Double = Val(ObjectHeight.Text)
			' Zero is replaced by -1e-15, so the stored object height is never exactly zero.
			If TEX1d = 0 Then
				tempSCY0 = -0.000000000000001
			Else
				tempSCY0 = TEX1d
			End If
			TempText = ""
			' Field mode 2 is object height, marked by MK6.
			tempSysFieldSpec = 2
			
			MK5.Text = ""
			MK6.Text = "*"
			MK7.Text = ""
			
			' A magnitude of 100000 or more, or below 0.00001, is shown in exponent form, so
			' -1e-15 shows as -1.000000E-15. Other values use six decimals, so 12.5 shows as
			' 12.500000.
			If System.Math.Abs(tempSCY0) >= 100000 Or System.Math.Abs(tempSCY0) < 0.00001 Then
				ObjectHeight.Text = VB6.Format(tempSCY0, "0.000000E+00")
			Else
				ObjectHeight.Text = VB6.Format(tempSCY0, "#####0.000000")
			End If
			' The "@" pattern right-aligns the text in a 16-character field.
			ObjectHeight.Text = VB6.Format(ObjectHeight.Text, "@@@@@@@@@@@@@@@@")
			FieldSet()
			eventArgs.Handled = True
			ObjectHeight.SelectAll()
		ElseIf InChar = EnterChar And TempText = "" Then
			eventArgs.Handled = True
		Else
			InpFloat(ObjectHeight, 16, InChar, 1)
			eventArgs.Handled = True
			ObjectHeight.SelectionStart = ObjectHeight.TextLength
		End If
	End Sub
	
	
	Private Sub ObjectHeight_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ObjectHeight.KeyUp
		' Escape puts back the text saved in Tag and discards the typed edit without committing
		' anything.
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			ObjectHeight.Text = ObjectHeight.Tag
			ObjectHeight.SelectAll()
		End If
	End Sub
	
	
	''' <summary>
	''' Commits the object height exactly as the Enter path does when focus leaves with an edit
	''' pending. Leaving with nothing pending does nothing.
	''' </summary>
	Private Sub ObjectHeight_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ObjectHeight.Leave
		
		If TempText <> "" Then
			Dim TEX1d As Double = Val(ObjectHeight.Text)
			If TEX1d = 0 Then
				tempSCY0 = -0.000000000000001
			Else
				tempSCY0 = TEX1d
			End If
			TempText = ""
			tempSysFieldSpec = 2
			
			MK5.Text = ""
			MK6.Text = "*"
			MK7.Text = ""
			
			If System.Math.Abs(tempSCY0) >= 100000 Or System.Math.Abs(tempSCY0) < 0.00001 Then
				ObjectHeight.Text = VB6.Format(tempSCY0, "0.000000E+00")
			Else
				ObjectHeight.Text = VB6.Format(tempSCY0, "#####0.000000")
			End If
			ObjectHeight.Text = VB6.Format(ObjectHeight.Text, "@@@@@@@@@@@@@@@@")
			FieldSet()
		ElseIf TempText = "" Then
		End If
	End Sub
	
	''' <summary>
	''' Clicking selects the whole value so that typing replaces it.
	''' </summary>
	Private Sub ObjectNA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjectNA.Click
		ObjectNA.SelectionStart = ObjectNA.TextLength
		ObjectNA.SelectAll()
	End Sub
	
	Private Sub ObjectNA_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjectNA.Enter
		ObjectNA.SelectionStart = ObjectNA.TextLength
		' The text on entry is saved in Tag so that Escape can restore it.
		ObjectNA.Tag = ObjectNA.Text
		ObjectNA.SelectAll()
	End Sub
	
	Private Sub ObjectNA_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ObjectNA.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Up, Down and Right move focus between boxes. Every other key is marked
		' handled here, and character input goes through KeyPress.
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up
				EntBeamRad.Focus()
			Case System.Windows.Forms.Keys.Down
				ImageNA.Focus()
			Case System.Windows.Forms.Keys.Right
				P_SysMag.Focus()
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	
	''' <summary>
	''' Enter commits the object NA. Other keys build the text through InpFloat with flag 0, which
	''' differs from the height and angle boxes.
	''' </summary>
	Private Sub ObjectNA_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ObjectNA.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim EnterChar As String
		Dim InChar As String = Chr(KeyAscii)
		EnterChar = vbCr
		
		If InChar = EnterChar And TempText <> "" Then
			TempText = ""
			
			' The previous value is kept so that out-of-range entries fall back to it. Traced: -2
			' keeps the old NA, -0.3 becomes 0.3, 0 becomes 0.01, 0.25 stays, and 1.5 keeps the
			' old NA.
			Dim NumericTemp As Object = tempObjNA
			Dim TEXdON As Double = Val(ObjectNA.Text)
			If TEXdON < -1 Then
				tempObjNA = CDbl(NumericTemp)
			ElseIf TEXdON < 0 Then 
				tempObjNA = System.Math.Abs(TEXdON)
			ElseIf TEXdON = 0 Then 
				tempObjNA = 0.01
			ElseIf TEXdON <= 1 Then 
				tempObjNA = TEXdON
			ElseIf TEXdON > 1 Then 
				tempObjNA = CDbl(NumericTemp)
			End If
			' Aperture mode 2 is object NA, marked by MK2.
			tempSysApertureSpec = 2
			
			Mk1.Text = ""
			MK2.Text = "*"
			MK3.Text = ""
			MK4.Text = ""
			
			If System.Math.Abs(tempObjNA) >= 100000 Or System.Math.Abs(tempObjNA) < 0.00001 Then
				ObjectNA.Text = VB6.Format(tempObjNA, "0.000000E+00")
			Else
				ObjectNA.Text = VB6.Format(tempObjNA, "#####0.000000")
			End If
			ObjectNA.Text = VB6.Format(ObjectNA.Text, "@@@@@@@@@@@@@@@@")
			ApertSet()
			eventArgs.Handled = True
			ObjectNA.SelectAll()
		ElseIf InChar = EnterChar And TempText = "" Then
			eventArgs.Handled = True
		Else
			InpFloat(ObjectNA, 16, InChar, 0)
			eventArgs.Handled = True
			ObjectNA.SelectionStart = ObjectNA.TextLength
		End If
	End Sub
	
	
	Private Sub ObjectNA_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ObjectNA.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			ObjectNA.Text = ObjectNA.Tag
			ObjectNA.SelectAll()
			
		End If
	End Sub
	
	
	''' <summary>
	''' Applies the same clamping and mode switch as the Enter path when focus leaves with an edit
	''' pending.
	''' </summary>
	Private Sub ObjectNA_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ObjectNA.Leave
		
		If TempText <> "" Then
			TempText = ""
			
			
			TempText = ""
			
			' Clamping follows the KeyPress rule: values from -1 to 1 are accepted with the sign
			' dropped, 0 becomes 0.01, and anything outside that range keeps the old value.
			Dim NumericTemp As Object = tempObjNA
			Dim TEXdON As Double = Val(ObjectNA.Text)
			If TEXdON < -1 Then
				tempObjNA = CDbl(NumericTemp)
			ElseIf TEXdON < 0 Then 
				tempObjNA = System.Math.Abs(TEXdON)
			ElseIf TEXdON = 0 Then 
				tempObjNA = 0.01
			ElseIf TEXdON <= 1 Then 
				tempObjNA = TEXdON
			ElseIf TEXdON > 1 Then 
				tempObjNA = CDbl(NumericTemp)
			End If
			
			tempSysApertureSpec = 2
			
			Mk1.Text = ""
			MK2.Text = "*"
			MK3.Text = ""
			MK4.Text = ""
			
			If System.Math.Abs(tempObjNA) >= 100000 Or System.Math.Abs(tempObjNA) < 0.00001 Then
				ObjectNA.Text = VB6.Format(tempObjNA, "0.000000E+00")
			Else
				ObjectNA.Text = VB6.Format(tempObjNA, "#####0.000000")
			End If
			ObjectNA.Text = VB6.Format(ObjectNA.Text, "@@@@@@@@@@@@@@@@")
			ApertSet()
		ElseIf TempText = "" Then
		End If
	End Sub
	
	Private Sub SemiFieldAngle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SemiFieldAngle.Click
		SemiFieldAngle.SelectionStart = SemiFieldAngle.TextLength
		SemiFieldAngle.SelectAll()
	End Sub
	
	Private Sub SemiFieldAngle_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SemiFieldAngle.Enter
		SemiFieldAngle.SelectionStart = SemiFieldAngle.TextLength
		SemiFieldAngle.Tag = SemiFieldAngle.Text
		SemiFieldAngle.SelectAll()
	End Sub
	
	''' <summary>
	''' Down goes to ObjectHeight when it is enabled and to GaussImHeight otherwise. Up goes to
	''' WorkFnbr and Right goes to AstopNbr. All other keys are marked handled.
	''' </summary>
	Private Sub SemiFieldAngle_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SemiFieldAngle.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
				If ObjectHeight.Enabled = True Then
					ObjectHeight.Focus()
				Else
					GaussImHeight.Focus()
				End If
			Case System.Windows.Forms.Keys.Up
				WorkFnbr.Focus()
			Case System.Windows.Forms.Keys.Right
				AstopNbr.Focus()
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	
	Private Sub SemiFieldAngle_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SemiFieldAngle.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim EnterChar As String
		Dim InChar As String = Chr(KeyAscii)
		EnterChar = vbCr
		
		If InChar = EnterChar And TempText <> "" Then
			' These are late-bound Object values, allowed because Option Strict is off.
			Dim AbsFANG, TEXFd00000001 As Object
			TEXFd00000001 = Val(SemiFieldAngle.Text)
			AbsFANG = System.Math.Abs(TEXFd00000001)
			
			' An angle of 90 degrees or more in either sign is refused with a message. TempText is
			' not cleared, so the edit stays pending and focus stays on the box for another try.
			If AbsFANG >= 90 Then
				If Language = "ENG" Then
					MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OKOnly, AppName)
				Else
					MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OKOnly, AppName)
				End If
				SemiFieldAngle.Focus()
				eventArgs.Handled = True
			Else
				' Zero becomes 0.00001 degree. That value is not below 0.00001, so it displays in
				' fixed form as 0.000010.
				If TEXFd00000001 = 0# Then
					tempFANG = 0.00001
				Else
					tempFANG = TEXFd00000001
				End If
				TempText = ""
				
				' Field mode 1 is the semi-field angle, marked by MK5. Committing here moves the
				' marker off MK6, the object-height mode.
				tempSysFieldSpec = 1
				
				MK5.Text = "*"
				MK6.Text = ""
				MK7.Text = ""
				
				If System.Math.Abs(tempFANG) >= 100000 Or System.Math.Abs(tempFANG) < 0.00001 Then
					SemiFieldAngle.Text = VB6.Format(tempFANG, "0.000000E+00")
				Else
					SemiFieldAngle.Text = VB6.Format(tempFANG, "#####0.000000")
				End If
				SemiFieldAngle.Text = VB6.Format(SemiFieldAngle.Text, "@@@@@@@@@@@@@@@@")
				FieldSet()
				eventArgs.Handled = True
				SemiFieldAngle.SelectAll()
			End If
		ElseIf InChar = EnterChar And TempText = "" Then
			eventArgs.Handled = True
		Else
			InpFloat(SemiFieldAngle, 16, InChar, 1)
			eventArgs.Handled = True
			SemiFieldAngle.SelectionStart = SemiFieldAngle.TextLength
		End If
	End Sub
	
	
	Private Sub SemiFieldAngle_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SemiFieldAngle.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			SemiFieldAngle.Text = SemiFieldAngle.Tag
			SemiFieldAngle.SelectAll()
		End If
	End Sub
	
	
	''' <summary>
	''' Applies the same 90-degree check as Enter when focus leaves. On refusal, Focus() pulls the
	''' user back to this box.
	''' </summary>
	Private Sub SemiFieldAngle_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SemiFieldAngle.Leave
		
		If TempText <> "" Then
			Dim TEXF00000001 As Double = Val(SemiFieldAngle.Text)
			If System.Math.Abs(TEXF00000001) >= 90 Then 
				If Language = "ENG" Then
					MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OKOnly, AppName)
				Else
					MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OKOnly, AppName)
				End If
				SemiFieldAngle.Focus()
			Else
				If TEXF00000001 = 0 Then
					tempFANG = 0.00001
				Else
					tempFANG = TEXF00000001
				End If
				TempText = ""
				
				tempSysFieldSpec = 1
				
				MK5.Text = "*"
				MK6.Text = ""
				MK7.Text = ""
				
				If System.Math.Abs(tempFANG) >= 100000 Or System.Math.Abs(tempFANG) < 0.00001 Then
					SemiFieldAngle.Text = VB6.Format(tempFANG, "0.000000E+00")
				Else
					SemiFieldAngle.Text = VB6.Format(tempFANG, "#####0.000000")
				End If
				SemiFieldAngle.Text = VB6.Format(SemiFieldAngle.Text, "@@@@@@@@@@@@@@@@")
				FieldSet()
			End If
		ElseIf TempText = "" Then
		End If
	End Sub
	
	
	Private Sub WorkFnbr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorkFnbr.Click
		WorkFnbr.SelectionStart = WorkFnbr.TextLength
		WorkFnbr.SelectAll()
	End Sub
	
	Private Sub WorkFnbr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorkFnbr.Enter
		WorkFnbr.SelectionStart = WorkFnbr.TextLength
		WorkFnbr.Tag = WorkFnbr.Text
		WorkFnbr.SelectAll()
	End Sub
	
	''' <summary>
	''' Down goes to SemiFieldAngle when |tempSysObj| is at least 1e8 and to ObjectHeight otherwise.
	''' Right goes to P_SysMag.
	''' </summary>
	Private Sub WorkFnbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles WorkFnbr.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up
				ImageNA.Focus()
			Case System.Windows.Forms.Keys.Down
				If System.Math.Abs(tempSysObj) >= 100000000.0# Then
					SemiFieldAngle.Focus()
				Else
					ObjectHeight.Focus()
				End If
			Case System.Windows.Forms.Keys.Right
				P_SysMag.Focus()
			Case Else
				eventArgs.Handled = True
		End Select
	End Sub
	
	Private Sub WorkFnbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles WorkFnbr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim EnterChar As String
		Dim InChar As String = Chr(KeyAscii)
		EnterChar = vbCr
		
		If InChar = EnterChar And TempText <> "" Then
			TempText = ""
			
			' The previous F-number is kept for rejected input. Traced: -2 becomes 2, -0.5, 0 and
			' 0.3 all keep the old value, and 0.5 or more is accepted as typed.
			Dim NumericTemp As Object = tempFNBY
			Dim TEXFNP As Double = Val(WorkFnbr.Text)
			If TEXFNP < -0.5 Then
				tempFNBY = System.Math.Abs(TEXFNP)
			ElseIf TEXFNP < 0 Then 
				tempFNBY = CDbl(NumericTemp)
			ElseIf TEXFNP = 0 Then 
				tempFNBY = CDbl(NumericTemp)
			ElseIf TEXFNP < 0.5 Then 
				tempFNBY = CDbl(NumericTemp)
			ElseIf TEXFNP >= 0.5 Then 
				tempFNBY = TEXFNP
			End If
			' Aperture mode 4 is marked by MK4. Committing it from a mode below 3 makes
			' ParaSetButton_Click clear the curvature solves.
			tempSysApertureSpec = 4
			
			Mk1.Text = ""
			MK2.Text = ""
			MK3.Text = ""
			MK4.Text = "*"
			
			If System.Math.Abs(tempFNBY) >= 100000 Or System.Math.Abs(tempFNBY) < 0.00001 Then
				WorkFnbr.Text = VB6.Format(tempFNBY, "0.000000E+00")
			Else
				WorkFnbr.Text = VB6.Format(tempFNBY, "#####0.000000")
			End If
			WorkFnbr.Text = VB6.Format(WorkFnbr.Text, "@@@@@@@@@@@@@@@@")
			ApertSet()
			eventArgs.Handled = True
			WorkFnbr.SelectAll()
		ElseIf InChar = EnterChar And TempText = "" Then
			eventArgs.Handled = True
		Else
			InpFloat(WorkFnbr, 16, InChar, 0)
			eventArgs.Handled = True
			WorkFnbr.SelectionStart = WorkFnbr.TextLength
		End If
	End Sub
	
	
	''' <summary>
	''' Escape restores the text saved in Tag on entry without committing anything.
	''' </summary>
	Private Sub WorkFnbr_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WorkFnbr.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			WorkFnbr.Text = WorkFnbr.Tag
			WorkFnbr.SelectAll()
		End If
	End Sub
	
End Class
