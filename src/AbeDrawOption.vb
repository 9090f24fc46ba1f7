' Lets the user set the axis scales of the aberration, spot-diagram and MTF graphs in nine text
' boxes, then either stores them in shared fields or relaunches the graph window. Load copies the
' shared values into the boxes. Each box saves its text in Tag on Enter, passes typed characters
' to InpFloat, restores Tag on Escape, and reformats its number on the Enter key or on Leave.
' ExeButton_Click reads every box back into the shared fields, checks the MTF frequency limits in
' Graph/Report mode, and picks a display path from RayInterFace and GraphInterface. MIVIRO and
' LensDrawG stay disabled while the dialog is open, and the close paths re-enable whichever window
' the flags point to.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
''' <summary>
''' The arrow-key handlers lay the fields out as a grid: SA, AST, DIS and COL on the top row; COM,
''' Spot and SPDstep below them; the MTF maximum and interval below COM and Spot; then the Setup and
''' Close buttons. A field's Up, Down, Left and Right targets follow from that grid.
''' </summary>
Friend Class AbeDrawOption
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Click and Enter both leave the whole text selected, which is also the state every KeyPress
    ''' and Escape path returns the box to.
    ''' </summary>
    Private Sub ASTscaleBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ASTscaleBox.Click
        ASTscaleBox.SelectionStart = ASTscaleBox.TextLength
        ASTscaleBox.SelectAll()

    End Sub

    Private Sub ASTscaleBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ASTscaleBox.Enter

        ' Tag holds the text as it was when focus arrived. KeyUp restores it when Escape is
        ' released, so Escape undoes everything typed since then, including any reformatting done
        ' by the Enter key.
        ASTscaleBox.Tag = ASTscaleBox.Text
        ASTscaleBox.SelectionStart = ASTscaleBox.TextLength
        ASTscaleBox.SelectAll()

    End Sub

    Private Sub ASTscaleBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ASTscaleBox.KeyDown
        ' AST is on the top row, so Up is swallowed, and Left, Right and Down move to SA, DIS and
        ' Spot. Other keys only get Handled set. Handled alone does not suppress KeyPress
        ' (SuppressKeyPress is never set), so typed characters still reach the KeyPress handler
        ' below.
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            eventArgs.Handled = True
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            SAscaleBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            DISscaleBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            SpotScaleBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

	Private Sub ASTscaleBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ASTscaleBox.KeyPress
		' Every character ends with KeyAscii = 0, so the TextBox never inserts a key itself. The
		' Enter key reformats the current value, and any other character goes to InpFloat together
		' with the box and 16, the same width as the '@' pad used below.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim KeyString As String
		Dim A As Double
		KeyString = VB.Chr(KeyAscii)
		If KeyString = vbCr Then
			TempText = ""
			' Val reads only the leading number and returns 0 for text without one, so "abc"
			' becomes 0.000000 and "12." becomes 12.000000.
			A = Val(ASTscaleBox.Text)
			If A = 0 Then
				ASTscaleBox.Text = VB6.Format(A, "0.000000")
			ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
				' Magnitudes of 100000 or more, or below 0.00001 but not zero, get scientific
				' form: 250000 gives 2.500000E+05 and 0.000002 gives 2.000000E-06, while 123.4
				' takes the fixed branch and gives 123.400000.
				ASTscaleBox.Text = VB6.Format(A, "0.000000E+00")
			Else
				ASTscaleBox.Text = VB6.Format(A, "#####0.000000")
			End If
			' Sixteen '@' placeholders fill from the right, so shorter text is padded on the left
			' with spaces and shows right-aligned in the box.
			ASTscaleBox.Text = VB6.Format(ASTscaleBox.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else 
            InpFloat(ASTscaleBox, 16, KeyString, 0)
			KeyAscii = 0
		End If
		' Writing back Chr(0) with Handled set keeps the character out of the TextBox. The caret
		' and selection are then reset so the whole text is selected again.
		eventArgs.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			ASTscaleBox.SelectionStart = ASTscaleBox.TextLength
			ASTscaleBox.SelectAll()
		End If
	End Sub

	Private Sub ASTscaleBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ASTscaleBox.KeyUp
		Dim KeyCode As Short = e.KeyCode
		' 27 is the Escape key code. Acting on KeyUp means the restore happens after any KeyPress
		' processing of the same key.
		If KeyCode = 27 Then
			ASTscaleBox.Text = ASTscaleBox.Tag
			ASTscaleBox.SelectionStart = ASTscaleBox.TextLength
			ASTscaleBox.SelectAll()
		End If
	End Sub

	''' <summary>
	''' Leaving by Tab, arrow or mouse runs the same normalisation as the Enter key, so the box
	''' always holds formatted text when ExeButton_Click reads it with Val.
	''' </summary>
	Private Sub ASTscaleBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ASTscaleBox.Leave
		TempText = ""
		Dim A As Double
		A = Val(ASTscaleBox.Text)
		If A = 0 Then
			ASTscaleBox.Text = VB6.Format(A, "0.000000")
		ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
			ASTscaleBox.Text = VB6.Format(A, "0.000000E+00")
		Else
			ASTscaleBox.Text = VB6.Format(A, "#####0.000000")
		End If
		ASTscaleBox.Text = VB6.Format(ASTscaleBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub

	''' <summary>
	''' Me.Close raises FormClosed, which runs this same chain of checks, so the chosen window is
	''' enabled twice. The order decides which window wins: any Graph/Report flag first, then the
	''' two drawing forms, then GraphInterface, and MIVIRO only as the fallback.
	''' </summary>
	Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click

		Me.Close()

        If GraphReportFlag <> 0 Then
            GraphReport.Enabled = True
        ElseIf AbeDrawG1Flag = 1 Then
            AbeDrawG1.Enabled = True
            AbeDrawG1.Focus()
        ElseIf AbeDrawG2Flag = 1 Then
            AbeDrawG2.Enabled = True
            AbeDrawG2.Focus()
        ElseIf GraphInterface <> 0 Then
            GraphReport.Enabled = True
            GraphReport.Focus()
        Else
            MIVIRO.Enabled = True
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            MIVIRO.Focus()
        End If

	End Sub

	''' <summary>
	''' Up returns to Spot and Left to ExeButton. Handled is never set here, so other keys keep the
	''' button's default behaviour, such as Space or Enter clicking it.
	''' </summary>
	Private Sub CloseButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CloseButton.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000

		If KeyCode = System.Windows.Forms.Keys.Up Then
            SpotScaleBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
			ExeButton.Focus()
		End If
	End Sub

    Private Sub COLscaleBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles COLscaleBox.Click
        COLscaleBox.SelectionStart = COLscaleBox.TextLength
        COLscaleBox.SelectAll()

    End Sub

    Private Sub COLscaleBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles COLscaleBox.Enter

        ' Same snapshot as the other boxes; COLscaleBox_KeyUp restores it on Escape.
        COLscaleBox.Tag = COLscaleBox.Text
        COLscaleBox.SelectionStart = COLscaleBox.TextLength
        COLscaleBox.SelectAll()

    End Sub

    Private Sub COLscaleBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles COLscaleBox.KeyDown
        ' COL is the right end of the top row. Only Left moves (to DIS); Up, Right, Down and all
        ' other keys are swallowed.
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            eventArgs.Handled = True
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            DISscaleBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            eventArgs.Handled = True
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            eventArgs.Handled = True
        Else
            eventArgs.Handled = True
        End If
    End Sub

	Private Sub COLscaleBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles COLscaleBox.KeyPress
		' Same Enter/InpFloat scheme as the other boxes. The value reaches COLscaleV only when
		' ExeButton_Click reads the text.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim KeyString As String
		Dim A As Double
		KeyString = VB.Chr(KeyAscii)
		If KeyString = vbCr Then
			TempText = ""
			A = Val(COLscaleBox.Text)
			If A = 0 Then
				COLscaleBox.Text = VB6.Format(A, "0.000000")
			ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
				COLscaleBox.Text = VB6.Format(A, "0.000000E+00")
			Else
				COLscaleBox.Text = VB6.Format(A, "#####0.000000")
			End If
			COLscaleBox.Text = VB6.Format(COLscaleBox.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else 
            InpFloat(COLscaleBox, 16, KeyString, 0)
			KeyAscii = 0
		End If
		eventArgs.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			COLscaleBox.SelectionStart = COLscaleBox.TextLength
			COLscaleBox.SelectAll()
		End If
	End Sub

	Private Sub COLscaleBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles COLscaleBox.KeyUp
		Dim KeyCode As Short = e.KeyCode
		If KeyCode = 27 Then
			COLscaleBox.Text = COLscaleBox.Tag
			COLscaleBox.SelectionStart = COLscaleBox.TextLength
			COLscaleBox.SelectAll()
		End If
	End Sub

	Private Sub COLscaleBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles COLscaleBox.Leave
		' TempText is a shared field cleared whenever an entry is finished, both here and in every
		' box's Enter-key branch.
		TempText = ""
		Dim A As Double
		A = Val(COLscaleBox.Text)
		If A = 0 Then
			COLscaleBox.Text = VB6.Format(A, "0.000000")
		ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
			COLscaleBox.Text = VB6.Format(A, "0.000000E+00")
		Else
			COLscaleBox.Text = VB6.Format(A, "#####0.000000")
		End If
		COLscaleBox.Text = VB6.Format(COLscaleBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub

    Private Sub COMscaleBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles COMscaleBox.Click
        COMscaleBox.SelectionStart = COMscaleBox.TextLength
        COMscaleBox.SelectAll()

    End Sub

    Private Sub COMscaleBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles COMscaleBox.Enter

        ' COM keeps its own Tag, so Escape here never touches the other boxes.
        COMscaleBox.Tag = COMscaleBox.Text
        COMscaleBox.SelectionStart = COMscaleBox.TextLength
        COMscaleBox.SelectAll()

    End Sub

    Private Sub COMscaleBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles COMscaleBox.KeyDown
        ' COM starts the second row: Up goes to SA, Right to Spot and Down to the MTF maximum.
        ' Left falls into an empty branch, so it neither moves focus nor is marked handled and
        ' keeps the TextBox default of moving the caret.
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            SAscaleBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            SpotScaleBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            MTFfrqMaxBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

	Private Sub COMscaleBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles COMscaleBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim KeyString As String
		Dim A As Double
		KeyString = VB.Chr(KeyAscii)
		If KeyString = vbCr Then
			TempText = ""
			' A negative entry keeps its sign here and in COMscaleV. Only SPDstepV and the two MTF
			' values are made positive with Abs in ExeButton_Click.
			A = Val(COMscaleBox.Text)
			If A = 0 Then
				COMscaleBox.Text = VB6.Format(A, "0.000000")
			ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
				COMscaleBox.Text = VB6.Format(A, "0.000000E+00")
			Else
				COMscaleBox.Text = VB6.Format(A, "#####0.000000")
			End If
			COMscaleBox.Text = VB6.Format(COMscaleBox.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else 
            InpFloat(COMscaleBox, 16, KeyString, 0)
			KeyAscii = 0
		End If
		eventArgs.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			COMscaleBox.SelectionStart = COMscaleBox.TextLength
			COMscaleBox.SelectAll()
		End If
	End Sub

	Private Sub COMscaleBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles COMscaleBox.KeyUp
		Dim KeyCode As Short = e.KeyCode
		If KeyCode = 27 Then
			COMscaleBox.Text = COMscaleBox.Tag
			COMscaleBox.SelectionStart = COMscaleBox.TextLength
			COMscaleBox.SelectAll()
		End If
	End Sub

	Private Sub COMscaleBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles COMscaleBox.Leave
		TempText = ""
		Dim A As Double
		A = Val(COMscaleBox.Text)
		If A = 0 Then
			COMscaleBox.Text = VB6.Format(A, "0.000000")
		ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
			COMscaleBox.Text = VB6.Format(A, "0.000000E+00")
		Else
			COMscaleBox.Text = VB6.Format(A, "#####0.000000")
		End If
		COMscaleBox.Text = VB6.Format(COMscaleBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub

    Private Sub DISscaleBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DISscaleBox.Click
        DISscaleBox.SelectionStart = DISscaleBox.TextLength
        DISscaleBox.SelectAll()

    End Sub

    Private Sub DISscaleBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DISscaleBox.Enter

        ' Snapshot for Escape, as in the other boxes.
        DISscaleBox.Tag = DISscaleBox.Text
        DISscaleBox.SelectionStart = DISscaleBox.TextLength
        DISscaleBox.SelectAll()

    End Sub

    Private Sub DISscaleBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DISscaleBox.KeyDown
        ' DIS sits between AST and COL: Left goes to AST, Right to COL and Down to SPDstep, while
        ' Up is swallowed.
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            eventArgs.Handled = True
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            ASTscaleBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            COLscaleBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            SPDstepBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

	Private Sub DISscaleBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DISscaleBox.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim KeyString As String
		Dim A As Double
		KeyString = VB.Chr(KeyAscii)
		If KeyString = vbCr Then
			TempText = ""
			' Example: -3.5 lies between 0.00001 and 100000 in magnitude, so it takes the fixed
			' branch and shows as -3.500000.
			A = Val(DISscaleBox.Text)
			If A = 0 Then
				DISscaleBox.Text = VB6.Format(A, "0.000000")
			ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
				DISscaleBox.Text = VB6.Format(A, "0.000000E+00")
			Else
				DISscaleBox.Text = VB6.Format(A, "#####0.000000")
			End If
			DISscaleBox.Text = VB6.Format(DISscaleBox.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else 
            InpFloat(DISscaleBox, 16, KeyString, 0)
			KeyAscii = 0
		End If
		eventArgs.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			DISscaleBox.SelectionStart = DISscaleBox.TextLength
			DISscaleBox.SelectAll()
		End If
	End Sub

	Private Sub DISscaleBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DISscaleBox.KeyUp
		Dim KeyCode As Short = e.KeyCode
		If KeyCode = 27 Then
			DISscaleBox.Text = DISscaleBox.Tag
			DISscaleBox.SelectionStart = DISscaleBox.TextLength
			DISscaleBox.SelectAll()
		End If
	End Sub

	Private Sub DISscaleBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DISscaleBox.Leave
		' Same three-way format as the Enter key, so leaving and pressing Enter give identical
		' text.
		TempText = ""
		Dim A As Double
		A = Val(DISscaleBox.Text)
		If A = 0 Then
			DISscaleBox.Text = VB6.Format(A, "0.000000")
		ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
			DISscaleBox.Text = VB6.Format(A, "0.000000E+00")
		Else
			DISscaleBox.Text = VB6.Format(A, "#####0.000000")
		End If
		DISscaleBox.Text = VB6.Format(DISscaleBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub

    ''' <summary>
    ''' Copies every box into the shared scale fields first, so even a run that stops on a
    ''' validation message has already changed them. It then checks the MTF maximum and interval
    ''' outside GraphReportFlag 1, and finally picks the display path at L0.
    ''' </summary>
    Private Sub ExeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExeButton.Click
        Dim MTFfrqNbr As Short
        Dim MsgL As String
        Dim Nyquist As Double
        Dim LongWv As Double
        Dim iw As Short
        Dim iwLong As Short
        Dim SavedInterface, SavedFlag As Short

#Region "パラメータの読み取りチェック"
        'グラフスケールをセットする
        SAscaleV = Val(SAscaleBox.Text)
        ' Val of formatted text reads back the number written by the format, including the
        ' scientific form such as 2.500000E+05.
        ASTscaleV = Val(ASTscaleBox.Text)
        DISscaleV = Val(DISscaleBox.Text)
        COLscaleV = Val(COLscaleBox.Text)
        COMscaleV = Val(COMscaleBox.Text)
        SpdPlotScale = Val(SpotScaleBox.Text)
        ' The spot step and both MTF values are stored as magnitudes, so an entry of -5 counts as
        ' 5 in the checks below.
        SPDstepV = Math.Abs(Val(SPDstepBox.Text))
        MTFfrqMax = Math.Abs(Val(MTFfrqMaxBox.Text))
        MTFfrqInterval = Math.Abs(Val(MTFfrqIntervalBox.Text))
        ' GraphReportFlag 1 skips every frequency check and goes straight to the display code.
        If GraphReportFlag = 1 Then                                       'Graph/reportの自動処理フラグがON
            'GraphReportFlag = 1 の処理
        Else
            '含む場合
            If GraphReportFlag <> 0 And MTFfrqMax <= 0 Then
                ' With a Graph/Report flag set, a zero maximum, such as the value MenuInitialize
                ' writes, is refused here before any cutoff is computed.
                If Language = "ENG" Then
                    MsgL = "Invalid 'Max Frequency'"
                Else
                    MsgL = "最大周波数は正値が必要です。"
                End If
                ' Each refusal shows a message in the current Language, puts focus on the
                ' offending box and leaves without closing the dialog.
                MsgBox(MsgL, MsgBoxStyle.OkOnly, AppName)
                MTFfrqMaxBox.Focus()
                Exit Sub
            End If
            ' The same rule applies to the interval: zero or a value that was entered negative and
            ' made positive by Abs is checked here, and only zero fails.
            If GraphReportFlag <> 0 And MTFfrqInterval <= 0 Then
                If Language = "ENG" Then
                    MsgL = "Frequency Interval must be >0 ."
                Else
                    MsgL = "周波数ステップ間隔は正値が必要です。"
                End If
                MsgBox(MsgL, MsgBoxStyle.OkOnly, AppName)
                MTFfrqIntervalBox.Focus()
                Exit Sub
            End If

            ' With GraphReportFlag 0, the two tests together send every RayInterFace value to L0,
            ' because 7 passes the first test but fails the second. The cutoff and step checks
            ' below therefore run only for flags other than 0 and 1.
            If GraphReportFlag = 0 And RayInterFace <> 7 Then GoTo L0

            If GraphReportFlag = 0 And RayInterFace <> 0 Then GoTo L0 '１群指定の場合

            ' ImgNA is the numerator of the cutoff 2*NA/wavelength computed in both branches
            ' below.
            Nyquist = ImgNA

            '単波長の場合
            If SPDwaveNbr = 0 Then

                ' With SPDwaveNbr 0, all Nwave wavelengths are in play. iwStart and iwEnd are set
                ' to span them, and the loop finds the longest wavelength with positive weight,
                ' which gives the lowest cutoff. WaveMax starts from WaveLen(1) whatever its
                ' weight, so wavelength 1 wins unless a weighted one is longer.
                iwStart = 1
                iwEnd = Nwave
                LongWv = 0
                iwLong = 1
                Dim WaveMax As Double = WaveLen(iwLong)
                For iw = 1 To Nwave
                    If WaveWgt(iw) > 0 Then
                        If WaveMax < WaveLen(iw) Then
                            iwLong = iw : WaveMax = WaveLen(iw)
                        End If
                    End If
                Next iw
                ' Example: ImgNA 0.25 and WaveLen 500 give 500*0.001 = 0.5, so the cutoff is
                ' 2*0.25/0.5 = 1.0.
                LongWv = (2 * Nyquist / ((WaveLen(iwLong) * 0.001)))
            Else
                ' Otherwise the cutoff uses wavelength 1 alone.
                iwLong = 1
                LongWv = 2 * Nyquist / (WaveLen(1) * 0.001)
            End If

            If MTFfrqMax <= 0 Then
                If Language = "ENG" Then
                    MsgL = "Invalid 'Max Frequency'"
                Else
                    MsgL = "最大周波数は正値が必要です。"
                End If
                MsgBox(MsgL, MsgBoxStyle.OkOnly, AppName)
                MTFfrqMaxBox.Focus()
                Exit Sub
            End If
            ' A maximum above the cutoff is refused. The message shows the wavelength index and
            ' the cutoff to two decimals, for example "2NA/wv3=1.00".
            If MTFfrqMax > LongWv Then
                If Language = "ENG" Then
                    MsgL = "'Max Frequency' exceeds 'Cutoff Frequency'(2NA/wv"
                    MsgL = MsgL & iwLong & "=" & LongWv.ToString("F2") & ")."
                Else
                    MsgL = "最大周波数が遮断周波数(2NA/wv"
                    MsgL = MsgL & iwLong & "=" & LongWv.ToString("F2") & ")を超えます。"
                End If
                MsgBox(MsgL, MsgBoxStyle.OkOnly, AppName)
                MTFfrqMaxBox.Focus()
                Exit Sub
            End If
            If MTFfrqMax = 0 Then
                If LongWv > 100 Then
                    MTFfrqMax = 100
                Else
                    MTFfrqMax = Val((LongWv - 0.5).ToString("F0"))
                End If
            End If
            If MTFfrqInterval <= 0 Then
                If Language = "ENG" Then
                    MsgL = "Frequency Interval must be >0 ."
                Else
                    MsgL = "周波数ステップ間隔は正値が必要です。"
                End If
                MsgBox(MsgL, MsgBoxStyle.OkOnly, AppName)
                MTFfrqIntervalBox.Focus()
                Exit Sub
            End If
            If MTFfrqInterval = 0 And GraphReportFlag = 1 Then
                MTFfrqNbr = 10
                MTFfrqInterval = MTFfrqMax / 10
            Else
                ' MTFfrqNbr is a Short, so the Double quotient is rounded on assignment, and the
                ' 0.05 pushes values near a half upward. Example: 100 / 8 = 12.5, plus 0.05 gives
                ' 13; 100 / 30 = 3.33, plus 0.05 gives 3. The count is capped at 21 so it always
                ' fits a Short and still fails the 20-step test below.
                MTFfrqNbr = Math.Min(MTFfrqMax / MTFfrqInterval + 0.05, 21)
            End If
            ' More than 20 steps warns, moves focus and leaves without drawing.
            If MTFfrqNbr > 20 Then
                If Language = "ENG" Then
                    ' The English and Japanese texts are built in two parts and joined, and the
                    ' box that gets focus afterwards is the interval box.
                    MsgL = "Arrange the 'Max Frequency' or 'Frequency Interval'"
                    MsgL = MsgL & "not to make the number of frequency steps larger than 20."
                Else
                    MsgL = "周波数間隔ステップ数が20以下になるように、"
                    MsgL = MsgL & "最大周波数または周波数間隔を調整してください。"
                End If
                MsgBox(MsgL, MsgBoxStyle.OkOnly, AppName)
                MTFfrqIntervalBox.Focus()
                Exit Sub
            End If

        End If
#End Region


#Region "グラフ表示処理"
' All paths arrive here: GraphReportFlag 1, GraphReportFlag 0, or a flag that passed every check.
' Each branch closes the dialog; the branches differ in which window is enabled and owned
' afterwards.
L0:
        '非球面曲線を表示する場合
        If RayInterFace = 11 Then
            ' FormClosed also sets Enabled on MIVIRO and the drawing forms from the flags. This
            ' branch disables MIVIRO and LensDrawG after Close and gives AbeDrawG1 to MIVIRO as owner,
            ' kept on top.
            Me.Close()
            MIVIRO.Enabled = False
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
            AbeDrawG1.Owner = MIVIRO
            AbeDrawG1.Enabled = True
            AbeDrawG1.TopMost = True

        ElseIf RayInterFace = 2 Then '収差図表示の場合
            ' Unlike 11 and 12, this branch leaves the enabling of MIVIRO to the FormClosed handler.
            AbeDrawG1.Owner = MIVIRO
            ' Focus is given before Close. The close then runs the FormClosed chain, which enables
            ' AbeDrawG1 only if AbeDrawG1Flag is 1 and no Graph/Report flag is set.
            AbeDrawG1.Focus()
            Me.Close()

        ElseIf RayInterFace = 12 Then '歪曲収差暫定表示グラフの場合

            ' This matches the 11 branch but for AbeDrawG2, and without TopMost.
            Me.Close()
            MIVIRO.Enabled = False
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
            AbeDrawG2.Owner = MIVIRO
            AbeDrawG2.Enabled = True

        ElseIf GraphInterface <> 0 Then 'Graph/Reportメニュの場合

            ' GraphInterface becomes the Graph/Report flag, so the FormClosed chain run by
            ' Me.Close takes its first branch and enables GraphReport. Both values are saved and
            ' written back after the two closes, so GraphReport.Show starts from the values set
            ' here whatever the closes change.
            GraphReportFlag = GraphInterface
            SavedInterface = GraphInterface
            SavedFlag = GraphReportFlag
            Me.Close()
            GraphReport.Close()
            GraphInterface = SavedInterface
            GraphReportFlag = SavedFlag
            ' Incremented by one each time this branch relaunches GraphReport.
            GraphReportExeCount += 1S

            ' GRMMTF 0 selects FftDirectFlag 0, and any other GRMMTF value selects 1.
            If GRMMTF = 0 Then
                FftDirectFlag = 0
            Else
                FftDirectFlag = 1
            End If
            ' Show after Close brings GraphReport up again with the scale fields set at the top of
            ' this method.
            GraphReport.Show()
        Else
            ' No display mode matched, so control simply returns to MIVIRO and, if a lens is drawn,
            ' to LensDrawG.
            Me.Close()
            MIVIRO.Enabled = True
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            MIVIRO.Focus()
        End If
#End Region

    End Sub

    Private Sub ExeButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ExeButton.KeyDown
        ' Only Up (to COM) and Right (to Close) move focus. Left, Down and other keys fall into
        ' empty branches and keep the button's default handling.
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            COMscaleBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            CloseButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
        Else
        End If

    End Sub

    ''' <summary>
    ''' Runs before the dialog appears. It sets up F1 help, disables the calling windows, translates
    ''' the captions by Language, and fills each box from its shared field with the same three-way
    ''' format the boxes use on the Enter key and on Leave.
    ''' </summary>
    Private Sub AbeDrawOption_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim EXEFileInfo As System.IO.FileInfo = New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        ' The help file is looked up as hlp\MIVIRO.chm under the executable's folder, and F1 opens
        ' topic id 12012.
        HelpProvider1.HelpNamespace = EXEFileInfo.Directory.FullName + "\hlp\MIVIRO.chm"

        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TopicId)
        HelpProvider1.SetHelpKeyword(Me, "12012")

        MenuHelp.Visible = True
        ' MIVIRO and LensDrawG stay disabled while the dialog is open; the close paths re-enable
        ' them.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False

        ' TopMost keeps the dialog above the windows it has just disabled.
        TopMost = True

        If Language = "ENG" Then
            Me.Text = "Evaluation Graph Scale"
            MenuClose.Text = "Close"
            MenuInitialize.Text = "Initialize"
            MenuHelp.Text = "Help"
            MidashiLabel1.Text = "Setup the scale of graphics for Evaluation analysis. if zero value indicated, program will decide the provisional value for each evaluation calculation."
            ExeButton.Text = "Setup"
            ' When a Graph/Report interface is active, the button reads ReDraw, which matches the
            ' GraphInterface branch of ExeButton_Click.
            If GraphInterface <> 0 Then ExeButton.Text = "ReDraw"
            CloseButton.Text = "Close"
        Else
            Me.Text = "評価グラフスケールの設定"
            MenuClose.Text = "閉じる"
            MenuInitialize.Text = "初期化"
            MenuHelp.Text = "ヘルプ"

            MidashiLabel1.Text = "収差図、MTF図のプロットスケールを収差軸端点、周波数軸端点の値で指定します。0値を指定するとプログラムが各グラフ毎に仮設定します。"
            ExeButton.Text = "設定"
            If GraphInterface <> 0 Then ExeButton.Text = "再描画"
            CloseButton.Text = "閉じる"
        End If


        'グラフスケールの表示
        If Language = "ENG" Then
            gscale1Label.Text = "Londitudinal SA"
        Else
            gscale1Label.Text = "球面収差"
        End If
        Dim A As Double
        A = SAscaleV
        ' Math.Abs(A) = 0 is the same zero test as A = 0 in the box handlers, so each value shows
        ' here exactly as it would after the Enter key.
        If Math.Abs(A) = 0 Then
            SAscaleBox.Text = VB6.Format(A, "0.000000")
        ElseIf Math.Abs(A) >= 100000 Or Math.Abs(A) < 0.00001 Then
            SAscaleBox.Text = VB6.Format(A, "0.000000E+00")
        Else
            SAscaleBox.Text = VB6.Format(A, "#####0.000000")
        End If
        SAscaleBox.Text = VB6.Format(SAscaleBox.Text, "@@@@@@@@@@@@@@@@")
        If Language = "ENG" Then
            gscale2Label.Text = " Astigma(Field Sag)"
        Else
            gscale2Label.Text = "非点収差(像面湾曲）"
        End If
        A = ASTscaleV
        If Math.Abs(A) = 0 Then
            ASTscaleBox.Text = VB6.Format(A, "0.000000")
        ElseIf Math.Abs(A) >= 100000 Or Math.Abs(A) < 0.00001 Then
            ASTscaleBox.Text = VB6.Format(A, "0.000000E+00")
        Else
            ASTscaleBox.Text = VB6.Format(A, "#####0.000000")
        End If
        ASTscaleBox.Text = VB6.Format(ASTscaleBox.Text, "@@@@@@@@@@@@@@@@")
        If Language = "ENG" Then
            gscale3Label.Text = "  %Distortion"
        Else
            gscale3Label.Text = "%歪曲収差"
        End If
        A = DISscaleV
        If Math.Abs(A) = 0 Then
            DISscaleBox.Text = VB6.Format(A, "0.000000")
        ElseIf Math.Abs(A) >= 100000 Or Math.Abs(A) < 0.00001 Then
            DISscaleBox.Text = VB6.Format(A, "0.000000E+00")
        Else
            DISscaleBox.Text = VB6.Format(A, "#####0.000000")
        End If
        DISscaleBox.Text = VB6.Format(DISscaleBox.Text, "@@@@@@@@@@@@@@@@")

        If Language = "ENG" Then
            gscale4Label.Text = "Lateral Color"
        Else
            gscale4Label.Text = "倍率色収差"
        End If
        A = COLscaleV
        If Math.Abs(A) = 0 Then
            COLscaleBox.Text = VB6.Format(A, "0.000000")
        ElseIf Math.Abs(A) >= 100000 Or Math.Abs(A) < 0.00001 Then
            COLscaleBox.Text = VB6.Format(A, "0.000000E+00")
        Else
            COLscaleBox.Text = VB6.Format(A, "#####0.000000")
        End If
        COLscaleBox.Text = VB6.Format(COLscaleBox.Text, "@@@@@@@@@@@@@@@@")
        If Language = "ENG" Then
            gscale6Label.Text = "Intercept Error"
        Else
            gscale6Label.Text = "横収差"
        End If
        A = COMscaleV
        If Math.Abs(A) = 0 Then
            COMscaleBox.Text = VB6.Format(A, "0.000000")
        ElseIf Math.Abs(A) >= 100000 Or Math.Abs(A) < 0.00001 Then
            COMscaleBox.Text = VB6.Format(A, "0.000000E+00")
        Else
            COMscaleBox.Text = VB6.Format(A, "#####0.000000")
        End If
        COMscaleBox.Text = VB6.Format(COMscaleBox.Text, "@@@@@@@@@@@@@@@@")

        If Language = "ENG" Then
            Label7.Text = "Spot diagram radius"
        Else
            Label7.Text = "スポット半径サイズ"
        End If
        ' The spot radius, spot step and MTF values below use the same format, so every one of the
        ' nine boxes opens with text of the same shape.
        A = SpdPlotScale
        If Math.Abs(A) = 0 Then
            SpotScaleBox.Text = VB6.Format(A, "0.000000")
        ElseIf Math.Abs(A) >= 100000 Or Math.Abs(A) < 0.00001 Then
            SpotScaleBox.Text = VB6.Format(A, "0.000000E+00")
        Else
            SpotScaleBox.Text = VB6.Format(A, "#####0.000000")
        End If
        SpotScaleBox.Text = VB6.Format(SpotScaleBox.Text, "@@@@@@@@@@@@@@@@")
        If Language = "ENG" Then
            ' vbCrLf splits this caption over two lines in both languages.
            Label8.Text = "Defocus Step Size" & vbCrLf & "for multiple Spot Diagram"
        Else
            Label8.Text = "複数スポッ図の" & vbCrLf & "デフォーカスステップ間隔"
        End If
        A = SPDstepV
        If Math.Abs(A) = 0 Then
            SPDstepBox.Text = VB6.Format(A, "0.000000")
        ElseIf Math.Abs(A) >= 100000 Or Math.Abs(A) < 0.00001 Then
            SPDstepBox.Text = VB6.Format(A, "0.000000E+00")
        Else
            SPDstepBox.Text = VB6.Format(A, "#####0.000000")
        End If
        SPDstepBox.Text = VB6.Format(SPDstepBox.Text, "@@@@@@@@@@@@@@@@")

        If Language = "ENG" Then
            Label9.Text = "MTF Max Frequency"
        Else
            Label9.Text = "MTFグラフの最大周波数"
        End If
        A = MTFfrqMax
        If Math.Abs(A) = 0 Then
            MTFfrqMaxBox.Text = VB6.Format(A, "0.000000")
        ElseIf Math.Abs(A) >= 100000 Or Math.Abs(A) < 0.00001 Then
            MTFfrqMaxBox.Text = VB6.Format(A, "0.000000E+00")
        Else
            MTFfrqMaxBox.Text = VB6.Format(A, "#####0.000000")
        End If
        MTFfrqMaxBox.Text = VB6.Format(MTFfrqMaxBox.Text, "@@@@@@@@@@@@@@@@")

        If Language = "ENG" Then
            Label10.Text = "MTF Frequency Interval "
        Else
            Label10.Text = "MTFグラフの周波数間隔"
        End If
        A = MTFfrqInterval
        If Math.Abs(A) = 0 Then
            MTFfrqIntervalBox.Text = VB6.Format(A, "0.000000")
        ElseIf Math.Abs(A) >= 100000 Or Math.Abs(A) < 0.00001 Then
            MTFfrqIntervalBox.Text = VB6.Format(A, "0.000000E+00")
        Else
            MTFfrqIntervalBox.Text = VB6.Format(A, "#####0.000000")
        End If
        MTFfrqIntervalBox.Text = VB6.Format(MTFfrqIntervalBox.Text, "@@@@@@@@@@@@@@@@")

    End Sub

    ''' <summary>
    ''' Runs on every close, including the Me.Close calls in the buttons, the menu and
    ''' ExeButton_Click. The checks run in order: any Graph/Report flag, then AbeDrawG1Flag,
    ''' AbeDrawG2Flag and GraphInterface, and last MIVIRO, with LensDrawG re-enabled only when
    ''' LensDrawnFlag is 1. Example: GraphReportFlag 0, AbeDrawG1Flag 0 and AbeDrawG2Flag 1 enable
    ''' and focus AbeDrawG2.
    ''' </summary>
    Private Sub AbeDrawOption_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


        If GraphReportFlag <> 0 Then
            GraphReport.Enabled = True
        ElseIf AbeDrawG1Flag = 1 Then
            AbeDrawG1.Enabled = True
            AbeDrawG1.Focus()
        ElseIf AbeDrawG2Flag = 1 Then
            AbeDrawG2.Enabled = True
            AbeDrawG2.Focus()
        ElseIf GraphInterface <> 0 Then
            GraphReport.Enabled = True
            GraphReport.Focus()
        Else
            MIVIRO.Enabled = True
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            MIVIRO.Focus()
        End If
    End Sub


    Private Sub SAscaleBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SAscaleBox.Click
        SAscaleBox.SelectionStart = SAscaleBox.TextLength
        SAscaleBox.SelectAll()

    End Sub

    Private Sub SAscaleBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SAscaleBox.Enter

        ' Snapshot for Escape; the first box of the grid behaves like the rest.
        SAscaleBox.Tag = SAscaleBox.Text
        SAscaleBox.SelectionStart = SAscaleBox.TextLength
        SAscaleBox.SelectAll()

    End Sub

    Private Sub SAscaleBox_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SAscaleBox.KeyDown
        ' SA is the top-left box: Right goes to AST and Down to COM. Up is swallowed, and Left has
        ' no branch of its own, so it falls to the Else and is swallowed as well.
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            eventArgs.Handled = True
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            ASTscaleBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            COMscaleBox.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

	Private Sub SAscaleBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SAscaleBox.KeyPress
		' The longitudinal SA scale follows the same Enter/InpFloat scheme and is stored in
		' SAscaleV only by ExeButton_Click.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim KeyString As String
		Dim A As Double
		KeyString = VB.Chr(KeyAscii)
		If KeyString = vbCr Then
			TempText = ""
			A = Val(SAscaleBox.Text)
			If A = 0 Then
				SAscaleBox.Text = VB6.Format(A, "0.000000")
			ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
				SAscaleBox.Text = VB6.Format(A, "0.000000E+00")
			Else
				SAscaleBox.Text = VB6.Format(A, "#####0.000000")
			End If
			SAscaleBox.Text = VB6.Format(SAscaleBox.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else 
            InpFloat(SAscaleBox, 16, KeyString, 0)
			KeyAscii = 0
		End If
		eventArgs.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
			SAscaleBox.SelectionStart = SAscaleBox.TextLength
			SAscaleBox.SelectAll()
		End If
	End Sub

	Private Sub SAscaleBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SAscaleBox.KeyUp
		Dim KeyCode As Short = e.KeyCode
		' Escape puts back the text from before focus arrived, even if the Enter key had already
		' reformatted it.
		If KeyCode = 27 Then
			SAscaleBox.Text = SAscaleBox.Tag
			SAscaleBox.SelectionStart = SAscaleBox.TextLength
			SAscaleBox.SelectAll()
		End If
	End Sub

	Private Sub SAscaleBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SAscaleBox.Leave
		' Clearing TempText on Leave matches the Enter-key branch, so the field is empty whichever
		' way an entry ends.
		TempText = ""
		Dim A As Double
		A = Val(SAscaleBox.Text)
		If A = 0 Then
			SAscaleBox.Text = VB6.Format(A, "0.000000")
		ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
			SAscaleBox.Text = VB6.Format(A, "0.000000E+00")
		Else
			SAscaleBox.Text = VB6.Format(A, "#####0.000000")
		End If
		SAscaleBox.Text = VB6.Format(SAscaleBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub

    Private Sub SpotScaleBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpotScaleBox.Click
        SpotScaleBox.SelectionStart = SpotScaleBox.TextLength
        SpotScaleBox.SelectAll()

    End Sub

    Private Sub SpotScaleBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SpotScaleBox.KeyDown
        ' KeyAscii here holds a key code, not a character. Spot sits in the middle of the grid: Up
        ' goes to AST, Left to COM, Right to SPDstep and Down to ExeButton.
        Dim KeyAscii As Short = e.KeyCode
        If KeyAscii = Keys.Up Then
            ASTscaleBox.Focus()
        ElseIf KeyAscii = Keys.Left Then
            COMscaleBox.Focus()
        ElseIf KeyAscii = Keys.Right Then
            SPDstepBox.Focus()
        ElseIf KeyAscii = Keys.Down Then
            ExeButton.Focus()
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub SpotScaleBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SpotScaleBox.KeyPress
        ' Same scheme as the other boxes; SpotScaleBox feeds SpdPlotScale in ExeButton_Click.
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim KeyString As String
        Dim A As Double
        KeyString = VB.Chr(KeyAscii)
        If KeyString = vbCr Then
            TempText = ""
            A = Val(SpotScaleBox.Text)
            If A = 0 Then
                SpotScaleBox.Text = VB6.Format(A, "0.000000")
            ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then
                SpotScaleBox.Text = VB6.Format(A, "0.000000E+00")
            Else
                SpotScaleBox.Text = VB6.Format(A, "#####0.000000")
            End If
            SpotScaleBox.Text = VB6.Format(SpotScaleBox.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            InpFloat(SpotScaleBox, 16, KeyString, 0)
            KeyAscii = 0
        End If
        e.KeyChar = VB.Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
            SpotScaleBox.SelectionStart = SpotScaleBox.TextLength
            SpotScaleBox.SelectAll()
        End If
    End Sub

    Private Sub SpotScaleBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SpotScaleBox.KeyUp
        Dim KeyCode As Short = e.KeyCode
        ' Keys.Escape is the same 27 that the other boxes compare against.
        If KeyCode = Keys.Escape Then
            SpotScaleBox.Text = SpotScaleBox.Tag
            SpotScaleBox.SelectionStart = SpotScaleBox.TextLength
            SpotScaleBox.SelectAll()
        End If
    End Sub

    Private Sub SpotScaleBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpotScaleBox.Leave
        TempText = ""
        Dim A As Double
        A = Val(SpotScaleBox.Text)
        If A = 0 Then
            SpotScaleBox.Text = VB6.Format(A, "0.000000")
        ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then
            SpotScaleBox.Text = VB6.Format(A, "0.000000E+00")
        Else
            SpotScaleBox.Text = VB6.Format(A, "#####0.000000")
        End If
        SpotScaleBox.Text = VB6.Format(SpotScaleBox.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub SPDstepBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SPDstepBox.Click
        SPDstepBox.SelectionStart = SPDstepBox.TextLength
        SPDstepBox.SelectAll()

    End Sub

    Private Sub SPDstepBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SPDstepBox.KeyDown
        ' Up goes to DIS and Left to Spot. Right, Down and other keys are swallowed, so Down does
        ' not reach the MTF row from here.
        Dim KeyAscii As Short = e.KeyCode
        If KeyAscii = Keys.Up Then
            DISscaleBox.Focus()
        ElseIf KeyAscii = Keys.Left Then
            SpotScaleBox.Focus()
        ElseIf KeyAscii = Keys.Right Then
            e.Handled = True
        ElseIf KeyAscii = Keys.Down Then
            e.Handled = True
        Else
            e.Handled = True
        End If
    End Sub

	Private Sub SPDstepBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SPDstepBox.KeyPress
		' A negative step typed here is shown with its sign, but ExeButton_Click stores it as its
		' magnitude.
		Dim KeyAscii As Short = Asc(e.KeyChar)
		Dim KeyString As String
		Dim A As Double
		KeyString = VB.Chr(KeyAscii)
		If KeyString = vbCr Then
			TempText = ""
			A = Val(SPDstepBox.Text)
			If A = 0 Then
				SPDstepBox.Text = VB6.Format(A, "0.000000")
			ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
				SPDstepBox.Text = VB6.Format(A, "0.000000E+00")
			Else
				SPDstepBox.Text = VB6.Format(A, "#####0.000000")
			End If
			SPDstepBox.Text = VB6.Format(SPDstepBox.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else 
            InpFloat(SPDstepBox, 16, KeyString, 0)
			KeyAscii = 0
		End If
		e.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then
			e.Handled = True
			SPDstepBox.SelectionStart = SPDstepBox.TextLength
			SPDstepBox.SelectAll()
		End If
	End Sub

	Private Sub SPDstepBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SPDstepBox.KeyUp
		Dim KeyCode As Short = e.KeyCode
		If KeyCode = 27 Then
			SPDstepBox.Text = SPDstepBox.Tag
			SPDstepBox.SelectionStart = SPDstepBox.TextLength
			SPDstepBox.SelectAll()
		End If
	End Sub

	Private Sub SPDstepBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SPDstepBox.Leave
		TempText = ""
		Dim A As Double
		A = Val(SPDstepBox.Text)
		If A = 0 Then
			SPDstepBox.Text = VB6.Format(A, "0.000000")
		ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
			SPDstepBox.Text = VB6.Format(A, "0.000000E+00")
		Else
			SPDstepBox.Text = VB6.Format(A, "#####0.000000")
		End If
		SPDstepBox.Text = VB6.Format(SPDstepBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub

    Private Sub SpotScaleBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpotScaleBox.Enter

        ' Same Tag snapshot as the other boxes; SpotScaleBox_KeyUp restores it on Escape.
        SpotScaleBox.Tag = SpotScaleBox.Text
        SpotScaleBox.SelectionStart = SpotScaleBox.TextLength
        SpotScaleBox.SelectAll()

    End Sub

    Private Sub SPDstepBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SPDstepBox.Enter

        ' SPDstepBox_KeyUp restores this snapshot on Escape.
        SPDstepBox.Tag = SPDstepBox.Text
        SPDstepBox.SelectionStart = SPDstepBox.TextLength
        SPDstepBox.SelectAll()

    End Sub

    Private Sub MTFfrqMaxBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MTFfrqMaxBox.Enter

        ' MTFfrqMaxBox_KeyUp restores this snapshot on Escape.
        MTFfrqMaxBox.Tag = MTFfrqMaxBox.Text
        MTFfrqMaxBox.SelectionStart = MTFfrqMaxBox.TextLength
        MTFfrqMaxBox.SelectAll()

    End Sub

    Private Sub MTFfrqMaxBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MTFfrqMaxBox.Click
        MTFfrqMaxBox.SelectionStart = MTFfrqMaxBox.TextLength
        MTFfrqMaxBox.SelectAll()

    End Sub

    Private Sub MTFfrqMaxBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MTFfrqMaxBox.KeyDown
        ' Up goes to COM, Right to the interval box and Down to ExeButton. Left is swallowed,
        ' since this is the left end of its row.
        Dim KeyAscii As Short = e.KeyCode
        If KeyAscii = Keys.Up Then
            COMscaleBox.Focus()
        ElseIf KeyAscii = Keys.Left Then
            e.Handled = True
        ElseIf KeyAscii = Keys.Right Then
            MTFfrqIntervalBox.Focus()
        ElseIf KeyAscii = Keys.Down Then
            ExeButton.Focus()
        Else
            e.Handled = True
        End If
    End Sub

	Private Sub MTFfrqMaxBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MTFfrqMaxBox.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		Dim KeyString As String
		Dim A As Double
		KeyString = VB.Chr(KeyAscii)
		If KeyString = vbCr Then
			TempText = ""
			' A value above the wavelength cutoff is accepted here; only ExeButton_Click refuses
			' it, and only in Graph/Report mode.
			A = Val(MTFfrqMaxBox.Text)
			If A = 0 Then
				MTFfrqMaxBox.Text = VB6.Format(A, "0.000000")
			ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
				MTFfrqMaxBox.Text = VB6.Format(A, "0.000000E+00")
			Else
				MTFfrqMaxBox.Text = VB6.Format(A, "#####0.000000")
			End If
			MTFfrqMaxBox.Text = VB6.Format(MTFfrqMaxBox.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else 
            InpFloat(MTFfrqMaxBox, 16, KeyString, 0)
			KeyAscii = 0
		End If
		e.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then
			e.Handled = True
			MTFfrqMaxBox.SelectionStart = MTFfrqMaxBox.TextLength
			MTFfrqMaxBox.SelectAll()
		End If
	End Sub

	Private Sub MTFfrqMaxBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MTFfrqMaxBox.KeyUp
		Dim KeyCode As Short = e.KeyCode
		If KeyCode = 27 Then
			MTFfrqMaxBox.Text = MTFfrqMaxBox.Tag
			MTFfrqMaxBox.SelectionStart = MTFfrqMaxBox.TextLength
			MTFfrqMaxBox.SelectAll()
		End If
	End Sub

	Private Sub MTFfrqMaxBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MTFfrqMaxBox.Leave
		TempText = ""
		Dim A As Double
		A = Val(MTFfrqMaxBox.Text)
		If A = 0 Then
			MTFfrqMaxBox.Text = VB6.Format(A, "0.000000")
		ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
			MTFfrqMaxBox.Text = VB6.Format(A, "0.000000E+00")
		Else
			MTFfrqMaxBox.Text = VB6.Format(A, "#####0.000000")
		End If
		MTFfrqMaxBox.Text = VB6.Format(MTFfrqMaxBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub


    ''' <summary>
    ''' Maps Gtype 1, 2 and 3 to a GraphReportFlag of the same value, and any other Gtype to 0. For
    ''' each object point it then rescales the height rate by angle when RayAiming is 1 and Th(0) is
    ''' at least 1e8 in magnitude. Finally it opens GraphReport in mode 12 as a form owned by this
    ''' dialog. Erflag comes back as 1 only for a field angle of 90 degrees or more.
    ''' </summary>
    Private Sub SchemeGraphReportExe(ByRef Gtype As Short, ByRef Erflag As Short)
        Dim i As Short
        Dim Fangy As Double
        Dim NewVal As Double
        Erflag = 0

        GraphReportFlag = 0
        If Gtype = 1 Then
            GraphReportFlag = 1 'メニュ
        ElseIf Gtype = 2 Then
            GraphReportFlag = 2 '直接表示１
        ElseIf Gtype = 3 Then
            GraphReportFlag = 3 '直接表示２
        End If
        DefocusZ = 0.0#

        For i = 1 To PLObjNbr
            ' 1.0# * 10 ^ 8 evaluates to 1e8. Fangy is FANG scaled by PLObjY(i), and it is checked
            ' before any tangent is taken.
            If RayAiming = 1 And Math.Abs(Th(0)) >= 1.0# * 10 ^ 8 Then
                Fangy = FANG * PLObjY(i)
                If Math.Abs(Fangy) >= 90.0# Then
                    If Language = "ENG" Then
                        MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, AppName)
                    Else
                        MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, AppName)
                    End If
                    ' Leaving here keeps the new GraphReportFlag, DefocusZ and any rates already
                    ' written for earlier points. RayInterFace has not yet been set to 12.
                    Erflag = 1
                    Exit Sub
                End If
                ' The rate is the ratio of tangents, with degrees converted by pi/180. Example:
                ' FANG 20 and PLObjY 0.5 give Fangy 10, and tan 10 / tan 20 = 0.1763/0.3640 =
                ' 0.4845, a little below the linear 0.5.
                NewVal = System.Math.Tan(Fangy * 3.14159265358979 / 180.0#) / System.Math.Tan(FANG * 3.14159265358979 / 180.0#)
                TempObjHtRates(i) = NewVal
            End If
        Next i
        ' Both RayInterFace and EvalInterFace are set to 12 before GraphReport is reopened, so the
        ' window opens in this mode.
        RayInterFace = 12 '歪曲収差暫定標準表示の場合
        EvalInterFace = 12
        PlotSingleRayFlag = 0 '特殊描画(New Unit)
        DefocusZ = 0.0# 'Defocus

        ' The wait cursor covers only the closing and reopening of GraphReport.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        GraphReport.Close()
        GraphReport.Show()
        ' As an owned form, GraphReport stays above this dialog and is closed and minimised
        ' together with it.
        Me.AddOwnedForm(GraphReport)
        GraphReport.Focus()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default


    End Sub

    Private Sub MTFfrqIntervalBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MTFfrqIntervalBox.Enter

        ' MTFfrqIntervalBox_KeyUp restores this snapshot on Escape.
        MTFfrqIntervalBox.Tag = MTFfrqIntervalBox.Text
        MTFfrqIntervalBox.SelectionStart = MTFfrqIntervalBox.TextLength
        MTFfrqIntervalBox.SelectAll()

    End Sub

    Private Sub MTFfrqIntervalBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MTFfrqIntervalBox.Click
        MTFfrqIntervalBox.SelectionStart = MTFfrqIntervalBox.TextLength
        MTFfrqIntervalBox.SelectAll()

    End Sub

    Private Sub MTFfrqIntervalBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MTFfrqIntervalBox.KeyDown
        ' Up goes to Spot, Left to the maximum box and Down to ExeButton. Right is swallowed,
        ' since this is the end of the row.
        Dim KeyAscii As Short = e.KeyCode
        If KeyAscii = Keys.Up Then
            SpotScaleBox.Focus()
        ElseIf KeyAscii = Keys.Left Then
            MTFfrqMaxBox.Focus()
        ElseIf KeyAscii = Keys.Right Then
            e.Handled = True
        ElseIf KeyAscii = Keys.Down Then
            ExeButton.Focus()
        Else
            e.Handled = True
        End If
    End Sub

	Private Sub MTFfrqIntervalBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MTFfrqIntervalBox.KeyPress
		' A step count over 20 (maximum divided by interval) is caught only in ExeButton_Click,
		' not while typing.
		Dim KeyAscii As Short = Asc(e.KeyChar)
		Dim KeyString As String
		Dim A As Double
		KeyString = VB.Chr(KeyAscii)
		If KeyString = vbCr Then
			TempText = ""
			A = Val(MTFfrqIntervalBox.Text)
			If A = 0 Then
				MTFfrqIntervalBox.Text = VB6.Format(A, "0.000000")
			ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
				MTFfrqIntervalBox.Text = VB6.Format(A, "0.000000E+00")
			Else
				MTFfrqIntervalBox.Text = VB6.Format(A, "#####0.000000")
			End If
			MTFfrqIntervalBox.Text = VB6.Format(MTFfrqIntervalBox.Text, "@@@@@@@@@@@@@@@@")
			KeyAscii = 0
		Else 
            InpFloat(MTFfrqIntervalBox, 16, KeyString, 0)
			KeyAscii = 0
		End If
		e.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then
			e.Handled = True
			MTFfrqIntervalBox.SelectionStart = MTFfrqIntervalBox.TextLength
			MTFfrqIntervalBox.SelectAll()
		End If
	End Sub

	Private Sub MTFfrqIntervalBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MTFfrqIntervalBox.KeyUp
		Dim KeyCode As Short = e.KeyCode
		If KeyCode = 27 Then
			MTFfrqIntervalBox.Text = MTFfrqIntervalBox.Tag
			MTFfrqIntervalBox.SelectionStart = MTFfrqIntervalBox.TextLength
			MTFfrqIntervalBox.SelectAll()
		End If
	End Sub

	Private Sub MTFfrqIntervalBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MTFfrqIntervalBox.Leave
		TempText = ""
		Dim A As Double
		A = Val(MTFfrqIntervalBox.Text)
		If A = 0 Then
			MTFfrqIntervalBox.Text = VB6.Format(A, "0.000000")
		ElseIf System.Math.Abs(A) >= 100000 Or System.Math.Abs(A) < 0.00001 Then 
			MTFfrqIntervalBox.Text = VB6.Format(A, "0.000000E+00")
		Else
			MTFfrqIntervalBox.Text = VB6.Format(A, "#####0.000000")
		End If
		MTFfrqIntervalBox.Text = VB6.Format(MTFfrqIntervalBox.Text, "@@@@@@@@@@@@@@@@")
	End Sub

    Private Sub MenuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuClose.Click
        ' Same sequence as CloseButton_Click: Close runs FormClosed, and then the same flag chain
        ' runs a second time.
        Me.Close()

        If GraphReportFlag <> 0 Then
            GraphReport.Enabled = True
        ElseIf AbeDrawG1Flag = 1 Then
            AbeDrawG1.Enabled = True
            AbeDrawG1.Focus()
        ElseIf AbeDrawG2Flag = 1 Then
            AbeDrawG2.Enabled = True
            AbeDrawG2.Focus()
        ElseIf GraphInterface <> 0 Then
            GraphReport.Enabled = True
            GraphReport.Focus()
        Else
            MIVIRO.Enabled = True
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            MIVIRO.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Writes zero text into every box without touching the shared fields. The zeros take effect
    ''' only if ExeButton is pressed next, and a zero tells the program to pick a provisional scale
    ''' for each graph, as the caption says. With a Graph/Report flag other than 1, ExeButton_Click
    ''' refuses the zero MTF values.
    ''' </summary>
    Private Sub MenuInitialize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuInitialize.Click
        'グラフスケールの表示
        SAscaleBox.Text = VB6.Format("0.000000", "@@@@@@@@@@@@@@@@")
        ASTscaleBox.Text = VB6.Format("0.000000", "@@@@@@@@@@@@@@@@")
        DISscaleBox.Text = VB6.Format("0.000000", "@@@@@@@@@@@@@@@@")
        COLscaleBox.Text = VB6.Format("0.000000", "@@@@@@@@@@@@@@@@")
        COMscaleBox.Text = VB6.Format("0.000000", "@@@@@@@@@@@@@@@@")
        SpotScaleBox.Text = VB6.Format("0.000000", "@@@@@@@@@@@@@@@@")
        SPDstepBox.Text = VB6.Format("0.000000", "@@@@@@@@@@@@@@@@")
        MTFfrqMaxBox.Text = VB6.Format("0.000000", "@@@@@@@@@@@@@@@@")
        MTFfrqIntervalBox.Text = VB6.Format("0.000000", "@@@@@@@@@@@@@@@@")
        ' Focus moves to the Setup button so the user can confirm the reset right away.
        ExeButton.Focus()

    End Sub

    Private Sub MenuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelp.Click
        ' The two calls pass F1 with a third argument of 0 and then 2. Under the Win32 keybd_event
        ' convention, that is a press followed by a release, which reaches the HelpProvider set up
        ' in Load and opens topic 12012.
        KeybdEvent(CInt(System.Windows.Forms.Keys.F1), 0, 0, 0)
        KeybdEvent(CInt(System.Windows.Forms.Keys.F1), 0, 2, 0)
    End Sub

End Class
