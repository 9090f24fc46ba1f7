' Handles editing of the Gaussian image height, image NA, system magnification and object height
' text boxes on the paraxial setup form, plus its close button. Where an Enter handler is present
' it saves the current text in Tag, and Escape on KeyUp puts that text back. Keystrokes other than
' Enter go through InpFloat. Enter or Leave commits only while the shared TempText is non-empty:
' the text is parsed with Val, checked or clamped, stored in a form-level temp variable, marked
' with a spec number and an asterisk label, reformatted into a right-aligned 16-character field,
' and passed on to FieldSet, ApertSet or SysMagSet. Arrow keys in KeyDown move focus between
' boxes, picking whichever of two targets is enabled.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Partial Friend Class ParaxialSetup
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
#End Region 

	''' <summary>
	''' Down goes to ParaSetButton and Right to AstopNbr; any other key, Left included, is marked
	''' handled.
	''' </summary>
	Private Sub GaussImHeight_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles GaussImHeight.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Up goes to whichever object-side field control is enabled.
        If KeyCode = System.Windows.Forms.Keys.Up Then
            If ObjectHeight.Enabled Then
                ObjectHeight.Focus()
            Else
                SemiFieldAngle.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            ParaSetButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            AstopNbr.Focus()
        Else
            ' Assigning 1 to Handled works as True because Option Strict is off.
            eventArgs.Handled = 1
        End If
	End Sub
	
	Private Sub GaussImHeight_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GaussImHeight.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ch, txt As String
		ch = VB.Chr(KeyAscii)
		' Enter commits only when TempText is non-empty; clearing it below means a second Enter
		' with no new typing falls to the branch that just swallows the key.
		If ch = vbCr And TempText <> "" Then
			Dim ObJHT As Object
			ObJHT = Val(GaussImHeight.Text)
			' Val returns 0 for empty or non-numeric text, so such input becomes the default
			' height 1, the same as an explicit 0.
			If ObJHT = 0 Then
				tempImgHT = 1 'Default setting
			Else
				tempImgHT = ObJHT 'Update to global temporary variable
			End If
			TempText = "" 'Set global flag to empty
			tempSysFieldSpec = 3 'Set 'Sys Field Specification' to 'Gauss HT'.
			MK5.Text = ""
			MK6.Text = ""
			' The asterisk moves to MK7 and MK5 and MK6 are cleared, in step with field spec 3.
			MK7.Text = "*"
			' Magnitudes of 100000 or more, or below 0.00001, use scientific notation, so 250000
			' becomes 2.500000E+05 while 12.5 becomes 12.500000; zero cannot reach here because it
			' was already replaced by 1.
			If System.Math.Abs(tempImgHT) >= 100000 Or System.Math.Abs(tempImgHT) < 0.00001 Then
				GaussImHeight.Text = tempImgHT.ToString("0.000000E+00")
			Else
				GaussImHeight.Text = tempImgHT.ToString("0.000000")
			End If
			' Sixteen @ placeholders right-align the text in a 16-character field padded with
			' leading spaces, so 12.500000 gets seven spaces in front.
			GaussImHeight.Text = VB6.Format(GaussImHeight.Text, "@@@@@@@@@@@@@@@@")
			' A nonzero curvature-solve entry at index Msurf - 1 only triggers a notice here; this
			' handler itself does not change iSolvCv before FieldSet runs.
			If iSolvCv(Msurf - 1) <> 0 Then
				If Language = "ENG" Then
					txt = "'Gaussian Image Height' and 'Curvature Solve' are not "
					txt = txt & vbCrLf & "specified simultaneously. 'Curvature Solve' is removed."
				Else
                    txt = "ガウス像高指定と曲率半径ソルブの両方を同時することは"    'Japanese
                    txt = txt & vbCrLf & "できません。曲率半径ソルブの指定は解除されます。"
				End If
				MsgBox(txt, , AppName)
			End If
            ' FieldSet runs after tempImgHT and tempSysFieldSpec are updated, so the new values
            ' are in place when it is called.
            FieldSet()
            eventArgs.Handled = 1
            GaussImHeight.SelectAll()
        ElseIf ch = vbCr And TempText = "" Then
            eventArgs.Handled = 1
        Else
            ' Every other character goes to InpFloat with 16 and 1 as its last arguments, and the
            ' caret is then moved to the end of the text.
            InpFloat(GaussImHeight, 16, ch, 1)
            eventArgs.Handled = 1
            GaussImHeight.SelectionStart = GaussImHeight.TextLength
        End If
	End Sub

	Private Sub GaussImHeight_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GaussImHeight.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			GaussImHeight.Text = CStr(GaussImHeight.Tag)
			GaussImHeight.SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Same commit as the Enter path of KeyPress, run when focus leaves with uncommitted text;
	''' nothing happens when TempText is empty.
	''' </summary>
	Private Sub GaussImHeight_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GaussImHeight.Leave
        Dim txt As String
        Dim ObjHT As Double
		If TempText <> "" Then
			ObjHT = Val(GaussImHeight.Text)
			If ObjHT = 0 Then
				tempImgHT = 1 'Default setting
			Else
				tempImgHT = ObjHT 'Update to global temporary variable
			End If
			TempText = "" 'Set global flag to empty
			tempSysFieldSpec = 3 'Set "Sys Field Specification" to "Gauss HT".
			MK5.Text = ""
			MK6.Text = ""
			MK7.Text = "*"

			If System.Math.Abs(tempImgHT) >= 100000 Or System.Math.Abs(tempImgHT) < 0.00001 Then
				GaussImHeight.Text = VB6.Format(tempImgHT, "0.000000E+00")
			Else
				GaussImHeight.Text = VB6.Format(tempImgHT, "#####0.000000")
			End If
			GaussImHeight.Text = VB6.Format(GaussImHeight.Text, "@@@@@@@@@@@@@@@@")
			If iSolvCv(Msurf - 1) <> 0 Then
				If Language = "ENG" Then
					txt = "'Gaussian Image Height' and 'Curvature Solve' are not "
					txt = txt & vbCrLf & "specified simultaneously. 'Curvature Solve' is removed."
				Else
                    txt = "ガウス像高指定と曲率半径ソルブの両方を同時することは"    'Japanese
                    txt = txt & vbCrLf & "できません。曲率半径ソルブの指定は解除されます。"
				End If
				MsgBox(txt, , AppName)
			End If
            FieldSet()
        ElseIf TempText = "" Then

        End If
	End Sub
	
	''' <summary>
	''' SelectionStart is set but then overridden by SelectAll, so a click leaves the whole text
	''' selected.
	''' </summary>
	Private Sub ImageNA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImageNA.Click
		ImageNA.SelectionStart = ImageNA.TextLength
		ImageNA.SelectAll()
	End Sub
	
	Private Sub ImageNA_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImageNA.Enter
		ImageNA.SelectionStart = ImageNA.TextLength
		' Tag keeps the text as it was on entry, and KeyUp restores it when Escape is pressed.
		ImageNA.Tag = ImageNA.Text
		ImageNA.SelectAll()
	End Sub
	
	Private Sub ImageNA_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ImageNA.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            If ObjectNA.Enabled Then
                ObjectNA.Focus()
            Else
                EntBeamRad.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            WorkFnbr.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            P_SysMag.Focus()
        Else
            eventArgs.Handled = 1
        End If
	End Sub
	
    ''' <summary>
    ''' Commits an image numerical aperture, keeping it within the range greater than 0 and at most
    ''' 1, and sets aperture spec 3 before ApertSet runs.
    ''' </summary>
    Private Sub ImageNA_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImageNA.KeyPress
        Dim tempNA As Object
		Dim NAV As Double
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ch, txt As String
		ch = VB.Chr(KeyAscii)
		If ch = vbCr And TempText <> "" Then
			TempText = "" 'Set global flag TempText to empty
			' The old value is saved first so that an out-of-range entry can put it back.
			tempNA = tempImgNA 'Save to local variable before change
			NAV = Val(ImageNA.Text)
			' Below -1 or above 1 keeps the previous NA, -1 up to 0 is made positive (-0.25
			' becomes 0.25), 0 or unparsable text becomes 0.01, and anything above 0 up to 1 is
			' accepted as typed.
			If NAV < -1 Then
				tempImgNA = tempNA 'Restore by local variable
			ElseIf NAV < 0 Then
				tempImgNA = System.Math.Abs(NAV)
			ElseIf NAV = 0 Then
				tempImgNA = 0.01
			ElseIf NAV <= 1 Then
				tempImgNA = NAV
			ElseIf NAV > 1 Then
				tempImgNA = tempNA 'Restore by local variable
			End If
			' Aperture spec 3 goes with the asterisk on MK3, while Mk1, MK2 and MK4 are cleared.
			tempSysApertureSpec = 3
            Mk1.Text = ""
            MK2.Text = ""
            MK3.Text = "*"
            MK4.Text = ""
            If System.Math.Abs(tempImgNA) >= 100000 Or System.Math.Abs(tempImgNA) < 0.00001 Then
                ImageNA.Text = VB6.Format(tempImgNA, "0.000000E+00")
            Else
                ImageNA.Text = VB6.Format(tempImgNA, "#####0.000000")
            End If
            ImageNA.Text = VB6.Format(ImageNA.Text, "@@@@@@@@@@@@@@@@")
			ApertSet()
            eventArgs.Handled = 1
            ImageNA.SelectAll()
        ElseIf ch = vbCr And TempText = "" Then
            eventArgs.Handled = 1
        Else
            ' InpFloat gets 0 as its last argument here, whereas the height and magnification
            ' boxes pass 1.
            InpFloat(ImageNA, 16, ch, 0)
            eventArgs.Handled = 1
            ImageNA.SelectionStart = ImageNA.TextLength
        End If
	End Sub
	
	Private Sub ImageNA_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ImageNA.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			ImageNA.Text = CStr(ImageNA.Tag)
			ImageNA.SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Applies the same clamp and commit as the Enter path of ImageNA_KeyPress on focus loss; for
	''' example, typing 1.5 leaves tempImgNA and the shown value at the previous NA.
	''' </summary>
	Private Sub ImageNA_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImageNA.Leave
		Dim tempNA As Object
		Dim NAV As Double
        If TempText <> "" Then
            TempText = "" 'Set global flag TempText to empty
            tempNA = tempImgNA 'Save to local variable before change
            NAV = Val(ImageNA.Text)
            If NAV < -1 Then
                tempImgNA = tempNA 'Restore by local variable
            ElseIf NAV < 0 Then
                tempImgNA = System.Math.Abs(NAV)
            ElseIf NAV = 0 Then
                tempImgNA = 0.01
            ElseIf NAV <= 1 Then
                tempImgNA = NAV
            ElseIf NAV > 1 Then
                tempImgNA = tempNA 'Restore by local variable
            End If
            tempSysApertureSpec = 3
            Mk1.Text = ""
            MK2.Text = ""
            MK3.Text = "*"
            MK4.Text = ""
            If System.Math.Abs(tempImgNA) >= 100000 Or System.Math.Abs(tempImgNA) < 0.00001 Then
                ImageNA.Text = VB6.Format(tempImgNA, "0.000000E+00")
            Else
                ImageNA.Text = VB6.Format(tempImgNA, "#####0.000000")
            End If
            ImageNA.Text = VB6.Format(ImageNA.Text, "@@@@@@@@@@@@@@@@")
            ApertSet()
        ElseIf TempText = "" Then

        End If
    End Sub
	
	Private Sub ObjectHeight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjectHeight.Click
		ObjectHeight.SelectionStart = ObjectHeight.TextLength
		ObjectHeight.SelectAll()
	End Sub
	
	Private Sub ObjectHeight_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjectHeight.Enter
		ObjectHeight.SelectionStart = ObjectHeight.TextLength
		ObjectHeight.Tag = ObjectHeight.Text
		ObjectHeight.SelectAll()
	End Sub
	
	''' <summary>
	''' Up goes to SemiFieldAngle, Down to GaussImHeight and Right to AstopNbr; other keys are
	''' marked handled.
	''' </summary>
	Private Sub ObjectHeight_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ObjectHeight.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            SemiFieldAngle.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            GaussImHeight.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            AstopNbr.Focus()
        Else
            eventArgs.Handled = 1
        End If
	End Sub
	
	Private Sub P_SysMag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P_SysMag.Click
		P_SysMag.SelectionStart = P_SysMag.TextLength
		P_SysMag.SelectAll()
	End Sub
	
	Private Sub P_SysMag_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P_SysMag.Enter
		P_SysMag.SelectionStart = P_SysMag.TextLength
		P_SysMag.Tag = P_SysMag.Text
		P_SysMag.SelectAll()
	End Sub
	
	Private Sub P_SysMag_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles P_SysMag.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Up has nowhere to go from this top field and is left unhandled.
        If KeyCode = System.Windows.Forms.Keys.Down Then
            AstopNbr.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            Exit Sub
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            If EntBeamRad.Enabled Then
                EntBeamRad.Focus()
            Else
                ObjectNA.Focus()
            End If
        Else
            eventArgs.Handled = 1
        End If

	End Sub
	
	''' <summary>
	''' Commits a system magnification. Zero is refused outright; otherwise SysMagSet0 is called
	''' with the candidate and fills Value, which the messages treat as the object distance, and a
	''' result of 0 or less is refused too.
	''' </summary>
	Private Sub P_SysMag_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles P_SysMag.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim ch As String
		ch = VB.Chr(KeyAscii)
        Dim SysMAG As Object
        Dim Value, SyToObDist As Double
		If ch = vbCr And TempText <> "" Then
			SysMAG = Val(P_SysMag.Text)
			If System.Math.Abs(SysMAG) = 0 Then
                If Language = "ENG" Then
                    MsgBox("Zero is invalid.", , AppName)
                Else
                    MsgBox("ゼロ値は不適切です。", , AppName)
                End If
                eventArgs.Handled = 1
                TempText = ""
                P_SysMag.SelectAll()
                ' Sending Escape raises KeyUp for Escape on the focused box, which restores the
                ' Tag text saved on entry; TempText was already cleared, so the refused value is
                ' never committed.
                SendKeys.Send("{ESC}")
            Else
                SysMagSet0(SysMAG, Value, SyToObDist)
                If Value <= 0 Then
                    If Language = "ENG" Then
                        MsgBox("Adjust to be Object Distance > 0.", , AppName)
                    Else
                        MsgBox("物体距離が正値になりません。", , AppName)
                    End If
                    eventArgs.Handled = 1
                    TempText = ""
                    P_SysMag.SelectAll()
                    SendKeys.Send("{ESC}")
                Else
                    ' tempSysMag is written only after both checks pass and before SysMagSet,
                    ' ApertSet and FieldSet run in that order.
                    tempSysMag = SysMAG
                    TempText = "" 'Flag is reset
                    If SysMAG = 0 Then
                        P_SysMag.Text = VB6.Format(SysMAG, "#####0.000000")
                    ElseIf System.Math.Abs(SysMAG) >= 100000 Or System.Math.Abs(SysMAG) < 0.00001 Then
                        P_SysMag.Text = VB6.Format(SysMAG, "0.000000E+00")
                    Else
                        P_SysMag.Text = VB6.Format(SysMAG, "#####0.000000")
                    End If
                    P_SysMag.Text = VB6.Format(P_SysMag.Text, "@@@@@@@@@@@@@@@@")
                    SysMagSet()
                    ApertSet() 'Add 23/03/26
                    FieldSet()
                    ' An object distance of 1e8 or more enables SemiFieldAngle and disables
                    ' ObjectHeight and ObjectNA; a smaller one disables SemiFieldAngle, enables
                    ' ObjectHeight and leaves ObjectNA's state unchanged.
                    If Value >= 100000000.0# Then
                        Me.Controls("SemiFieldAngle").Enabled = True   'add 2010/02/14
                        Me.Controls("ObjectHeight").Enabled = False
                        Me.Controls("ObjectNA").Enabled = False
                    Else
                        Me.Controls("SemiFieldAngle").Enabled = False   'add 2010/02/14
                        Me.Controls("ObjectHeight").Enabled = True
                    End If

                    eventArgs.Handled = 1
                    P_SysMag.SelectAll()
                End If 'Value<=0
            End If

        ElseIf ch = vbCr And TempText = "" Then
            eventArgs.Handled = 1
        Else
            InpFloat(P_SysMag, 16, ch, 1)
            eventArgs.Handled = 1
            P_SysMag.SelectionStart = P_SysMag.TextLength
        End If
	End Sub
	
	Private Sub P_SysMag_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles P_SysMag.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			P_SysMag.Text = CStr(P_SysMag.Tag)
			P_SysMag.SelectAll()
		End If
    End Sub

    ''' <summary>
    ''' Focus-loss commit for the magnification box, with the same zero and object-distance checks
    ''' as KeyPress.
    ''' </summary>
    Private Sub P_SysMag_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles P_SysMag.Leave
        Dim SysMAG As Double
        Dim Value, SyToObDist As Double
        If TempText <> "" Then
            SysMAG = Val(P_SysMag.Text)
            If System.Math.Abs(SysMAG) = 0 Then
                If Language = "ENG" Then
                    MsgBox("Zero is Invalid.", , AppName)
                Else
                    MsgBox("ゼロ値は不適切です。", , AppName)
				End If
				' When focus is still on this box the check falls through; only when another
				' control is active is the TempText content put back, focus returned, Escape sent
				' and the handler left.
				If Me.ActiveControl.Name = "P_SysMag" Then
				Else
					P_SysMag.Text = TempText
					TempText = ""
					P_SysMag.Focus()
					P_SysMag.SelectAll()
					SendKeys.Send("{ESC}")
					Exit Sub
				End If
            End If

            SysMAG = Val(P_SysMag.Text)
            SysMagSet0(SysMAG, Value, SyToObDist)
            If Value <= 0 Then
                If Language = "ENG" Then
                    MsgBox("Adjust to be Object Distance > 0.", , AppName)
                Else
                    MsgBox("物体距離が正値になりません。", , AppName)
				End If
				If Me.ActiveControl.Name = "P_SysMag" Then
				Else
					P_SysMag.Text = TempText
					TempText = ""
					P_SysMag.Focus()
					P_SysMag.SelectAll()
					SendKeys.Send("{ESC}")
					Exit Sub
				End If
			End If
		End If
		' Reached when TempText is still set after the checks: stores tempSysMag, reformats the
		' box, clears the flag, then calls SysMagSet, ApertSet and FieldSet; unlike KeyPress, this
		' path leaves the enabled states of SemiFieldAngle, ObjectHeight and ObjectNA as they are.
		If TempText <> "" Then
			SysMAG = Val(P_SysMag.Text)
			tempSysMag = SysMAG
			If SysMAG = 0 Then
				P_SysMag.Text = VB6.Format(SysMAG, "#####0.000000")
			ElseIf System.Math.Abs(SysMAG) >= 100000 Or System.Math.Abs(SysMAG) < 0.00001 Then 
				P_SysMag.Text = VB6.Format(SysMAG, "0.000000E+00")
			Else
				P_SysMag.Text = VB6.Format(SysMAG, "#####0.000000")
			End If
			P_SysMag.Text = VB6.Format(P_SysMag.Text, "@@@@@@@@@@@@@@@@")
			TempText = "" 'Flag is reset
			SysMagSet()
			ApertSet() 'Add 23/03/26
            FieldSet()

        ElseIf TempText = "" Then

        End If
	End Sub
	
	Private Sub ParaCloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ParaCloseButton.Click
        ' MIVIRO is enabled again after this dialog closes.
        Close()
        MIVIRO.Enabled = True
    End Sub
End Class
