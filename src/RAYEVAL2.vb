' Dialog that collects the inputs for a ray fan numeric analysis: the object height as a fraction
' of the field, a focus shift, and the lower limit, upper limit and ray count of a Y fan and an X
' fan. Every numeric box follows one pattern. Enter saves its text in Tag so Escape can restore
' it. KeyPress hands typed characters to InpFloat or InpInt and reformats the box when Enter is
' pressed. Leave reformats the box right-aligned, and arrow keys move focus around the grid of
' boxes. Execute validates the boxes, sets the shared trace settings and calls one of three
' fan-trace routines; if a chief ray is found, the dialog hides and shows Rout modally. MIVIRO and
' LensDrawG stay disabled from Load until FormClosed.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class RayEval2
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Closes the Rout, Mout and AbeDrawG1 windows before the dialog itself, so none of those three
	''' output windows stays open after Cancel.
	''' </summary>
	Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        Rout.Close()
        Mout.Close()
        AbeDrawG1.Close()
        Close()
        ' FormClosed also re-enables MIVIRO, and in addition re-enables LensDrawG and focuses
        ' MIVIRO.Lens.
        MIVIRO.Enabled = True
    End Sub

    ''' <summary>
    ''' Arrow-key navigation from Cancel: Up goes to the X ray count and Left goes back to Execute.
    ''' </summary>
    Private Sub CloseButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CloseButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            RayXNbrBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            ExeButton.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Validates in a fixed order: Y limit order, Y range, X limit order, X range, the two ray
    ''' counts, then the field angle. The first failure shows a message, focuses the offending box
    ''' and returns with nothing traced. Only after all checks pass does it set the fan globals, run
    ''' one trace routine on this form and, when a chief ray is found, hand over to Rout.
    ''' </summary>
    Private Sub ExeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExeButton.Click
        Dim PageFlag As Object
        Dim VJYlo, VJYup As Double
        Dim VJXlo, VJXup As Double
        Dim NX, NY, LP As Short
        Dim LF As String
        Dim WAY As Double

        VJYlo = Val(RayYloBox.Text)
        VJYup = Val(RayYupBox.Text)


        ' Equal limits pass this test. Only a lower limit above the upper one is rejected, and
        ' this check runs before any range check.
        If VJYlo > VJYup Then
            If Language = "ENG" Then
                MsgBox(Prompt:="(Y-Up Lim) is smaller than (Y-Low Lim).", Buttons:=MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, Title:=AppName)
            Else
                MsgBox(Prompt:="Y-光線束の下限値より上限値が小さい", Buttons:=MsgBoxStyle.Exclamation, Title:=AppName)
            End If
            RayYloBox.Focus()
            Exit Sub
        End If

        ' In wide ray-aiming mode (RayAiming = 1) both limits must lie in -1..1 inclusive. For
        ' example, 1.0 passes and 1.01 is rejected; in other modes any ordered pair is accepted.
        If RayAiming = 1 Then
            If Language = "ENG" Then

                If VJYlo < -1 Or VJYlo > 1 Then
                    MsgBox(Prompt:="It should be -1.0<=(Low Lim)<=1.0 for Wide Ray Aiming mode.", Buttons:=MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, Title:=AppName)
                    RayYloBox.Focus()
                    Exit Sub
                End If


                If VJYup < -1 Or VJYup > 1 Then
                    MsgBox(Prompt:="It should be -1.0<=(Up Lim)<=1.0 for Wide Ray Aiming mode.", Buttons:=MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, Title:=AppName)
                    RayYupBox.Focus()
                    Exit Sub
                End If
            Else
                If VJYlo < -1 Or VJYlo > 1 Then
                    MsgBox(Prompt:="光線照準が‘広角’モードのとき-1.0≦下限値≦1.0が必要です。", Buttons:=MsgBoxStyle.Exclamation, Title:=AppName)
                    RayYloBox.Focus()
                    Exit Sub
                End If


                If VJYup < -1 Or VJYup > 1 Then
                    MsgBox(Prompt:="光線照準が‘広角’のとき-1.0≦上限値≦1.0が必要です。", Buttons:=MsgBoxStyle.Exclamation, Title:=AppName)
                    RayYupBox.Focus()
                    Exit Sub
                End If
            End If
        End If
        ' The X limits get the same order check and wide-mode range check as the Y limits above.
        VJXlo = Val(RayXloBox.Text)
        VJXup = Val(RayXupBox.Text)
        If VJXlo > VJXup Then
            If Language = "ENG" Then
                MsgBox(Prompt:="(X-Up Lim) is smaller than (X-Low Lim).", Buttons:=MsgBoxStyle.Exclamation, Title:=AppName)
            Else
                MsgBox(Prompt:="X-光線束の下限値より上限値が小さい", Title:=AppName)
            End If
            RayXloBox.Focus()
            Exit Sub
        End If
        If RayAiming = 1 Then
            If Language = "ENG" Then
                If VJXlo < -1 Or VJXlo > 1 Then
                    MsgBox(Prompt:="It should be -1.0<=(Low Lim)<=1.0 for Wide Ray Aiming mode.", Buttons:=MsgBoxStyle.Exclamation, Title:=AppName)
                    RayXloBox.Focus()
                    Exit Sub
                End If
                If VJXup < -1 Or VJXup > 1 Then
                    MsgBox(Prompt:="It should be -1.0<=(Up Lim)<=1.0 for Wide Ray Aiming mode.", Buttons:=MsgBoxStyle.Exclamation, Title:=AppName)
                    RayXupBox.Focus()
                    Exit Sub
                End If
            Else
                If VJXlo < -1 Or VJXlo > 1 Then
                    MsgBox(Prompt:="光線照準が‘広角’モードのとき-1.0≦下限値≦1.0が必要です。", Buttons:=MsgBoxStyle.Exclamation, Title:=AppName)
                    RayXloBox.Focus()
                    Exit Sub
                End If
                If VJXup < -1 Or VJXup > 1 Then
                    MsgBox(Prompt:="光線照準が‘広角’モードのとき-1.0≦上限値≦1.0が必要です。", Buttons:=MsgBoxStyle.Exclamation, Title:=AppName)
                    RayXupBox.Focus()
                    Exit Sub
                End If
            End If

        End If

        ' Each fan may have 1 to 21 rays. An empty or non-numeric box gives Val = 0 and is
        ' rejected.
        If Language = "ENG" Then
            ' With Option Strict Off, the Double from Val is converted to Short here with
            ' rounding, so a typed 3.6 becomes 4 before the 1..21 test.
            NY = Val(RayYNbrBox.Text)
            If NY <= 0 Or NY > 21 Then
                ' The box has OK and Cancel buttons, but the choice is not read. Either button
                ' leads to the same focus-and-exit.
                MsgBox(Prompt:="Number of Rays is invalid.", Buttons:=MsgBoxStyle.OkCancel, Title:=AppName)
                RayYNbrBox.Focus()
                Exit Sub
            End If
            NX = Val(RayXNbrBox.Text)
            If NX <= 0 Or NX > 21 Then
                MsgBox(Prompt:="Number of Rays is invalid.", Buttons:=MsgBoxStyle.OkCancel, Title:=AppName)
                RayXNbrBox.Focus()
                Exit Sub
            End If
        Else
            NY = Val(RayYNbrBox.Text)
            If NY <= 0 Or NY > 21 Then
                MsgBox(Prompt:="Y-光線束の光線本数が範囲外です。", Buttons:=MsgBoxStyle.OkCancel, Title:=AppName)
                RayYNbrBox.Focus()
                Exit Sub
            End If
            NX = Val(RayXNbrBox.Text)
            If NX <= 0 Or NX > 21 Then
                MsgBox(Prompt:="X-光線束の光線本数が範囲外です。", Title:=AppName)
                RayXNbrBox.Focus()
                Exit Sub
            End If
        End If


        ' Only entry 0 of the field arrays is filled by this dialog, so the count of fan fields is
        ' fixed at one.
        NFanField = 1


        FanObjYV(0) = Val(RayObjY(0).Text)
        ' The angle check and conversion run only in wide mode and only when the magnitude of
        ' Th(0) is at least 100000000; otherwise TempObjHtRates(0) is left as it was.
        If RayAiming = 1 And Math.Abs(Th(0)) >= 100000000 Then
            ' WAY is the field angle in degrees, found by scaling FANG by the object-height
            ' fraction. For example, FANG = 30 and a fraction of 0.5 give WAY = 15.
            WAY = FANG * FanObjYV(0)
            If Math.Abs(WAY) >= 90 Then
                If Language = "ENG" Then
                    MsgBox(Prompt:="Field Angle must be less than 90deg.", Title:=AppName)
                Else
                    MsgBox(Prompt:="90度以上の角度が指定されました", Title:=AppName)
                End If
                RayObjY(0).Focus()
                Exit Sub
            End If
            ' Converts the angle fraction into a ratio of tangents (degrees to radians via
            ' pi/180). Tracing 15 and 30: tan 15° = 0.2679 and tan 30° = 0.5774, so
            ' TempObjHtRates(0) = 0.4641 rather than the linear 0.5.
            WAY = Math.Tan(WAY * 3.14159265358979 / 180) / Math.Tan(FANG * 3.14159265358979 / 180)
            TempObjHtRates(0) = WAY
        End If

        'RayInterFace = 11 (指定物体高の収差）、13 (RayAberration from RadiusRate Grid)
        RayInterFace = 11
        ' LP and PageFlag both start at zero for every call of the trace routine below.
        LP = 0
        PageFlag = 0

        ' Exactly one routine runs. Wide aiming takes priority, and otherwise AplanaticAiming = 0
        ' picks the ordinary trace and any other value the aplanatic one.
        If RayAiming = 1 Then
            RayFanWideAngle(Me, LP, PageFlag)
        ElseIf AplanaticAiming = 0 Then
            RayFanTrace(Me, LP, PageFlag)
        Else
            RayFanAplanatic(Me, LP, PageFlag)
        End If

        ' A nonzero ChiefRayError from the trace aborts before the dialog is hidden or any window
        ' is disabled, so the user can change the object height and try again.
        If ChiefRayError <> 0 Then
            If Language = "ENG" Then
                LF = "Chief ray not found."
            Else
                LF = "指定物点に対する主光線を追跡できません"
            End If
            MsgBox(Prompt:=LF, Title:=AppName)
            RayInterFace = 11
            ' Resets the cursor on the failure path, matching the reset after Rout closes on the
            ' success path.
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        ' The wait cursor is set only after tracing has finished, while Rout is prepared and
        ' shown.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        CurrentWave = 1

        ' The dialog is hidden only after a successful trace, and the other windows stay disabled.
        ' FormClosed undoes the MIVIRO and LensDrawG changes under the same LensDrawnFlag test.
        Me.Visible = False
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False

        ' Rout is set to hide its graph menu and show its copy item for this numeric output. It is
        ' owned by MIVIRO, and ShowDialog blocks here until Rout closes.
        Rout.MnuGraph.Visible = False
        Rout.Copy.Visible = True
        Rout.Owner = MIVIRO
        Rout.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Arrow-key navigation from Execute: Up goes to the X ray count and Right goes to Cancel.
    ''' </summary>
    Private Sub ExeButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ExeButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            RayXNbrBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            CloseButton.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Each time this dialog becomes active, any open Rout window is closed, so results from an
    ''' earlier run are not left beside the inputs.
    ''' </summary>
    Private Sub RayEval2_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        Rout.Close()
    End Sub

    ''' <summary>
    ''' Joined in New. Fills the boxes from the values of the last run (a lens file sets them when
    ''' it opens) in the format each box uses on Leave, and keeps the main windows disabled until
    ''' FormClosed.
    ''' </summary>
    Private Sub RayEval2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The help file is looked up in the hlp folder beside the application; Help_Click relies
        ' on this namespace.
        HelpProvider1.HelpNamespace = My.Application.Info.DirectoryPath & "\hlp\MIVIRO.chm"
        If Language = "ENG" Then
            Text = "Ray Fan Numeric Analysis"
            MenuClose.Text = "Close" : Help.Text = "Help"
            ExeButton.Text = "Execute" : CloseButton.Text = "Cancel"
            LabelP1.Text = "Focus Shift"
            MidashiLabel1.Text = "Object height (fraction of the field)" : ObjYLabel.Text = "Y Obj Ht"
            MidashiLabe2.Text = "Ray fans (limits are fractions of the entrance aperture)"
            Label1.Text = "Y-Fan" : Label3.Text = "X-Fan"
            RayLabel1.Text = "Y-Low Lim" : RayLabel2.Text = "Y-Up Lim" : RayLabel3.Text = "Nbr of Rays(Max21)"
            RayLabel4.Text = "X-Low Lim" : RayLabel5.Text = "X-Up Lim" : RayLabel6.Text = "Nbr of Rays(Max21)"
        End If
        ' Str gives non-negative numbers a leading space; the Leave handler's Val ignores it and
        ' the Leave formatting replaces it.
        RayObjY(0).Text = Str(FanObjYV(0)) : RayObjY_Leave(RayObjY(0), eventArgs)
        Parm1Box.Text = Str(DefocusZ) : Parm1Box_Leave(Parm1Box, eventArgs)
        RayYloBox.Text = Str(RayYloV) : RayYloBox_Leave(RayYloBox, eventArgs)
        RayYupBox.Text = Str(RayYupV) : RayYupBox_Leave(RayYupBox, eventArgs)
        ' The ray counts are assigned without Str and converted implicitly. The nbr Leave handler
        ' only right-pads them and does not apply the "###0" format.
        RayYNbrBox.Text = RayYNbrV : RayYNbrBox_Leave(RayYNbrBox, eventArgs)
        RayXloBox.Text = Str(RayXloV) : RayXloBox_Leave(RayXloBox, eventArgs)
        RayXupBox.Text = Str(RayXupV) : RayXupBox_Leave(RayXupBox, eventArgs)
        RayXNbrBox.Text = RayXNbrV : RayXNbrBox_Leave(RayXNbrBox, eventArgs)
        ' TopMost keeps the dialog above the disabled main windows for as long as it is open.
        TopMost = True
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs however the dialog closes, whether by Cancel, the menu or the window box. It undoes
    ''' both disables from Load under the same LensDrawnFlag test and returns focus to MIVIRO.Lens.
    ''' </summary>
    Private Sub RayEval2_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
        MIVIRO.Lens.Focus()
    End Sub

    ''' <summary>
    ''' Synthesizes an F1 key press and release, so HelpProvider1 opens the help file as if the user
    ''' had pressed F1 in the focused control.
    ''' </summary>
    Public Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
        Win7IntFace.KeybdEvent(VK_F1, 0, &H0, 0)
        Win7IntFace.KeybdEvent(VK_F1, 0, KEYEVENTF_KEYUP, 0)
    End Sub

    ''' <summary>
    ''' Does the same as CloseButton_Click, for the menu item.
    ''' </summary>
    Public Sub MenuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuClose.Click
        Rout.Close()
        Mout.Close()
        AbeDrawG1.Close()
        Close()
        MIVIRO.Enabled = True
    End Sub

    ''' <summary>
    ''' Clicking selects the whole value, so typing replaces it rather than inserting into it.
    ''' </summary>
    Private Sub Parm1Box_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Parm1Box.Click
		Parm1Box.SelectAll()
	End Sub
	
	''' <summary>
	''' Tag holds the text as it was on entry; KeyUp restores it when Escape is pressed.
	''' </summary>
	Private Sub Parm1Box_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Parm1Box.Enter
		Parm1Box.Tag = Parm1Box.Text
		Parm1Box.SelectAll()
	End Sub
	
	''' <summary>
	''' Focus-shift box: Up goes to the object height and Down goes to the Y fan row.
	''' </summary>
	Private Sub Parm1Box_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Parm1Box.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		If KeyCode = System.Windows.Forms.Keys.Up Then
			RayObjY(0).Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
			' The Y limit boxes can be disabled, and then Down skips straight to the Y ray count.
			If RayYloBox.Enabled = True Then
				RayYloBox.Focus()
			Else
				RayYNbrBox.Focus()
			End If
		Else
			' Setting Handled in KeyDown does not suppress KeyPress in WinForms, so typed
			' characters still reach Parm1Box_KeyPress.
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Every key is swallowed: Enter reformats the value in place, and any other character is
	''' passed to InpFloat with a 16-character limit, which does the editing.
	''' </summary>
	Private Sub Parm1Box_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Parm1Box.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim FM As Double
		
		Select Case Chr(KeyAscii)
			Case Chr(13)
				TempText = ""
				FM = Val(Parm1Box.Text)
				If FM = 0 Then
					Parm1Box.Text = VB6.Format(FM, "0.000000")
				Else
					' Magnitudes of 100000 or more, or below 0.00001, use exponent form; the rest
					' use six fixed decimals. For example, 123456 gives "1.234560E+05", 0.000001
					' gives "1.000000E-06" and 2.5 gives "2.500000".
					Select Case Math.Abs(FM)
						Case Is >= 100000, Is < 0.00001
							Parm1Box.Text = VB6.Format(FM, "0.000000E+00")
						Case Else
							Parm1Box.Text = VB6.Format(FM, "#####0.000000")
					End Select
				End If
				
				' Each @ is a character slot filled from the right, so the text is right-aligned
				' in 16 columns. "2.500000" gains 8 leading spaces, which Val ignores when the
				' value is read back.
				Parm1Box.Text = VB6.Format(Parm1Box.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				InpFloat(Parm1Box, 16, Chr(KeyAscii), 1)
				KeyAscii = 0
				
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		' KeyAscii is 0 on both paths, so the key never reaches the box directly and the full text
		' is reselected after each keystroke.
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			Parm1Box.SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Escape restores the text saved by Enter, which cancels any edits made since focus arrived.
	''' </summary>
	Private Sub Parm1Box_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Parm1Box.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			Parm1Box.Text = Parm1Box.Tag
			Parm1Box.SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Applies the same zero, exponent and fixed rules as the Enter key, so a value typed and then
	''' tabbed away from ends up in the same format.
	''' </summary>
	Private Sub Parm1Box_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Parm1Box.Leave
		Dim FM As Double
		
		TempText = ""
		FM = Val(Parm1Box.Text)
		If FM = 0 Then
			Parm1Box.Text = VB6.Format(FM, "0.000000")
		Else
			Select Case Math.Abs(FM)
				Case Is >= 100000, Is < 0.00001
					Parm1Box.Text = VB6.Format(FM, "0.000000E+00")
				Case Else
					Parm1Box.Text = VB6.Format(FM, "#####0.000000")
			End Select
		End If
		Parm1Box.Text = VB6.Format(Parm1Box.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	''' <summary>
	''' RayObjY is a control array, and GetIndex maps the sending box to its slot. Execute and Load
	''' use only slot 0.
	''' </summary>
	Private Sub RayObjY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayObjY.Click
		Dim Index As Short = RayObjY.GetIndex(sender)
		RayObjY(Index).SelectAll()
	End Sub
	
	Private Sub RayObjY_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayObjY.Enter
		Dim Index As Short = RayObjY.GetIndex(sender)
		RayObjY(Index).Tag = RayObjY(Index).Text
		RayObjY(Index).SelectAll()
	End Sub
	
	''' <summary>
	''' Only Down does anything here, moving to the focus-shift box; the object height is the top of
	''' the navigation grid.
	''' </summary>
	Private Sub RayObjY_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayObjY.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short = RayObjY.GetIndex(eventSender)
		
		If KeyCode = System.Windows.Forms.Keys.Down Then
			Parm1Box.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Same Enter/InpFloat handling as the focus-shift box, applied to whichever RayObjY element
	''' raised the event.
	''' </summary>
	Private Sub RayObjY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayObjY.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Index As Short = RayObjY.GetIndex(eventSender)
		Dim FM As Double
		
		Select Case Chr(KeyAscii)
			Case Chr(13)
				TempText = ""
				FM = Val(RayObjY(Index).Text)
				If FM = 0 Then
					RayObjY(Index).Text = VB6.Format(FM, "0.000000")
				Else
					Select Case Math.Abs(FM)
						Case Is >= 100000, Is < 0.00001
							RayObjY(Index).Text = VB6.Format(FM, "0.000000E+00")
						Case Else
							RayObjY(Index).Text = VB6.Format(FM, "#####0.000000")
					End Select
				End If
				RayObjY(Index).Text = VB6.Format(RayObjY(Index).Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				' The extra parentheses pass the array element as an expression, so InpFloat gets
				' the box by value and cannot replace the array slot itself.
				InpFloat((RayObjY(Index)), 16, Chr(KeyAscii), 1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			RayObjY(Index).SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Escape restores the Tag saved by RayObjY_Enter for the same element.
	''' </summary>
	Private Sub RayObjY_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayObjY.KeyUp
		Dim Index As Short = RayObjY.GetIndex(sender)
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			RayObjY(Index).Text = RayObjY(Index).Tag
			RayObjY(Index).SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Reformats the element that lost focus using the zero, exponent and fixed rules shared by all
	''' float boxes.
	''' </summary>
	Private Sub RayObjY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayObjY.Leave
		Dim Index As Short = RayObjY.GetIndex(eventSender)
		Dim FM As Double
		
		TempText = ""
		FM = Val(RayObjY(Index).Text)
		If FM = 0 Then
			RayObjY(Index).Text = VB6.Format(FM, "0.000000")
		Else
			Select Case Math.Abs(FM)
				Case Is >= 100000, Is < 0.00001
					RayObjY(Index).Text = VB6.Format(FM, "0.000000E+00")
				Case Else
					RayObjY(Index).Text = VB6.Format(FM, "#####0.000000")
			End Select
		End If
		RayObjY(Index).Text = VB6.Format(RayObjY(Index).Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	Private Sub RayXloBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayXloBox.Click
		RayXloBox.SelectAll()
	End Sub
	
	Private Sub RayXloBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayXloBox.Enter
		RayXloBox.Tag = RayXloBox.Text
		RayXloBox.SelectAll()
	End Sub
	
	''' <summary>
	''' X lower limit: Up goes to the Y lower limit, Down to Execute and Right to the X upper limit.
	''' Left is marked handled and goes nowhere, because this is the first column.
	''' </summary>
	Private Sub RayXloBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayXloBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		If KeyCode = System.Windows.Forms.Keys.Up Then
			RayYloBox.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
			ExeButton.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
			RayXupBox.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Same Enter/InpFloat scheme as the other float boxes, with a 16-character limit.
	''' </summary>
	Private Sub RayXloBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayXloBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim FM As Double
		
		Select Case Chr(KeyAscii)
			Case Chr(13)
				TempText = ""
				FM = Val(RayXloBox.Text)
				If FM = 0 Then
					RayXloBox.Text = VB6.Format(FM, "0.000000")
				Else
					Select Case Math.Abs(FM)
						Case Is >= 100000, Is < 0.00001
							RayXloBox.Text = VB6.Format(FM, "0.000000E+00")
						Case Else
							RayXloBox.Text = VB6.Format(FM, "#####0.000000")
					End Select
				End If
				RayXloBox.Text = VB6.Format(RayXloBox.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				InpFloat(RayXloBox, 16, Chr(KeyAscii), 1)
				KeyAscii = 0
				
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			RayXloBox.SelectAll()
		End If
	End Sub
	
	Private Sub RayXloBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayXloBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			RayXloBox.Text = RayXloBox.Tag
			RayXloBox.SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Leaving normalizes the X lower limit, so a value like 0.3 reads " 0.300000" right-aligned;
	''' Execute reads it back with Val.
	''' </summary>
	Private Sub RayXloBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayXloBox.Leave
		Dim FM As Double
		
		TempText = ""
		FM = Val(RayXloBox.Text)
		If FM = 0 Then
			RayXloBox.Text = VB6.Format(FM, "0.000000")
		Else
			Select Case Math.Abs(FM)
				Case Is >= 100000, Is < 0.00001
					RayXloBox.Text = VB6.Format(FM, "0.000000E+00")
				Case Else
					RayXloBox.Text = VB6.Format(FM, "#####0.000000")
			End Select
		End If
		RayXloBox.Text = VB6.Format(RayXloBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	Private Sub RayXNbrBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayXNbrBox.Click
		RayXNbrBox.SelectAll()
	End Sub
	
	Private Sub RayXNbrBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayXNbrBox.Enter
		RayXNbrBox.Tag = RayXNbrBox.Text
		RayXNbrBox.SelectAll()
	End Sub
	
	''' <summary>
	''' X ray count: Up goes to the Y count, Down to Execute and Left to the X upper limit. Right
	''' does nothing because this is the last column.
	''' </summary>
	Private Sub RayXNbrBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayXNbrBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		If KeyCode = System.Windows.Forms.Keys.Up Then
			RayYNbrBox.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
			ExeButton.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
			
		ElseIf KeyCode = System.Windows.Forms.Keys.Left Then 
			RayXupBox.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Count boxes take integers only: characters go to InpInt with a 4-character limit, and the
	''' key is always swallowed.
	''' </summary>
	Private Sub RayXNbrBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayXNbrBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		
		Select Case Chr(KeyAscii)
			Case Chr(13), Chr(9)
				KeyAscii = 0
				TempText = ""
				' "###0" prints the whole-number value without separators, and "@@@@@" then
				' right-aligns it in 5 columns; for example, 7 becomes four spaces followed by 7.
				RayXNbrBox.Text = VB6.Format(RayXNbrBox.Text, "###0")
				RayXNbrBox.Text = VB6.Format(RayXNbrBox.Text, "@@@@@")
			Case Else
				InpInt(RayXNbrBox, 4, Chr(KeyAscii))
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			RayXNbrBox.SelectAll()
		End If
	End Sub
	
	Private Sub RayXNbrBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayXNbrBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			RayXNbrBox.Text = RayXNbrBox.Tag
			RayXNbrBox.SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Leave only pads to 5 columns and does not apply "###0", unlike the Enter path.
	''' </summary>
	Private Sub RayXNbrBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayXNbrBox.Leave
		TempText = ""
		RayXNbrBox.Text = VB6.Format(RayXNbrBox.Text, "@@@@@")
	End Sub
	
	Private Sub RayXupBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayXupBox.Click
		RayXupBox.SelectAll()
	End Sub
	
	Private Sub RayXupBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayXupBox.Enter
		RayXupBox.Tag = RayXupBox.Text
		RayXupBox.SelectAll()
	End Sub
	
	''' <summary>
	''' X upper limit: Up goes to the Y upper limit, Down to Execute, Left to the X lower limit and
	''' Right to the X count.
	''' </summary>
	Private Sub RayXupBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayXupBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		If KeyCode = System.Windows.Forms.Keys.Up Then
			RayYupBox.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
			ExeButton.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
			RayXNbrBox.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Left Then 
			RayXloBox.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Same Enter/InpFloat scheme as the other float boxes.
	''' </summary>
	Private Sub RayXupBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayXupBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim FM As Double
		
		Select Case Chr(KeyAscii)
			Case Chr(13)
				TempText = ""
				FM = Val(RayXupBox.Text)
				If FM = 0 Then
					RayXupBox.Text = VB6.Format(FM, "0.000000")
				Else
					Select Case Math.Abs(FM)
						Case Is >= 100000, Is < 0.00001
							RayXupBox.Text = VB6.Format(FM, "0.000000E+00")
						Case Else
							RayXupBox.Text = VB6.Format(FM, "#####0.000000")
					End Select
				End If
				RayXupBox.Text = VB6.Format(RayXupBox.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				InpFloat(RayXupBox, 16, Chr(KeyAscii), 1)
				KeyAscii = 0
				
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			RayXupBox.SelectAll()
		End If
	End Sub
	
	Private Sub RayXupBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayXupBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			RayXupBox.Text = RayXupBox.Tag
			RayXupBox.SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Same normalization as the other limit boxes; Execute's order test compares this value with
	''' the X lower limit.
	''' </summary>
	Private Sub RayXupBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayXupBox.Leave
		Dim FM As Double
		
		TempText = ""
		FM = Val(RayXupBox.Text)
		If FM = 0 Then
			RayXupBox.Text = VB6.Format(FM, "0.000000")
		Else
			Select Case Math.Abs(FM)
				Case Is >= 100000, Is < 0.00001
					RayXupBox.Text = VB6.Format(FM, "0.000000E+00")
				Case Else
					RayXupBox.Text = VB6.Format(FM, "#####0.000000")
			End Select
		End If
		RayXupBox.Text = VB6.Format(RayXupBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	Private Sub RayYloBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayYloBox.Click
		RayYloBox.SelectAll()
	End Sub
	
	Private Sub RayYloBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayYloBox.Enter
		RayYloBox.Tag = RayYloBox.Text
		RayYloBox.SelectAll()
	End Sub
	
	''' <summary>
	''' Y lower limit: Up goes to the focus-shift box, Down to the X lower limit and Right to the Y
	''' upper limit.
	''' </summary>
	Private Sub RayYloBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayYloBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		If KeyCode = System.Windows.Forms.Keys.Up Then
			Parm1Box.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
			RayXloBox.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
			RayYupBox.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Same Enter/InpFloat scheme as the other float boxes; Execute's first check reads this box.
	''' </summary>
	Private Sub RayYloBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayYloBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim FM As Double
		
		Select Case Chr(KeyAscii)
			Case Chr(13)
				TempText = ""
				FM = Val(RayYloBox.Text)
				If FM = 0 Then
					RayYloBox.Text = VB6.Format(FM, "0.000000")
				Else
					Select Case Math.Abs(FM)
						Case Is >= 100000, Is < 0.00001
							RayYloBox.Text = VB6.Format(FM, "0.000000E+00")
						Case Else
							RayYloBox.Text = VB6.Format(FM, "#####0.000000")
					End Select
				End If
				RayYloBox.Text = VB6.Format(RayYloBox.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				InpFloat(RayYloBox, 16, Chr(KeyAscii), 1)
				KeyAscii = 0
				
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			RayYloBox.SelectAll()
		End If
	End Sub
	
	Private Sub RayYloBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayYloBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			RayYloBox.Text = RayYloBox.Tag
			RayYloBox.SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Normalizes the text so the check of lower against upper limit in Execute reads a clean
	''' number.
	''' </summary>
	Private Sub RayYloBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayYloBox.Leave
		Dim FM As Double
		
		TempText = ""
		FM = Val(RayYloBox.Text)
		If FM = 0 Then
			RayYloBox.Text = VB6.Format(FM, "0.000000")
		Else
			Select Case Math.Abs(FM)
				Case Is >= 100000, Is < 0.00001
					RayYloBox.Text = VB6.Format(FM, "0.000000E+00")
				Case Else
					RayYloBox.Text = VB6.Format(FM, "#####0.000000")
			End Select
		End If
		RayYloBox.Text = VB6.Format(RayYloBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub
	
	Private Sub RayYNbrBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayYNbrBox.Click
		RayYNbrBox.SelectAll()
	End Sub
	
	Private Sub RayYNbrBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayYNbrBox.Enter
		RayYNbrBox.Tag = RayYNbrBox.Text
		RayYNbrBox.SelectAll()
	End Sub
	
	''' <summary>
	''' Y ray count: Up goes to the focus-shift box, Down to the X count and Left to the Y upper
	''' limit. Right does nothing because this is the last column.
	''' </summary>
	Private Sub RayYNbrBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayYNbrBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		If KeyCode = System.Windows.Forms.Keys.Up Then
			Parm1Box.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
			RayXNbrBox.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
			
		ElseIf KeyCode = System.Windows.Forms.Keys.Left Then 
			RayYupBox.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Same integer-only handling as the X count, with InpInt limited to 4 characters.
	''' </summary>
	Private Sub RayYNbrBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayYNbrBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		
		Select Case Chr(KeyAscii)
			Case Chr(13), Chr(9)
				KeyAscii = 0
				TempText = ""
				RayYNbrBox.Text = VB6.Format(RayYNbrBox.Text, "###0")
				RayYNbrBox.Text = VB6.Format(RayYNbrBox.Text, "@@@@@")
			Case Else
				InpInt(RayYNbrBox, 4, Chr(KeyAscii))
				KeyAscii = 0
				
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			RayYNbrBox.SelectAll()
		End If
	End Sub
	
	Private Sub RayYNbrBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayYNbrBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			RayYNbrBox.Text = RayYNbrBox.Tag
			RayYNbrBox.SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Pads to 5 columns only. A non-integer left here is rounded to Short by Execute and checked
	''' against 1..21.
	''' </summary>
	Private Sub RayYNbrBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayYNbrBox.Leave
		TempText = ""
		RayYNbrBox.Text = VB6.Format(RayYNbrBox.Text, "@@@@@")
	End Sub
	
	Private Sub RayYupBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayYupBox.Click
		RayYupBox.SelectAll()
	End Sub
	
	Private Sub RayYupBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayYupBox.Enter
		RayYupBox.Tag = RayYupBox.Text
		RayYupBox.SelectAll()
	End Sub
	
	''' <summary>
	''' Y upper limit: Up goes to the focus-shift box, Down to the X upper limit, Left to the Y
	''' lower limit and Right to the Y count.
	''' </summary>
	Private Sub RayYupBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayYupBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		If KeyCode = System.Windows.Forms.Keys.Up Then
			Parm1Box.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
			RayXupBox.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Right Then 
			RayYNbrBox.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Left Then 
			RayYloBox.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Same Enter/InpFloat scheme as the other float boxes.
	''' </summary>
	Private Sub RayYupBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayYupBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim FM As Double
		
		Select Case Chr(KeyAscii)
			Case Chr(13)
				TempText = ""
				FM = Val(RayYupBox.Text)
				If FM = 0 Then
					RayYupBox.Text = VB6.Format(FM, "0.000000")
				Else
					Select Case Math.Abs(FM)
						Case Is >= 100000, Is < 0.00001
							RayYupBox.Text = VB6.Format(FM, "0.000000E+00")
						Case Else
							RayYupBox.Text = VB6.Format(FM, "#####0.000000")
					End Select
				End If
				RayYupBox.Text = VB6.Format(RayYupBox.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				InpFloat(RayYupBox, 16, Chr(KeyAscii), 1)
				KeyAscii = 0
				
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            RayYupBox.SelectAll()
        End If
    End Sub

    Private Sub RayYupBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayYupBox.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            RayYupBox.Text = RayYupBox.Tag
            RayYupBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Final normalization for the Y upper limit, using the same zero, exponent and fixed
    ''' thresholds and the 16-column right alignment as every float box in the dialog.
    ''' </summary>
    Private Sub RayYupBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayYupBox.Leave
        Dim FM As Double

        TempText = ""
        FM = Val(RayYupBox.Text)
        If FM = 0 Then
            RayYupBox.Text = VB6.Format(FM, "0.000000")
        Else
            Select Case Math.Abs(FM)
                Case Is >= 100000, Is < 0.00001
                    RayYupBox.Text = VB6.Format(FM, "0.000000E+00")
                Case Else
                    RayYupBox.Text = VB6.Format(FM, "#####0.000000")
            End Select
        End If
        RayYupBox.Text = VB6.Format(RayYupBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

End Class
