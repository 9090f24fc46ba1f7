' Runs a spline-interpolation dialog. The user picks a measured-data file and a base-function file
' through RegFile2, limits the point range in StepS/StepE, and then plots the result in AspG or
' opens SolCal to evaluate chosen points. All state lives in shared DEFINI fields. AspPlotFlag is
' -1 while no data is set, and NPARM counts unknown coefficients. AspD3data and AspD3func (1 for
' curve, 2 for surface) must agree before a run. The run handlers first check the drive serial,
' and some also check the license date window; either failure ends the whole program.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports System.IO

Friend Class AspFit2
	Inherits System.Windows.Forms.Form
	Private Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
	Private Declare Function GetExitCodeProcess Lib "kernel32" (ByVal hProcess As Integer, ByRef lpExitCode As Integer) As Integer
	Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
	''' <summary>
	''' These match the Win32 values for the query-information access right (&amp;H400) and for the
	''' exit code reported by a process that is still running.
	''' </summary>
	Const PROCESS_QUERY_INFORMATION As Integer = 1024
	Const STILL_ACTIVE As Integer = 259
	''' <summary>
	''' Runs the shared checks in a fixed order: drive serial, then license dates, then data and
	''' coefficient state. Serial and date failures call End, which stops the application at once
	''' without raising further form events. The last two checks only show a message and leave this
	''' Sub.
	''' </summary>
	Private Sub PreCheckBeforeSplineExe()
		Dim serial As Object
		' DLLflag chooses the serial check. A value of 0 uses the one in DEFINI; any other value
		' uses CheckDrive.Common, which is given the stored user, term, host and date fields.
		If DLLflag = 0 Then
            serial = DEFINI.Check2DriveSerial()
		Else
			Dim checkCommon As New CheckDrive.Common
            serial = checkCommon.Check2DriveSerial(RelStageFlag, Language, DEFINI.UserInfo1, DEFINI.UserInfo2, DEFINI.UserInfo3, DEFINI.TermDates1, DEFINI.TermDates2, DEFINI.UserRandom, DEFINI.HostEther, DEFINI.IssueDateV, DEFINI.TermLimitV, DEFINI.BaseDateV)
		End If
		' serial is a late-bound Object, so under Option Strict Off the comparison is resolved at
		' run time, and any result below 2 ends the program.
		If serial < 2 Then
			End
		End If
		' DateValue(CStr(Now)) drops the time of day, and FromOADate turns the stored OLE
		' Automation numbers into dates. For example, a limit that falls on the day before today
		' gives Compare < 0 and ends the program, while a limit at midnight today compares equal
		' and passes.
		If Date.Compare(Date.FromOADate(DEFINI.TermLimitV), DateValue(CStr(Now))) < 0 Then
			MsgBox("ライセンスの有効期限が切れています。" & vbCrLf & "プログラムを終了します。", , DEFINI.AppName)
			End
		ElseIf Date.Compare(DateValue(CStr(Now)), Date.FromOADate(DEFINI.IssueDateV)) < 0 Then 
			MsgBox("ライセンスの有効期間外です。" & vbCrLf & "プログラムを終了します。", , DEFINI.AppName)
            End
		End If
		'UPGRADE_WARNING: オブジェクト AspPlotFlag の既定プロパティを解決できませんでした。
		If DEFINI.AspPlotFlag = - 1 Then
			MsgBox("測定データが指定されていません")
			Exit Sub
		End If
		'UPGRADE_WARNING: オブジェクト NPARM の既定プロパティを解決できませんでした。
		If DEFINI.NPARM > 0 Then
			MsgBox("基板関数に未知の係数が含まれています")
			Exit Sub
        End If
    End Sub
	Private Sub DatClearButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DatClearButton.Click
        ' Resets every data-file field. AspPlotFlag -1 is the marker the run handlers test for
        ' missing measured data. AspD3data 0 matches neither 1 nor 2, so FunClearButton's restore
        ' loops are skipped afterwards.
        DEFINI.AspDataFile = ""
        DEFINI.Asp_Title = ""
        DEFINI.AspD3data = 0
        DEFINI.NOBS = 0
        Me.Controls.Item("FileFullPath").Text = ""
        Me.Controls.Item("DataName").Text = ""
        Me.Controls.Item("StepS").Text = ""
        Me.Controls.Item("StepE").Text = ""
		DEFINI.AspPlotFlag = -1
		DEFINI.AspPNswitch = 0
		' The graph form is closed along with the cleared data.
		AspG.Close()
	End Sub
	Private Sub AspFit2_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' MIVIRO stays disabled while this dialog is active, and FormClosed re-enables it. Keep the
		' two paired, or MIVIRO stays locked after closing.
		MIVIRO.Enabled = False
        ' The tooltips are set again on every activation, not only once at load.
        Dim mes As String
        mes = "データ点列を含むファイルを呼び出すことができます。"
        ToolTip1.SetToolTip(RegFileButton, mes)
        mes = "データファイルの設定を取り消します。"
        ToolTip1.SetToolTip(DatClearButton, mes)
        mes = "基板関数の定義ファイルを呼び出すことができます。"
        ToolTip1.SetToolTip(FuncOpenButton, mes)
        mes = "基板関数の設定を取り消します。"
        ToolTip1.SetToolTip(FunClearButton, mes)
        mes = "スプライン補間を実行し、結果をグラフ出力します。"
        ToolTip1.SetToolTip(SplineExe, mes)
        mes = "ユーザ指定の任意の座標に対する補間値を求めることができます。"
        ToolTip1.SetToolTip(SplinePointButton, mes)
    End Sub
	Private Sub AspFit2_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Visible is restored together with Enabled, so MIVIRO reappears even if it was hidden.
		MIVIRO.Enabled = True
		MIVIRO.Visible = True
	End Sub
	''' <summary>
	''' Clears every base-function field and control. It then takes the function term back out of
	''' the loaded data and resets the plot mode.
	''' </summary>
	Private Sub FunClearButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FunClearButton.Click
        Dim N As Short
        Dim i1, i2 As Short
        'UPGRADE_WARNING: オブジェクト NPARM の既定プロパティを解決できませんでした。
        DEFINI.NPARM = 0
        'UPGRADE_WARNING: オブジェクト AspFuncTitle の既定プロパティを解決できませんでした。
        DEFINI.AspFuncTitle = ""
        'UPGRADE_WARNING: オブジェクト AspD3func の既定プロパティを解決できませんでした。
        DEFINI.AspD3func = 0
        DEFINI.AspFuncVar = ""
        DEFINI.AspFuncVar2 = ""
        DEFINI.AspStdIn = ""
        Me.Controls.Item("FuncFullPath").Text = ""
        Me.Controls.Item("FxBox").Text = ""
        Me.Controls.Item("FxName").Text = ""
        Me.Controls.Item("FxVar").Text = ""
        Me.Controls.Item("FxVar2").Text = ""
        'UPGRADE_WARNING: オブジェクト AspD3data の既定プロパティを解決できませんでした。
        If DEFINI.AspD3data = 1 Then
            'UPGRADE_WARNING: オブジェクト AspStepSV, AspStepEV の既定プロパティを解決できませんでした。
            i1 = DEFINI.AspStepSV : i2 = DEFINI.AspStepEV
            ' For curve data only points AspStepSV..AspStepEV are touched. Each Ydata loses its
            ' YFdata term and YFdata becomes 0; for example, 5 and 2 become 3 and 0. A second
            ' click therefore subtracts zero and leaves Ydata unchanged.
            For N = i1 To i2
                DEFINI.Ydata(N) = DEFINI.Ydata(N) - DEFINI.YFdata(N)
                DEFINI.YFdata(N) = 0
            Next
            'UPGRADE_WARNING: オブジェクト AspD3data の既定プロパティを解決できませんでした。
        ElseIf DEFINI.AspD3data = 2 Then
            'UPGRADE_WARNING: オブジェクト NOBS の既定プロパティを解決できませんでした。
            For N = 1 To DEFINI.NOBS
                DEFINI.Ydata(N) = DEFINI.Ydata(N) - DEFINI.YFdata(N)
                DEFINI.YFdata(N) = 0
            Next
        End If
        'UPGRADE_WARNING: オブジェクト AspPlotFlag の既定プロパティを解決できませんでした。
        If DEFINI.AspPlotFlag >= 0 Then
            'UPGRADE_WARNING: オブジェクト AspPlotFlag の既定プロパティを解決できませんでした。
            DEFINI.AspPlotFlag = 0
            'UPGRADE_WARNING: オブジェクト AspPNswitch の既定プロパティを解決できませんでした。
            DEFINI.AspPNswitch = 0
            AspG.Hide()
            AspG.Show()
        End If
        'UPGRADE_WARNING: オブジェクト AspD3data の既定プロパティを解決できませんでした。
        If DEFINI.AspD3data = 1 Then
            ' The label shows one variable for curve data and two for surface data; with no data
            ' (AspD3data 0) it is left as it was.
            Me.Controls.Item("FuncLabel").Text = "F(x)="
            'UPGRADE_WARNING: オブジェクト AspD3data の既定プロパティを解決できませんでした。
        ElseIf DEFINI.AspD3data = 2 Then
            Me.Controls.Item("FuncLabel").Text = "F(x1,x2)="
        End If
    End Sub
    Private Sub FuncOpenButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FuncOpenButton.Click
        'UPGRADE_WARNING: オブジェクト AspFileFlag の既定プロパティを解決できませんでした。
        DEFINI.AspFileFlag = 10
        RegFile2.Show()
        RegFile2.TopMost = True
    End Sub
	Private Sub RegFileButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RegFileButton.Click
		'DATAX3ファイル選択
        'UPGRADE_WARNING: オブジェクト AspFileFlag の既定プロパティを解決できませんでした。
        DEFINI.AspFileFlag = 0
        ' The data path also resets DataFuncRenewed to 0.
        DEFINI.DataFuncRenewed = 0
        RegFile2.Show()
        RegFile2.TopMost = True
	End Sub
	''' <summary>
	''' Runs PreCheckBeforeSplineExe, rejects a curve/surface mismatch between data and function,
	''' then fills and shows SolCal according to AspSplineMode.
	''' </summary>
	Private Sub SolCalButton_Click()
		PreCheckBeforeSplineExe()
		'UPGRADE_WARNING: オブジェクト AspD3data の既定プロパティを解決できませんでした。
		If DEFINI.AspD3data = 1 Then
			'UPGRADE_WARNING: オブジェクト AspD3func の既定プロパティを解決できませんでした。
			If DEFINI.AspD3func = 2 Then
				MsgBox("データが曲線用ですが基板関数が曲線（一次元）用ではありません。", , DEFINI.AppName)
				Exit Sub
			End If
            'UPGRADE_WARNING: オブジェクト AspD3data の既定プロパティを解決できませんでした。
        ElseIf DEFINI.AspD3data = 2 Then
            'UPGRADE_WARNING: オブジェクト AspD3func の既定プロパティを解決できませんでした。
            If DEFINI.AspD3func = 1 Then
                MsgBox("データが曲面用ですが基板関数が曲面（二次元）用ではありません。", , DEFINI.AppName)
                Exit Sub
            End If
        End If
        'UPGRADE_WARNING: オブジェクト AspSplineMode の既定プロパティを解決できませんでした。
        If DEFINI.AspSplineMode = 0 Then
            SolCal.Text = "解係数で任意点の関数値を計算"
            Dim mes As String
            mes = "データ変数の座標値を指定して［計算実行］ボタンを"
            mes = mes & "クリックすると解係数を用いて関数値を計算します。"
            SolCal.Controls.Item("Label1").Text = mes
            'UPGRADE_WARNING: オブジェクト AspSplineMode の既定プロパティを解決できませんでした。
        ElseIf DEFINI.AspSplineMode = 1 Then
            SolCal.Text = "任意点に対するスプライン補間値を計算"
            Dim mes As String
            mes = "データ変数の座標値を指定して［計算実行］ボタンを"
            mes = mes & "クリックするとスプライン補間値を計算します。"
            SolCal.Controls.Item("Label1").Text = mes
            SolCal.Controls.Item("Label3").Text = "F(x,z)"
        End If
        SolCal.Controls.Item("SolCalx").Text = ""
        SolCal.Controls.Item("SolCalFx").Text = ""
        SolCal.Controls.Item("SolCalb").Text = ""
        'UPGRADE_WARNING: オブジェクト AspD3func の既定プロパティを解決できませんでした。
        If DEFINI.AspD3func = 2 Then
            SolCal.Controls.Item("Label3").Text = "F(x)"
            SolCal.Controls.Item("Label4").Visible = True
            SolCal.Controls.Item("SolCalb").Visible = True
        Else
            SolCal.Controls.Item("Label3").Text = "F(x,z)"
            SolCal.Controls.Item("Label4").Visible = False
            SolCal.Controls.Item("SolCalb").Visible = False
        End If
        SolCal.Show()
    End Sub
	''' <summary>
	''' Checks the serial, rejects missing data and unknown coefficients, then picks the plot mode
	''' from the data dimension: 3 for curve, 4 for surface.
	''' </summary>
	Private Sub SplineExe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SplineExe.Click
		Dim serial As Object
		If DLLflag = 0 Then
            serial = DEFINI.Check2DriveSerial()
		Else
			Dim checkCommon As New CheckDrive.Common
            serial = checkCommon.Check2DriveSerial(RelStageFlag, Language, DEFINI.UserInfo1, DEFINI.UserInfo2, DEFINI.UserInfo3, DEFINI.TermDates1, DEFINI.TermDates2, DEFINI.UserRandom, DEFINI.HostEther, DEFINI.IssueDateV, DEFINI.TermLimitV, DEFINI.BaseDateV)
		End If
		If serial < 2 Then
			End
		Else
        End If
        Dim mes As String
        'UPGRADE_WARNING: オブジェクト AspPlotFlag の既定プロパティを解決できませんでした。
        If DEFINI.AspPlotFlag = -1 Then
            MsgBox("測定データが指定されていません", , DEFINI.AppName)
            Exit Sub
        End If
        'UPGRADE_WARNING: オブジェクト NPARM の既定プロパティを解決できませんでした。
        If DEFINI.NPARM > 0 Then
            MsgBox("基板関数に未知の係数が含まれています", , DEFINI.AppName)
            Exit Sub
        End If
        'UPGRADE_WARNING: オブジェクト AspPlotFlag の既定プロパティを解決できませんでした。
        DEFINI.AspPlotFlag = 0
        'UPGRADE_WARNING: オブジェクト AspD3data の既定プロパティを解決できませんでした。
        If DEFINI.AspD3data = 1 Then
            'UPGRADE_WARNING: オブジェクト AspD3func の既定プロパティを解決できませんでした。
            If DEFINI.AspD3func = 2 Then
                mes = "データが曲線用ですが基板関数が曲線（一次元）用ではありません。"
                MsgBox(mes, , DEFINI.AppName)
                Exit Sub
            End If
            'UPGRADE_WARNING: オブジェクト AspPlotFlag の既定プロパティを解決できませんでした。
            DEFINI.AspPlotFlag = 3
            'UPGRADE_WARNING: オブジェクト AspD3data の既定プロパティを解決できませんでした。
        ElseIf DEFINI.AspD3data = 2 Then
            'UPGRADE_WARNING: オブジェクト AspD3func の既定プロパティを解決できませんでした。
            If DEFINI.AspD3func = 1 Then
                mes = "データが曲面用ですが基板関数が曲面（二次元）用ではありません。"
                MsgBox(mes, , DEFINI.AppName)
                Exit Sub
            End If
            'UPGRADE_WARNING: オブジェクト AspPlotFlag の既定プロパティを解決できませんでした。
            DEFINI.AspPlotFlag = 4
        End If
        'UPGRADE_WARNING: オブジェクト AspPlotFlag, AspPNswitch の既定プロパティを解決できませんでした。
        DEFINI.AspPNswitch = 0
        ' AspG is closed, D3ColorFlag is cleared and AspG is shown again, so the graph opens anew
        ' under the AspPlotFlag just set.
        AspG.Close()
        DEFINI.D3ColorFlag = 0
        AspG.Show()
    End Sub
	''' <summary>
	''' Runs the serial and date checks and the data checks, then prepares SolCal for spline values
	''' at points the user enters. The input labels are named after the function's variables.
	''' </summary>
	Private Sub SplinePointButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SplinePointButton.Click
		Dim serial As Object
		If DLLflag = 0 Then
            serial = DEFINI.Check2DriveSerial()
		Else
			Dim checkCommon As New CheckDrive.Common
            serial = checkCommon.Check2DriveSerial(RelStageFlag, Language, DEFINI.UserInfo1, DEFINI.UserInfo2, DEFINI.UserInfo3, DEFINI.TermDates1, DEFINI.TermDates2, DEFINI.UserRandom, DEFINI.HostEther, DEFINI.IssueDateV, DEFINI.TermLimitV, DEFINI.BaseDateV)
		End If
		If serial < 2 Then
			End
		End If
		If Date.Compare(Date.FromOADate(DEFINI.TermLimitV), DateValue(CStr(Now))) < 0 Then
			MsgBox("ライセンスの有効期限が切れています。" & vbCrLf & "プログラムを終了します。", , DEFINI.AppName)
			End
		ElseIf Date.Compare(DateValue(CStr(Now)), Date.FromOADate(DEFINI.IssueDateV)) < 0 Then 
			MsgBox("ライセンスの有効期間外です。" & vbCrLf & "プログラムを終了します。", , DEFINI.AppName)
			End
		End If
        Dim mes As String
        Dim px, zx As String
        'UPGRADE_WARNING: オブジェクト AspPlotFlag の既定プロパティを解決できませんでした。
        If DEFINI.AspPlotFlag = -1 Then
            MsgBox("測定データが指定されていません", , DEFINI.AppName)
            Exit Sub
        End If
        'UPGRADE_WARNING: オブジェクト NPARM の既定プロパティを解決できませんでした。
        If DEFINI.NPARM > 0 Then
            MsgBox("基板関数に未知の係数が含まれています", , DEFINI.AppName)
            Exit Sub
        End If
        SolCal.Text = "任意点に対するスプライン補間値を計算"
        mes = "データ変数の座標値を指定して［計算実行］ボタンを"
        mes = mes & "クリックするとスプライン補間値を計算します。"
        SolCal.Controls.Item("Label1").Text = mes
        SolCal.Controls.Item("Label1").ForeColor = System.Drawing.Color.Blue
        SolCal.Controls.Item("SolCalx").Text = ""
        SolCal.Controls.Item("SolCalFx").Text = ""
        SolCal.Controls.Item("SolCalb").Text = ""

        'UPGRADE_WARNING: オブジェクト AspD3data の既定プロパティを解決できませんでした。
        If DEFINI.AspD3data = 2 Then '２変数の場合
            px = "x1"
            'UPGRADE_WARNING: オブジェクト AspFuncVar の既定プロパティを解決できませんでした。
            If DEFINI.AspFuncVar <> "" Then px = Me.Controls.Item("FxVar").Text
            zx = "x2"
            'UPGRADE_WARNING: オブジェクト AspFuncVar2 の既定プロパティを解決できませんでした。
            If DEFINI.AspFuncVar2 <> "" Then zx = Me.Controls.Item("FxVar2").Text
            SolCal.Controls.Item("Label2").Text = px & "の値"
            SolCal.Controls.Item("Label4").Text = zx & "の値"
            SolCal.Controls.Item("Label3").Text = "補間計算値"
            SolCal.Controls.Item("Label4").Visible = True
            SolCal.Controls.Item("SolCalb").Visible = True
        Else
            px = "x"
            'UPGRADE_WARNING: オブジェクト AspFuncVar の既定プロパティを解決できませんでした。
            If DEFINI.AspFuncVar <> "" Then px = Me.Controls.Item("FxVar").Text
            SolCal.Controls.Item("Label2").Text = px & "の値"
            SolCal.Controls.Item("Label3").Text = "補間計算値"
            SolCal.Controls.Item("Label4").Visible = False
            SolCal.Controls.Item("SolCalb").Visible = False
        End If
        SolCal.Show()
    End Sub
	Private Sub StepE_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles StepE.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Key code 40 is the Down arrow. It moves focus to FuncOpenButton, just as Enter does in
		' StepE_KeyPress.
		If KeyCode = 40 Then
			FuncOpenButton.Focus()
		End If
	End Sub
	''' <summary>
	''' Takes over all editing of StepE. Every key except Enter is consumed and marked Handled, so
	''' the TextBox never inserts a character itself. Text grows only at its end, up to five digits.
	''' </summary>
	Private Sub StepE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles StepE.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim key As String
		key = Chr(KeyAscii)
		Dim bkkey, retkey As String
		bkkey = Chr(8)
		retkey = Chr(13)
		If key = retkey Then
			FuncOpenButton.Focus()
		Else
			'UPGRADE_WARNING: オブジェクト TempText の既定プロパティを解決できませんでした。
			If Mid(StepE.Text, 5, 1) <> "" And DEFINI.TempText = "" Then
				DEFINI.TempText = StepE.Text
				StepE.Text = ""
			End If
			'UPGRADE_WARNING: オブジェクト TempText の既定プロパティを解決できませんでした。
			If key = Chr(27) And DEFINI.TempText <> "" Then
				StepE.Text = DEFINI.TempText
				DEFINI.TempText = ""
				KeyAscii = 0
			ElseIf key = bkkey Then 
				' Backspace removes the last character wherever the caret is, because the edit is
				' made on Text and the key itself is swallowed.
				Dim Org As Short
				Org = Len(StepE.Text)
				If Org > 0 Then
					StepE.Text = Microsoft.VisualBasic.Left(StepE.Text, Org - 1)
					KeyAscii = 0
				Else
					KeyAscii = 0
				End If
			ElseIf Len(StepE.Text) > 4 Then 
				Call Beep()
				KeyAscii = 0
			ElseIf key >= "0" And key <= "9" Then 
				KeyAscii = 0
				StepE.Text = StepE.Text & key
			Else
				Call Beep()
				KeyAscii = 0
			End If
		End If
		' A consumed key becomes Chr(0) with Handled True. Only Enter reaches this point
		' unchanged, and it leaves Handled False.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Clearing TempText here stops text saved in this box from being restored by Escape in StepS,
	''' which shares the same field.
	''' </summary>
	Private Sub StepE_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StepE.Leave
		'UPGRADE_WARNING: オブジェクト TempText の既定プロパティを解決できませんでした。
		DEFINI.TempText = ""
		'VB6.FormatString の適用を検討してください
		StepE.Text = VB6.Format(StepE.Text, "@@@@@")
		'UPGRADE_WARNING: オブジェクト AspStepEV の既定プロパティを解決できませんでした。Format の変換動作がレガシ動作と異なるため、固定長の文字列に Format を使うと VB6 とは異なる結果が生じる場合があります。
        DEFINI.AspStepEV = Val(StepE.Text)

        ' The end index is kept at least two above the start and then capped at AspExtUV. The cap
        ' is applied last, so it wins when AspExtUV < AspStepSV + 2. For example, with start 10
        ' and upper bound 100, a typed 5 becomes 12 and a typed 500 becomes 100.
        If DEFINI.AspStepEV < DEFINI.AspStepSV + 2 Then

            DEFINI.AspStepEV = DEFINI.AspStepSV + 2
        End If
        If DEFINI.AspStepEV > DEFINI.AspExtUV Then
            DEFINI.AspStepEV = DEFINI.AspExtUV
        End If
        Dim kval As String
        ' Formatting with "####0" and then "@@@@@" right-aligns the number in five characters, for
        ' example "   12". That full-length text is what KeyPress detects for replace-on-type; Val
        ' ignores the leading spaces.
        kval = VB6.Format(DEFINI.AspStepEV, "####0")
        'UPGRADE_WARNING: オブジェクト StepE.Text に Format の既定の文字列を適用できません。
        StepE.Text = VB6.Format(kval, "@@@@@")
    End Sub
	Private Sub StepS_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles StepS.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' The Down arrow moves to StepE, the next field in the chain StepS, StepE, FuncOpenButton.
		If KeyCode = 40 Then
			StepE.Focus()
		End If
	End Sub
	''' <summary>
	''' Follows the same editing rules as StepE_KeyPress, sharing DEFINI.TempText, except that Enter
	''' moves focus to StepE.
	''' </summary>
	Private Sub StepS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles StepS.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim key, bkkey, retkey As String
		key = Chr(KeyAscii)
		bkkey = Chr(8)
		retkey = Chr(13)
		If key = retkey Then
			StepE.Focus()
		Else
			'UPGRADE_WARNING: オブジェクト TempText の既定プロパティを解決できませんでした。
			If Mid(StepS.Text, 5, 1) <> "" And DEFINI.TempText = "" Then
				DEFINI.TempText = StepS.Text
				StepS.Text = ""
			End If
			'UPGRADE_WARNING: オブジェクト TempText の既定プロパティを解決できませんでした。
			If key = Chr(27) And DEFINI.TempText <> "" Then
				StepS.Text = DEFINI.TempText
				DEFINI.TempText = ""
				KeyAscii = 0
			ElseIf key = bkkey Then 
				Dim Org As Short
				Org = Len(StepS.Text)
				If Org > 0 Then
					StepS.Text = Microsoft.VisualBasic.Left(StepS.Text, Org - 1)
					KeyAscii = 0
				Else
					KeyAscii = 0
				End If
			ElseIf Len(StepS.Text) > 4 Then 
				Call Beep()
				KeyAscii = 0
			ElseIf key >= "0" And key <= "9" Then 
				KeyAscii = 0
				StepS.Text = StepS.Text & key
			Else
				Call Beep()
				KeyAscii = 0
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub StepS_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StepS.Leave
		'UPGRADE_WARNING: オブジェクト TempText の既定プロパティを解決できませんでした。
		DEFINI.TempText = ""
		'VB6.FormatString の適用を検討してください
		StepS.Text = VB6.Format(StepS.Text, "@@@@@")
		'UPGRADE_WARNING: オブジェクト AspStepSV の既定プロパティを解決できませんでした。Format の変換動作がレガシ動作と異なるため、固定長の文字列に Format を使うと VB6 とは異なる結果が生じる場合があります。
        DEFINI.AspStepSV = Val(StepS.Text)
        ' An out-of-range start is not moved to the nearest bound but reset to AspExtLV. For
        ' example, with bounds 1 and 200, a typed 300 gives 1. An in-range value keeps the text
        ' padded by the first Format. The stored end index is not adjusted here.
        If DEFINI.AspStepSV < DEFINI.AspExtLV Or DEFINI.AspStepSV > DEFINI.AspExtUV Then
            DEFINI.AspStepSV = DEFINI.AspExtLV
            Dim kval As String
            kval = VB6.Format(DEFINI.AspStepSV, "####0")
            'UPGRADE_WARNING: オブジェクト StepS.Text に Format の既定の文字列を適用できません。
            StepS.Text = VB6.Format(kval, "@@@@@")
        End If
    End Sub
    Private Sub Tojiru_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Tojiru.Click
        ' The graph form is closed first. Closing this form then raises FormClosed, which unlocks
        ' MIVIRO.
        AspG.Close()
        Me.Close()
    End Sub

    Private Sub AspFit2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form always opens at a fixed position and size, whatever was set at design time.
        Me.Top = 10
        Me.Left = 10
        Me.Width = 500
        Me.Height = 720
        Dim fi As New FileInfo(Application.ExecutablePath)
        ' Help is looked up next to the executable, for example "<exe folder>\hlp\MIVIRO.chm".
        Me.HelpProvider1.HelpNamespace = fi.Directory.FullName + "\hlp\MIVIRO.chm"
    End Sub

    Private Sub RegFileButton_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles RegFileButton.GotFocus
        ' The form is made topmost each time the data-file button gains focus, and nothing here
        ' sets TopMost back to False.
        Me.TopMost = True
    End Sub
End Class
