' A dialog that collects a lens ID, a surface count and a wavelength count, then resets the shared
' lens arrays and opens the main form's Lens grid for editing a new lens. Load places it at a
' remembered offset from MIVIRO and disables MIVIRO (and LensDrawG when LensDrawnFlag is 1);
' FormClosed saves the offset and re-enables them. The two count boxes take characters through
' InpInt, validate on Enter or on leaving when TempText is non-empty, and right-align accepted
' values. Arrow keys move focus between fields and buttons, and Escape restores the text each box
' saved in its Tag on entry. OK repeats the range checks and also requires an ID before it changes
' any shared state.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class NewLensData
	Inherits System.Windows.Forms.Form
	
	Private Sub Cancel_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel_Button.Click
		' Cancel leaves both file names empty before closing, as OK also does once it has reset
		' the arrays.
		CurDataFile = ""
		LensDataFile = ""
		Me.Close()
		MIVIRO.Enabled = True
	End Sub
	
	Private Sub Cancel_Button_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Cancel_Button.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Left arrow returns to OK; OK_Button_KeyDown sends Right arrow back here.
		If KeyCode = System.Windows.Forms.Keys.Left Then OK_button.Focus()
	End Sub
	
    Private Sub DataName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataName.Click
        DataName.SelectAll()
    End Sub

    Private Sub DataName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataName.Enter
        ' The text at entry is kept in Tag so DataName_KeyUp can restore it on Escape.
        DataName.Tag = DataName.Text
    End Sub

	Private Sub DataName_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataName.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = System.Windows.Forms.Keys.Down Then NbrData.Focus()
	End Sub

    Private Sub DataName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataName.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Back, CR, TAB As String
        Dim Mark As String

        Back = Chr(&H8S)
        CR = Chr(&HDS)

        Mark = Chr(KeyAscii)
        ' Enter only reselects the name; setting Handled stops the TextBox from taking the
        ' carriage return as input.
        If Mark = CR Then
            DataName.SelectAll()
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub NewLensData_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        StartPosition = FormStartPosition.Manual
        ' OutNLY and OutNLX hold the offset that FormClosed saved, so the dialog reopens at the
        ' same place relative to MIVIRO.
        Top = MIVIRO.Top + OutNLY
        Left = MIVIRO.Left + OutNLX
        TopMost = True

        If Language = "ENG" Then
            Me.Text = "Create New Lens"
            Label1.Text = "Lens ID"
            Label2.Text = "Nbr of surfaces"
            Label3.Text = "Nbr of wavelengths"
            Label4.Text = "Count excluding Object surface and Image surface."
            OK_button.Text = "OK"
            Cancel_Button.Text = "Cancel"
        Else
            Me.Text = "新規レンズデータの生成"
            Label1.Text = "レンズの識別名"
            Label2.Text = "レンズの面数"
            Label3.Text = "波長数"
            Label4.Text = "(物体面、像面は別)"
            OK_button.Text = "OK"
            Cancel_Button.Text = "キャンセル"
        End If
        DataName.Focus()
        ' RSet pads "0" on the left to four characters ("   0"), the width that accepted counts
        ' also get.
        NbrData.Text = RSet("0", 4)
        NbrWave.Text = RSet("0", 4)
        ' The main form stays disabled while this dialog is open; FormClosed undoes this and the
        ' LensDrawG change.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False

    End Sub

    Private Sub NewLensData_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        StartPosition = FormStartPosition.Manual
        ' The offset is taken before the form is gone, from its last position, for the next Load.
        OutNLY = Me.Top - MIVIRO.Top
        OutNLX = Me.Left - MIVIRO.Left
        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
    End Sub

    Private Sub NbrData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrData.Click
        NbrData.SelectAll()
    End Sub

    Private Sub NbrData_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrData.Enter
        NbrData.Tag = NbrData.Text
        NbrData.SelectAll()
    End Sub

	Private Sub NbrData_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NbrData.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		If KeyCode = System.Windows.Forms.Keys.Down Then
			NbrWave.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
			DataName.Focus()
		Else
			' Only Up and Down move focus; any other key is marked handled here.
			eventArgs.Handled = True
			
		End If
	End Sub
	
	Private Sub NbrData_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NbrData.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)	
		Dim Mark, Back, CR, TAB As String	
		Dim NbrSur As Short
		
		Back = Chr(&H8S)
		CR = Chr(&HDS)
		TAB = Chr(&H9S)
		
		Mark = Chr(KeyAscii)
		' Enter validates only when TempText is non-empty; when it is empty, Enter just reselects
		' the current text.
		If Mark = CR And TempText <> "" Then
			NbrSur = Val(NbrData.Text)
            If TrialFlag = 1 Then LensUpLimNbr = 10
            If TrialFlag = 1 Then LensUpLimNbr = 10
            ' Example: with TrialFlag 1 the upper limit is 10, so entering 12 shows the
            ' upper-limit message, keeps focus here and leaves TempText set.
            If NbrSur < LensLoLimNbr Then
                If Language = "ENG" Then
                    MsgBox("Nbr of surfaces should be >= " & LensLoLimNbr & ".")
                Else
                    MsgBox("面数の下限は" & LensLoLimNbr & "です")
                End If
                NbrData.Focus()
                eventArgs.Handled = True
            ElseIf NbrSur > LensUpLimNbr Then
                If Language = "ENG" Then
                    MsgBox("Nbr of surfaces should be <= " & LensUpLimNbr & ".")
                Else
                    MsgBox("面数の上限は" & LensUpLimNbr & "です")
                End If
                NbrData.Focus()
                eventArgs.Handled = True
            Else
                TempText = ""
                ' An accepted value such as 7 becomes "   7", and clearing TempText stops a later
                ' Enter or Leave from checking it again.
                NbrData.Text = RSet(NbrSur.ToString("0"), 4)
                eventArgs.Handled = True
                NbrData.SelectionStart = NbrData.TextLength
                NbrData.SelectAll()
            End If
        ElseIf Mark = CR And TempText = "" Then
            eventArgs.Handled = True
            NbrData.SelectionStart = NbrData.TextLength
            NbrData.SelectAll()
        Else
            ' Every other character goes to InpInt with width 4; Handled keeps the TextBox from
            ' inserting the character itself.
            InpInt(NbrData, 4, Mark)
            eventArgs.Handled = True
            NbrData.SelectionStart = NbrData.TextLength
            NbrData.SelectAll()
        End If
    End Sub

    Private Sub NbrData_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NbrData.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Escape puts back the text saved in Tag when the box was entered.
            NbrData.Text = CStr(NbrData.Tag)
            NbrData.SelectionStart = NbrData.TextLength
            NbrData.SelectAll()
        End If
    End Sub

	Private Sub NbrData_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NbrData.Leave
        Dim SurCurrent As Short
        ' Leaving only reformats the number without a range check; the limits are enforced on
        ' Enter and again by OK. Val gives 0 for text with no leading digits.
        If TempText <> "" Then
            SurCurrent = Val(NbrData.Text)
            TempText = ""
            NbrData.Text = RSet(SurCurrent.ToString("0"), 4)
        ElseIf TempText = "" Then
        End If

    End Sub
	
	Private Sub NbrWave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrWave.Click
		NbrWave.SelectionStart = NbrWave.TextLength
		NbrWave.SelectAll()
	End Sub
	
	Private Sub NbrWave_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbrWave.Enter
		NbrWave.SelectionStart = NbrWave.TextLength
		NbrWave.Tag = NbrWave.Text
		NbrWave.SelectAll()
	End Sub
	
	Private Sub NbrWave_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NbrWave.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		If KeyCode = System.Windows.Forms.Keys.Down Then
			OK_button.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
			NbrData.Focus()
		Else
			eventArgs.Handled = True
			
		End If
	End Sub
	
	Private Sub NbrWave_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NbrWave.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)	
		Dim NbrWav As Short	
		Dim Mark, Back, CR, TAB As String

        Back = Chr(&H8S)
        CR = Chr(&HDS)
        TAB = Chr(&H9S)

        Mark = Chr(KeyAscii)
		
		
		If Mark = CR And TempText <> "" Then
			NbrWav = Val(NbrWave.Text)
            ' The same 1 to 5 range that OK_Button_Click enforces.
            If NbrWav < 1 Or NbrWav > 5 Then
                If Language = "ENG" Then MsgBox("Nbr of wavelength is invali. " & vbCrLf & "It should be >=1 and <=5.") _
                Else MsgBox("波長数が適切ではありません" & vbCrLf & " （下限は1 、上限は 5 です）")
                eventArgs.Handled = True
            Else
                TempText = ""
                NbrWave.Text = RSet(NbrWav.ToString("0"), 4)
                eventArgs.Handled = True
                NbrWave.SelectionStart = NbrWave.TextLength
                NbrWave.SelectAll()
            End If
        ElseIf Mark = CR And TempText = "" Then
            eventArgs.Handled = True
            NbrWave.SelectAll()
            NbrWave.SelectionStart = NbrWave.TextLength
        Else
            InpInt(NbrWave, 4, Mark)
            eventArgs.Handled = True
            NbrWave.SelectAll()
            NbrWave.SelectionStart = NbrWave.TextLength
        End If
    End Sub

    Private Sub NbrWave_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NbrWave.KeyUp
        If e.KeyCode = Keys.Escape Then
            NbrWave.Text = CStr(NbrWave.Tag)
            NbrWave.SelectAll()
            NbrWave.SelectionStart = NbrWave.TextLength
        End If
    End Sub

    Private Sub NbrWave_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NbrWave.Leave
        Dim SurCurrent As Short
        If TempText <> "" Then
            SurCurrent = Val(NbrWave.Text)
            ' Unlike NbrData_Leave, leaving this box checks the range and sends focus back on
            ' failure.
            If SurCurrent < 1 Or SurCurrent > 5 Then
                If Language = "ENG" Then MsgBox("Nbr of wavelength is invali. " & vbCrLf & "It should be >=1 and <=5.") _
                Else MsgBox("波長数が適切ではありません" & vbCrLf & " （下限は1 、上限は 5 です）")
                NbrWave.Focus()
            Else
                TempText = ""
                ' The "@@@@@" format pads the text on the left with spaces to five characters.
                NbrWave.Text = VB6.Format(NbrWave.Text, "@@@@@")
            End If
        ElseIf TempText = "" Then
        End If
    End Sub
	
	Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_button.Click
		
		Dim C, surface As Short
		Dim Msurfi, Nwavei, IRwave As Short
		Dim DataNamei As String
		
		DataNamei = DataName.Text
		' One is added to the entered count: 5 surfaces give Msurfi 6, and the checks below
		' compare Msurfi - 1 = 5 with the limits.
		Msurfi = Val(NbrData.Text) + 1
		Nwavei = Val(NbrWave.Text)
		' The trial's limit, as NbrData_KeyPress sets it: OK may be pressed without Enter in NbrData.
		If TrialFlag = 1 Then LensUpLimNbr = 10
		' Checks run in order (ID, lower and upper surface limits, then wavelength limits); the
		' first failure focuses its field and exits before any shared value changes.
		If Language = "ENG" Then
			If DataNamei = "" Then
				MsgBox("Lens ID is not defined.")
				DataName.Focus()
				Exit Sub
			ElseIf Msurfi - 1 < LensLoLimNbr Then 
				MsgBox("Number of surface is smaller than " & LensLoLimNbr & ".")
				NbrData.Focus()
				Exit Sub
			ElseIf Msurfi - 1 > LensUpLimNbr Then 
				MsgBox("Number of surfaces cannot exceed " & LensUpLimNbr & ".")
				NbrData.Focus()
				Exit Sub
			ElseIf Nwavei < 1 Then 
				MsgBox("Number of wavelength should be more than zero.")
				NbrWave.Focus()
				Exit Sub
			ElseIf Nwavei > 5 Then 
				MsgBox("Number of wavelength cannot exceed 5.")
				NbrWave.Focus()
				Exit Sub
			End If
		Else
            If DataNamei = "" Then
                MsgBox("レンズデータ識別名が定義されていません。")
                DataName.Focus()
                Exit Sub
            ElseIf Msurfi - 1 < LensLoLimNbr Then
                MsgBox("レンズ面数は" & LensLoLimNbr & "以上必要です。")
                NbrData.Focus()
                Exit Sub
            ElseIf Msurfi - 1 > LensUpLimNbr Then
                MsgBox("レンズ面数の上限は" & LensUpLimNbr & "です。")
                NbrData.Focus()
                Exit Sub
            ElseIf Nwavei < 1 Then
                MsgBox("波長数の下限は1です。")
                NbrWave.Focus()
                Exit Sub
            ElseIf Nwavei > 5 Then
                MsgBox("波長数の上限は5です。")
                NbrWave.Focus()
                Exit Sub
            End If
        End If
		
		' NewDataFlag stays 0 while the data is reset and is set to 1 only once the new lens is
		' ready.
		NewDataFlag = 0
		' The grid is hidden while its size and contents are rebuilt.
		MIVIRO.Lens.Visible = False
		LensHeadder = DataName.Text
		Msurf = Val(NbrData.Text) + 1
		Nwave = Val(NbrWave.Text)
        ' Example: Nwave 3 gives 6 + 3 + 3 = 12 columns, and 5 surfaces (Msurf 6) give 7 rows.
        MIVIRO.Lens.ColumnCount = 6 + Nwave + 3
        MIVIRO.Lens.RowCount = Msurf + 1
		
		'初期設定
		For surface = 0 To Msurf
			' Indices 0 to Msurf are reset: slot 0 for the object surface, one per counted
			' surface, and one more, matching Label4's note that the count excludes object and
			' image surfaces.
			Rd(surface) = 0
			cv(surface) = 0
			Th(surface) = 0
			' Surface 0 alone gets a thickness of 1.0E+15, and its Clap is set the same way
			' further down.
			If surface = 0 Then Th(surface) = 1.0E+15
            GLname(surface) = "AIR"
			' All five index slots are reset whatever Nwave is, since 5 is the largest wavelength
			' count allowed.
			For IRwave = 1 To 5
				Rn(surface, IRwave) = 1
			Next IRwave
			IClap(surface) = 0
			Clap(surface) = 1
			Uclap(surface) = 0
			If surface = 0 Then Clap(0) = 1.0E+15
			IASPV(surface) = 0
			Conic(surface) = 0
			For C = 0 To 4
				ASPV(surface, C) = 0
			Next C
			SPCom(surface) = " "
			CAcom(surface) = "A   "
			ITILT(surface) = 0
			For C = 1 To 3
				TILT(surface, C) = 0
			Next C
			DEC(surface, 1) = 0
			DEC(surface, 2) = 0
			'２番目と３番目
			IobsV(surface) = 0
			COBS(surface) = 0
			ObsYV(surface) = 0
			ObsXV(surface) = 0
		Next surface
		' The new lens starts with no data file names.
		CurDataFile = ""
		LensDataFile = ""
		
		' クリア
		ParaClear()
		
		' DEFINI.SSopen is called only after the arrays are reset and ParaClear has run.
		DEFINI.SSopen()
		
		MIVIRO.Lens.Visible = True
        MIVIRO.AspDataLabel.Visible = True
		MIVIRO.AspDataName.Text = LensHeadder
        MIVIRO.AspDataName.Visible = True

        ' Closing first runs FormClosed, which re-enables MIVIRO. MIVIRO.Lens.Focus further down needs
        ' the main form enabled again.
        Me.Close()
        ' EditOpen and NEditLines are set only after the dialog has closed.
        EditOpen = 1
		NEditLines = 0
		TempText = "" ' 後で Sub InpDouble で必要
		NewDataFlag = 1 ' 新規データ作成
		
        ' These controls are looked up by name through MIVIRO's Controls collection.
        MIVIRO.Controls("EditCloseLabel").Visible = True
        MIVIRO.Controls("EditClose").Visible = True
        MIVIRO.Controls("EditIns").Visible = True
        MIVIRO.Controls("EditDel").Visible = True
        MIVIRO.Controls("Lens").Enabled = True
        MIVIRO.Lens.Enabled = True
        MIVIRO.Lens.Focus()
        ' Item(2, 1) is column 2 of row 1, the first row after the object-surface row 0.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(2, 1)  '現在行を固定
    End Sub

    Private Sub OK_Button_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OK_button.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Right goes to Cancel and Up goes back to the wavelength box; other keys keep focus on
		' OK.
		If KeyCode = System.Windows.Forms.Keys.Right Then
			Cancel_Button.Focus()
		ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
			NbrWave.Focus()
		End If
	End Sub
	

	Private Sub DataName_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataName.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Escape restores the name saved in Tag by DataName_Enter.
            DataName.Text = CStr(DataName.Tag)
            DataName.SelectAll()
        End If
    End Sub

End Class
