' Dialog for the projected-plot settings: two rotation angles, the grid-line count and width along
' each axis, and three two-way display choices, all kept in globals shared with other forms. On
' first activation it fills its boxes and options from those globals and relabels the axes with
' variable names read from AspFit or AspFit2. Each box filters keys through InpInt or InpFloat,
' reformats on Enter or on leaving, and puts back its entry text on Escape. OK checks the values,
' writes them to the globals, closes the dialog, then closes and reshows AspG, rebuilding spline
' data first when AspPlotFlag is 4. While the dialog is open, AspG's menu and AspFit/AspFit2 are
' disabled; closing re-enables them.
Option Strict Off
Option Explicit On
Imports CheckDrive.CopyFile
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
''' <summary>
''' Apart from ActivatedFilled the form holds no settings of its own; every value it shows is read
''' from globals on activation and written back by OK, by the option handlers or by Enter in an
''' angle box.
''' </summary>
Friend Class D3plotSet
	Inherits System.Windows.Forms.Form
  
    ''' <summary>
    ''' Cancel writes no box back, but globals already set by a checked option or by Enter in an
    ''' angle box stay changed.
    ''' </summary>
    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
    	AspFit.Enabled = True
    	AspFit2.Enabled = True
    	Mout.Enabled = True
    	AspG.Enabled = True
    	Me.Close()
    End Sub
  
	''' <summary>
	''' Each option writes its global as soon as it becomes checked, so the global follows the
	''' dialog even before OK; for the option being unchecked Flag is False and nothing happens.
	''' </summary>
	Private Sub ColorDispOption1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ColorDispOption1.CheckedChanged
		Dim Flag As Boolean = eventSender.Checked
		If Flag Then
			ColorDispOption1.Checked = True
			D3ColorFlag = 1
		End If
	End Sub
	
	''' <summary>
	''' This option maps to 0 and its partner to 1; the axis and data pairs below use the same 1/0
	''' split.
	''' </summary>
	Private Sub ColorDispOption2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ColorDispOption2.CheckedChanged
		Dim Flag As Boolean = eventSender.Checked
		If Flag Then
			ColorDispOption2.Checked = True
			D3ColorFlag = 0
		End If
	End Sub
	
	Private Sub D3AxisOption1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles D3AxisOption1.CheckedChanged
		Dim Flag As Boolean = eventSender.Checked
		If Flag Then
			D3AxisOption1.Checked = True
			D3Axis = 1
		End If
	End Sub
	
	Private Sub D3AxisOption2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles D3AxisOption2.CheckedChanged
		Dim Flag As Boolean = eventSender.Checked
		If Flag Then
			D3AxisOption2.Checked = True
			D3Axis = 0
		End If
	End Sub
	
	Private Sub DataDispOption1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataDispOption1.CheckedChanged
		Dim Flag As Boolean = eventSender.Checked
		If Flag Then
			DataDispOption1.Checked = True
			DatALPotFlag = 1
		End If
	End Sub
	
	Private Sub DataDispOption2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataDispOption2.CheckedChanged
		Dim Flag As Boolean = eventSender.Checked
		If Flag Then
			DataDispOption2.Checked = True
			DatALPotFlag = 0
		End If
	End Sub
	
    ''' <summary>
    ''' Set on the first activation and never cleared in this form, so later activations leave the
    ''' user's edits in place.
    ''' </summary>
    Private ActivatedFilled As Boolean

    ''' <summary>
    ''' This runs each time the dialog becomes active, not only on first show. Only the first time
    ''' is every box and option filled from the globals.
    ''' </summary>
    Private Sub D3plotSet_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Dim FxVar As String = ""
        Dim FxVar2 As String = ""

        If ActivatedFilled Then Exit Sub
        ActivatedFilled = True

        ' Setting SelectionStart to the text length after SelectAll leaves the caret after the
        ' last character.
        xAlphaBox.Focus()
        xAlphaBox.SelectAll()
        xAlphaBox.SelectionStart = xAlphaBox.TextLength

        AspFit.Enabled = False
        AspFit2.Enabled = False

        ' These default labels name the axes x1 and x2; they are replaced below when the fitting
        ' form for the current mode supplies variable names.
        Label1.Text = "投影表示の x1軸回転角（度）"
        Label2.Text = "投影表示の F(x1,x2)軸回転角（度）"
        Label3.Text = "ｘ1軸に沿う格子線の数"
        Label4.Text = "ｘ2軸に沿う格子線の数"
        Label5.Text = "ｘ1軸に沿う格子線の幅(ピクセル数)"
        Label6.Text = "ｘ2軸に沿う格子線の幅(ピクセル数)"

        ' Only modes 0 and 1 read names, from AspFit and AspFit2 respectively, each by looking up
        ' child controls named FxVar and FxVar2; any other mode keeps the defaults.
        If AspSplineMode = 0 Then
            FxVar = AspFit.Controls("FxVar").Text
            FxVar2 = AspFit.Controls("FxVar2").Text
            If FxVar <> "" Then
                Label1.Text = "投影表示の" & FxVar & "軸回転角(度)"
                Label3.Text = FxVar & "軸に沿う格子線の数"
                Label5.Text = FxVar & "軸に沿う格子線の幅"
            End If
            If FxVar2 <> "" Then
                Label4.Text = FxVar2 & "軸に沿う格子線の数"
                Label6.Text = FxVar2 & "軸に沿う格子線の幅"
            End If
        ElseIf AspSplineMode = 1 Then
            FxVar = AspFit2.Controls("FxVar").Text
            FxVar2 = AspFit2.Controls("FxVar2").Text
            If FxVar <> "" Then
                Label1.Text = "投影表示の" & FxVar & "軸回転角(度)"
                Label3.Text = FxVar & "軸に沿う格子線の数"
                Label5.Text = FxVar & "軸に沿う格子線の幅"
            End If
            If FxVar2 <> "" Then
                Label4.Text = FxVar2 & "軸に沿う格子線の数"
                Label6.Text = FxVar2 & "軸に沿う格子線の幅"
            End If
        End If

        ' Label2 names both variables only when both were found; with names t and p it reads
        ' F(t,p).
        If FxVar <> "" And FxVar2 <> "" Then
            Label2.Text = "投影表示の F(" & FxVar & "," & FxVar2 & ")軸回転角(度)"
        End If

        ' Values at or above 9999999.99999 in magnitude use scientific form, e.g. 12345678 gives
        ' 1.234568E+07; others use six decimals, e.g. 30 gives 30.000000. The second Format, with
        ' sixteen @ signs, right-aligns that text in a 16-character field by padding spaces on the
        ' left.
        If Math.Abs(xAlpha) >= 9999999.99999# Then
            xAlphaBox.Text = VB6.Format(xAlpha, "####0.000000E+00")
        Else
            xAlphaBox.Text = VB6.Format(xAlpha, "########0.000000")
        End If
        xAlphaBox.Text = VB6.Format(xAlphaBox.Text, "@@@@@@@@@@@@@@@@")

        If Math.Abs(yBeta) >= 9999999.99999# Then
            yBetaBox.Text = VB6.Format(yBeta, "####0.000000E+00")
        Else
            yBetaBox.Text = VB6.Format(yBeta, "########0.000000")
        End If
        yBetaBox.Text = VB6.Format(yBetaBox.Text, "@@@@@@@@@@@@@@@@")

        ' Counts and widths use the same two steps with six @ signs, so 11 shows as four spaces
        ' followed by 11.
        Nwire.Text = VB6.Format(NwireV, "####0")
        Nwire.Text = VB6.Format(Nwire.Text, "@@@@@@")

        Mwire.Text = VB6.Format(MwireV, "####0")
        Mwire.Text = VB6.Format(Mwire.Text, "@@@@@@")

        NwireThick.Text = VB6.Format(D3ColorThickN, "####0")
        NwireThick.Text = VB6.Format(NwireThick.Text, "@@@@@@")

        MwireThick.Text = VB6.Format(D3ColorThickM, "####0")
        MwireThick.Text = VB6.Format(MwireThick.Text, "@@@@@@")

        ' A flag that is neither 0 nor 1 checks neither option. Setting Checked here also fires
        ' the CheckedChanged handlers, which write the same value back.
        If DatALPotFlag = 1 Then
            DataDispOption1.Checked = True
        ElseIf DatALPotFlag = 0 Then
            DataDispOption2.Checked = True
        End If

        If D3Axis = 1 Then
            D3AxisOption1.Checked = True
        ElseIf D3Axis = 0 Then
            D3AxisOption2.Checked = True
        End If

        If D3ColorFlag = 1 Then
            ColorDispOption1.Checked = True
        ElseIf D3ColorFlag = 0 Then
            ColorDispOption2.Checked = True
        End If
    End Sub
	
	Private Sub D3plotSet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Paired with FormClosed, so AspG's main menu stays disabled for as long as this dialog is
		' open.
		AspG.MainMenu1.Enabled = False
	End Sub
	
    ''' <summary>
    ''' Runs after both OK and Cancel, since each calls Close; Cancel also enables Mout and AspG
    ''' itself.
    ''' </summary>
    Private Sub D3plotSet_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        AspFit.Enabled = True
        AspFit2.Enabled = True
        AspG.MainMenu1.Enabled = True
        RayEval1.Enabled = True
    End Sub

	Private Sub Mwire_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mwire.Click
		Mwire.SelectAll()
	End Sub
	
	''' <summary>
	''' Tag keeps the text the box had when it gained focus; Escape in KeyUp restores it. Every box
	''' here follows this pattern.
	''' </summary>
	Private Sub Mwire_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mwire.Enter
		Mwire.Tag = Mwire.Text
		Mwire.SelectAll()
	End Sub

	''' <summary>
	''' Down (40) and Up (38) move focus along a fixed chain: xAlphaBox, yBetaBox, Mwire, Nwire,
	''' MwireThick, NwireThick, then the checked data option, with Up walking back. Every other key
	''' is marked handled.
	''' </summary>
	Private Sub Mwire_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Mwire.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = 40 Then
			Nwire.Focus()
		ElseIf KeyCode = 38 Then 
			yBetaBox.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Chr codes 13, 9 and 8 are Enter, Tab and Backspace.
	''' </summary>
	Private Sub Mwire_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mwire.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim A1 As String = Chr(KeyAscii)
		Dim A2 As String = Chr(&H8s)
		Dim A3 As String = Chr(&HDs)
		Dim A4 As String = Chr(&H9s)
	
		' Enter or Tab ends the edit by right-aligning the text in five characters, e.g. 7 becomes
		' four spaces and 7.
		Select Case A1
			Case A3, A4
				Dim KeyAsciiInt As Short = Val(Mwire.Text)
				KeyAscii = 0
				TempText = ""
				Mwire.Text = VB6.Format(Mwire.Text, "@@@@@")
			' Every other character, Backspace included, is passed to InpInt with the box and 3;
			' zeroing KeyAscii stops the box from inserting it itself.
			Case Else
				Call InpInt(Mwire, 3, A1)
				KeyAscii = 0
		End Select
		' Whenever KeyAscii is 0, which here is after every key, the key is marked handled and the
		' whole text is reselected.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			Mwire.SelectAll()
		End If
	End Sub
	
	Private Sub Mwire_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Mwire.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			Mwire.Text = Mwire.Tag
			Mwire.SelectAll()
		End If
	End Sub
	
    ''' <summary>
    ''' Val reads the leading number, so an empty or non-numeric box gives 0 and fails; 4 fails and
    ''' 5 passes. On failure the message appears and focus is forced back.
    ''' </summary>
    Private Sub Mwire_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mwire.Leave
        Dim WireCount As Short = Val(Mwire.Text)
        If WireCount >= 5 Then
            TempText = ""
            Mwire.Text = VB6.Format(Mwire.Text, "@@@@@@")
        Else
            MsgBox("格子線数≧5でなければなりません", , AppName)
            Mwire.Focus()
        End If
    End Sub

	Private Sub MwireThick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MwireThick.Click
		MwireThick.SelectAll()
	End Sub
	
	Private Sub MwireThick_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MwireThick.Enter
		MwireThick.Tag = MwireThick.Text
		MwireThick.SelectAll()
	End Sub
	
	Private Sub MwireThick_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MwireThick.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = 40 Then 
			NwireThick.Focus()
		ElseIf KeyCode = 38 Then 
			Nwire.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Unlike the count boxes, only Enter is left alone here: KeyAscii stays 13, so the key is
	''' neither marked handled nor followed by a reselect, while Tab goes to InpInt like any other
	''' character.
	''' </summary>
	Private Sub MwireThick_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MwireThick.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim A1 As String = Chr(KeyAscii)
		Dim A2 As String = Chr(&H8s)
		Dim A3 As String = Chr(&HDs)
	
		Select Case A1
			Case A3
			Case Else
				Call InpInt(MwireThick, 3, A1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			MwireThick.SelectAll()
		End If
	End Sub
	
	Private Sub MwireThick_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MwireThick.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			MwireThick.Text = MwireThick.Tag
			MwireThick.SelectAll()
		End If
	End Sub
	
    Private Sub MwireThick_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MwireThick.Leave
        If D3ColorThickM >= 0 Then
            TempText = ""
            MwireThick.Text = VB6.Format(MwireThick.Text, "@@@@@@")
        Else
            MsgBox("格子線幅≧0が必要です", , AppName)
            MwireThick.Focus()
        End If
    End Sub

	Private Sub Nwire_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nwire.Click
		Nwire.SelectAll()
	End Sub
	
	Private Sub Nwire_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nwire.Enter
		Nwire.Tag = Nwire.Text
		Nwire.SelectAll()
	End Sub

	Private Sub Nwire_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Nwire.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = 40 Then 
			MwireThick.Focus()
		ElseIf KeyCode = 38 Then 
			Mwire.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Nwire_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nwire.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim A1 As String = Chr(KeyAscii)
		Dim A2 As String = Chr(&H8s)
		Dim A3 As String = Chr(&HDs)
		Dim A4 As String = Chr(&H9s)
	
		Select Case A1
			Case A3, A4
				Dim KeyAsciiInt As Short = Val(Nwire.Text)
				KeyAscii = 0
				TempText = ""
				Nwire.Text = VB6.Format(Nwire.Text, "@@@@@")
			Case Else
				Call InpInt(Nwire, 3, A1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			Nwire.SelectAll()
		End If
	End Sub
	
	Private Sub Nwire_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Nwire.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			Nwire.Text = Nwire.Tag
			Nwire.SelectAll()
		End If
	End Sub
	
    Private Sub Nwire_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nwire.Leave
        Dim WireCount As Short = Val(Nwire.Text)
        If WireCount >= 5 Then
            TempText = ""
            Nwire.Text = VB6.Format(Nwire.Text, "@@@@@@")
        Else
            MsgBox("格子線数≧5でなければなりません", , AppName)
            Nwire.Focus()
        End If
    End Sub

	Private Sub NwireThick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NwireThick.Click
		NwireThick.SelectAll()
	End Sub
	
	Private Sub NwireThick_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NwireThick.Enter
		NwireThick.Tag = NwireThick.Text
		NwireThick.SelectAll()
	End Sub
	
	''' <summary>
	''' Down focuses whichever data option matches DatALPotFlag; for any other flag value focus does
	''' not move.
	''' </summary>
	Private Sub NwireThick_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NwireThick.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = 40 Then 
			If DatALPotFlag = 1 Then
				DataDispOption1.Focus()
			ElseIf DatALPotFlag = 0 Then 
				DataDispOption2.Focus()
			End If
		ElseIf KeyCode = 38 Then 
			MwireThick.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub NwireThick_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NwireThick.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim A1 As String = Chr(KeyAscii)
		Dim A2 As String = Chr(&H8s)
		Dim A3 As String = Chr(&HDs)
	
		Select Case A1
			Case A3
			Case Else
				Call InpInt(NwireThick, 3, A1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			NwireThick.SelectAll()
		End If
	End Sub
	
	Private Sub NwireThick_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NwireThick.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			NwireThick.Text = NwireThick.Tag
			NwireThick.SelectAll()
		End If
	End Sub
	
    Private Sub NwireThick_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NwireThick.Leave
        If D3ColorThickN >= 0 Then
            TempText = ""
            NwireThick.Text = VB6.Format(NwireThick.Text, "@@@@@@")
        Else
            MsgBox("格子線幅≧0が必要です", , AppName)
            NwireThick.Focus()
        End If
    End Sub

	Private Sub OKbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKbutton.Click
	
		' The angles go into the globals before any check, so they keep the typed values even
		' when OK is rejected below. The wire counts are stored only once every check passes.
		xAlpha = Val(xAlphaBox.Text)
		yBeta = Val(yBetaBox.Text)
		Dim NwireIn As Short = Val(Nwire.Text)
		Dim MwireIn As Short = Val(Mwire.Text)
	
		' N is checked before M; a failing box gets the message and focus, and no count, width or
		' option is stored.
		If NwireIn < 5 Then
			MsgBox("格子線数≧5でなければなりません", , AppName)
			Nwire.Focus()
		ElseIf MwireIn < 5 Then 
			MsgBox("格子線数≧5でなければなりません", , AppName)
			Mwire.Focus()
		Else
			' When AspgControlOption is 2 or 4, both counts must also be odd, with M checked
			' first: 10 gives 10 Mod 2 = 0 and is rejected, 11 passes.
			If AspgControlOption = 2 Or AspgControlOption = 4 Then
				If MwireIn Mod 2 = 0 Then
					MsgBox("格子線数は奇数値を指定してください", , AppName)
					Mwire.Focus()
					Exit Sub
				End If
				If NwireIn Mod 2 = 0 Then
					MsgBox("格子線数は奇数値を指定してください", , AppName)
					Nwire.Focus()
					Exit Sub
				End If
			End If

			' The widths reach the globals before their check, so a negative width stays in
			' D3ColorThickN or D3ColorThickM after the rejection message.
			D3ColorThickN = Val(NwireThick.Text)
			D3ColorThickM = Val(MwireThick.Text)
            If D3ColorThickN < 0 Then
                MsgBox("格子線幅≧0が必要です", , AppName)
                NwireThick.Focus()
            ElseIf D3ColorThickM < 0 Then
                MsgBox("格子線幅≧0が必要です", , AppName)
                MwireThick.Focus()
            Else
                ' Counts reach NwireV and MwireV only here, once every check has passed. If
                ' neither option of a pair is checked, its flag keeps its previous value.
                NwireV = NwireIn
                MwireV = MwireIn
                If DataDispOption1.Checked Then
                    DatALPotFlag = 1
                ElseIf DataDispOption2.Checked Then
                    DatALPotFlag = 0
                End If

                If D3AxisOption1.Checked Then
                    D3Axis = 1
                ElseIf D3AxisOption2.Checked Then
                    D3Axis = 0
                End If

                If ColorDispOption1.Checked Then
                    D3ColorFlag = 1
                ElseIf ColorDispOption2.Checked Then
                    D3ColorFlag = 0
                End If

                ' Closing first runs FormClosed, which re-enables AspFit, AspFit2, AspG's menu and
                ' RayEval1, before AspG is reopened.
                Me.Close()
                ' With AspPlotFlag 4, CreateSplineD3Data is called, AspPNswitch is reset to 0 and
                ' AspPlotFlag set to 4 again before AspG is closed and shown. Any other flag only
                ' closes and reshows AspG and returns, so the AspG.Enabled line after the If runs
                ' only on the spline path.
                If AspPlotFlag = 4 Then
                    Call CreateSplineD3Data()

                    AspPNswitch = 0
                    AspPlotFlag = 4

                    AspG.Close()
                    AspG.Show()
                Else
                    AspG.Close()
                    AspG.Show()
                    Exit Sub
                End If
                AspG.Enabled = True
            End If
        End If
    End Sub

    Private Sub Text1_Change()
		
	End Sub

	Private Sub xAlphaBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xAlphaBox.Click
		xAlphaBox.SelectAll()
	End Sub
	
	Private Sub xAlphaBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xAlphaBox.Enter
		xAlphaBox.Tag = xAlphaBox.Text
		xAlphaBox.SelectAll()
	End Sub
	
	Private Sub xAlphaBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles xAlphaBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = 40 Then 
			yBetaBox.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Enter commits the angle at once: it is parsed into xAlpha before OK and reformatted.
	''' </summary>
	Private Sub xAlphaBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles xAlphaBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim A1 As String = Chr(KeyAscii)
		Dim A2 As String = Chr(&H8s)
		Dim A3 As String = Chr(&HDs)
	
		Select Case A1
			Case A3
				TempText = ""
				xAlpha = Val(xAlphaBox.Text)
				' Zero shows as 0.000000. Magnitudes at or above 9999999.99999, or nonzero below
				' 0.00001, use scientific form, e.g. 0.000002 gives 2.000000E-06; others are
				' fixed, e.g. 45.5 gives 45.500000.
				If xAlpha = 0.0# Then
					xAlphaBox.Text = VB6.Format(xAlpha, "0.000000")
				ElseIf Math.Abs(xAlpha) >= 9999999.99999# Or Math.Abs(xAlpha) < 0.00001 Then 
					xAlphaBox.Text = VB6.Format(xAlpha, "0.000000E+00")
				Else
					xAlphaBox.Text = VB6.Format(xAlpha, "0.000000")
				End If
				xAlphaBox.Text = VB6.Format(xAlphaBox.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				' Every other character goes to InpFloat with the box, 16 and 1; the box never
				' inserts it itself.
				Call InpFloat(xAlphaBox, 16, A1, 1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			xAlphaBox.SelectAll()
		End If
	End Sub
	
	Private Sub xAlphaBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles xAlphaBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			xAlphaBox.Text = xAlphaBox.Tag
			xAlphaBox.SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Leave reformats only when TempText is non-empty, and Enter clears TempText, so leaving
	''' straight after Enter changes nothing. Unlike Enter, this path keeps small nonzero values
	''' fixed, e.g. 0.000002 stays 0.000002.
	''' </summary>
	Private Sub xAlphaBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xAlphaBox.Leave
		If TempText <> "" Then
			TempText = ""
			xAlpha = Val(xAlphaBox.Text)
			If Math.Abs(xAlpha) >= 9999999.99999# Then
				xAlphaBox.Text = VB6.Format(xAlpha, "####0.000000E+00")
			Else
				xAlphaBox.Text = VB6.Format(xAlpha, "########0.000000")
			End If
			xAlphaBox.Text = VB6.Format(xAlphaBox.Text, "@@@@@@@@@@@@@@@@")
		Else
		End If
	End Sub
	
	Private Sub yBetaBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles yBetaBox.Click
		yBetaBox.SelectAll()
	End Sub
	
	Private Sub yBetaBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles yBetaBox.Enter
		yBetaBox.Tag = yBetaBox.Text
		yBetaBox.SelectAll()
	End Sub
	
	''' <summary>
	''' From yBetaBox, Down goes to Mwire and Up goes to xAlphaBox.
	''' </summary>
	Private Sub yBetaBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles yBetaBox.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = 40 Then 
			Mwire.Focus()
		ElseIf KeyCode = 38 Then 
			xAlphaBox.Focus()
		Else
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Same steps as xAlphaBox_KeyPress, writing yBeta instead of xAlpha.
	''' </summary>
	Private Sub yBetaBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles yBetaBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim A1 As String = Chr(KeyAscii)
		Dim A2 As String = Chr(&H8s)
		Dim A3 As String = Chr(&HDs)
	
		Select Case A1
			Case A3
				TempText = ""
				yBeta = Val(yBetaBox.Text)
				If yBeta = 0.0# Then
					yBetaBox.Text = VB6.Format(yBeta, "0.000000")
				ElseIf Math.Abs(yBeta) >= 9999999.99999# Or Math.Abs(yBeta) < 0.00001 Then 
					yBetaBox.Text = VB6.Format(yBeta, "0.000000E+00")
				Else
					yBetaBox.Text = VB6.Format(yBeta, "0.000000")
				End If
				yBetaBox.Text = VB6.Format(yBetaBox.Text, "@@@@@@@@@@@@@@@@")
				KeyAscii = 0
			Case Else
				Call InpFloat(yBetaBox, 16, A1, 1)
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			yBetaBox.SelectAll()
		End If
	End Sub
	
	Private Sub yBetaBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles yBetaBox.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			yBetaBox.Text = yBetaBox.Tag
			yBetaBox.SelectAll()
		End If
	End Sub
	
	''' <summary>
	''' Same steps as xAlphaBox_Leave, applied to yBeta.
	''' </summary>
	Private Sub yBetaBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles yBetaBox.Leave
		If TempText <> "" Then
			TempText = ""
			yBeta = Val(yBetaBox.Text)
			If Math.Abs(yBeta) >= 9999999.99999# Then
				yBetaBox.Text = VB6.Format(yBeta, "####0.000000E+00")
			Else
				yBetaBox.Text = VB6.Format(yBeta, "########0.000000")
			End If
			yBetaBox.Text = VB6.Format(yBetaBox.Text, "@@@@@@@@@@@@@@@@")
		Else
		End If
	End Sub
End Class
