' Fits a user-defined curve or surface function to a chosen index range of measured points by
' adjusting the coefficients the user marks as variable. Initial coefficients come from the IniKei
' boxes, the varied ones are ticked in Check, and the range comes from StepS/StepE. A fit button
' sends the work to one of four routines chosen by AspFitSel. AspRegress and AspRegDll exchange
' fixed-width text files (ASPgen.txt, Parmi.txt, Parme.txt) with an external solver or a DLL
' function. AspRegBas and AspRegBas2 fill shared arrays and call NLfit1 or NLfit2 in-process. All
' routines share module-level state such as AspTheta, AspThetaIni, NPARM, AspStepSV/AspStepEV and
' AspPlotFlag (-1 no data, 0 reset, 1 initial plot, 2 solved), and redraw the plot window AspG
' after each change.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class AspFit

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' OpenProcess, GetExitCodeProcess and CloseHandle are called only from AspRegress, which uses
    ''' them to wait until the external solver it launches has finished; handles and process IDs are
    ''' passed as 32-bit Integer.
    ''' </summary>
    Private Declare Function OpenProcess Lib "kernel32" ( _
    ByVal dwDesiredAccess As Integer, _
    ByVal bInheritHandle As Integer, _
    ByVal dwProcessId As Integer) As Integer

    Private Declare Function GetExitCodeProcess Lib "kernel32" ( _
    ByVal hProcess As Integer, _
    ByRef lpExitCode As Integer) As Integer

    Private Declare Function CloseHandle Lib "kernel32" ( _
        ByVal hObject As Integer) As Integer

    ''' <summary>
    ''' PROCESS_QUERY_INFORMATION is the access right requested from OpenProcess so the exit code
    ''' can be read; STILL_ACTIVE is the exit code GetExitCodeProcess reports while the process is
    ''' still running.
    ''' </summary>
    Const PROCESS_QUERY_INFORMATION As Integer = 1024
    Const STILL_ACTIVE As Integer = 259

    ''' <summary>
    ''' Plots the function with the initial coefficients. Data, function, type match, range and
    ''' evaluability are checked in that order, and the first failure shows a message and leaves the
    ''' plot state unchanged.
    ''' </summary>
    Private Sub AspIniPlotButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AspIniPlotButton.Click
        'データ点列と係数初期値のチェック
        Dim i, NoData As Short
        Dim ErrMsg, ErrMsg2 As String
        ' AspPlotFlag -1 means no measurement data has been loaded yet; the fit buttons test the
        ' same value before doing anything else.
        If AspPlotFlag = -1 Then
            MsgBox("測定データが指定されていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        If NPARM < 1 Then
            ErrMsg = "関数が正しく指定されていません" & vbCrLf
            ErrMsg = ErrMsg & "あるいは変数とする係数がありません。"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        ' Per the messages, AspD3data and AspD3func are 1 for curve and 2 for surface; a curve
        ' function cannot be plotted against surface data or the reverse.
        If AspD3data <> AspD3func Then
            ErrMsg = "データタイプと関数タイプが異なります。" & vbCrLf
            If AspD3data = 1 Then 'データセットが線データの場合
                ErrMsg = ErrMsg & "     データタイプ = 曲線データ" & vbCrLf
            ElseIf AspD3data = 2 Then 'データセットが面データの場合
                ErrMsg = ErrMsg & "     データタイプ = 曲面データ" & vbCrLf
            End If
            If AspD3func = 1 Then '関数が線関数の場合
                ErrMsg = ErrMsg & "     関数タイプ = 曲線関数"
            ElseIf AspD3func = 2 Then  '関数が面関数の場合
                ErrMsg = ErrMsg & "     関数タイプ = 曲面関数"
            End If
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If

        ' The typed coefficients are copied into both AspTheta and AspThetaIni before the range
        ' checks, so they stay loaded even when the range is rejected below, and they are in place
        ' before FuncCheck(1) runs.
        For i = 1 To NPARM
            AspTheta(i) = Val(IniKei(i).Text)
            AspThetaIni(i) = AspTheta(i)
        Next i
        Dim NOBSp As Short
        ' The point count is inclusive: start 5 and end 7 give 3 points, which is the smallest
        ' range accepted.
        NOBSp = AspStepEV - AspStepSV + 1
        ' The range must lie inside AspExtLV..AspExtUV and start strictly before its end. Because
        ' start < end already gives at least 2 points, the third test only rejects adjacent
        ' indices, for example start 10 and end 11, which give 2 points.
        If AspStepSV < AspExtLV Or AspStepEV > AspExtUV Then
            ErrMsg = "フィッティング対象区間の指定が適切ではありません。"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        ElseIf AspStepSV >= AspStepEV Then
            ErrMsg = "フィッティング対象区間の指定が適切ではありません。"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        ElseIf NOBSp < 3 Then
            ErrMsg = "フィッティング対象区間のデータ点は3個以上必要です。"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        ' When FuncIniCheck is True afterwards, the message says some points in the range cannot
        ' be evaluated with the initial coefficients, and nothing is plotted.
        FuncCheck((1)) '第1引数=1: 近似開始の初期関数値の適切さを確認する。
        If FuncIniCheck Then
            ErrMsg2 = "フィッティング対象範囲で初期関数値を計算できないデータがあります。"
            ErrMsg2 = ErrMsg2 & vbCrLf & "初期設定を見直してください。"
            MsgBox(ErrMsg2, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If

        ' Old solution values are blanked because they no longer belong to the plot that is about
        ' to be drawn.
        For i = 1 To NPARM
            SolKei(i).Text = ""
        Next i

        ' AspPlotFlag is set to 0 before AspG is closed and set to 1 only afterwards. The reopened
        ' plot window therefore sees 1, the plot of the initial coefficients.
        AspH.Hide()
        AspPlotFlag = 0 '関数近似再計算取消しのため
        AspPNswitch = 0
        AspG.Close()
        ' View angles 30 and -30 are applied together with DatALPotFlag 1, which per its comment
        ' makes the first plot use these x/y axis settings.
        xAlpha = 30
        yBeta = -30
        DatALPotFlag = 1 '初めてプロットにはｘ、y軸の「アルファー・ベータ」軸の設定値を使う
        AspPlotFlag = 1   '初期値を使う通常のプロット

        D3ColorFlag = 0
        AspG.Show()

    End Sub

    ''' <summary>
    ''' Copies the last solution into the initial-coefficient boxes so a new fit can start from it.
    ''' Requires a function, at least one coefficient and a solved state (AspPlotFlag of at least
    ''' 2).
    ''' </summary>
    Private Sub ChangeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChangeButton.Click
        Dim i As Short

        If FxBox.Text = "" Then
            MsgBox("関数が定義されていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        If NPARM < 1 Then
            MsgBox("変数係数がありません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        If AspPlotFlag < 2 Then
            MsgBox("解が求められていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        ' AspThetaIni must take AspTheta before AspTheta is zeroed; in the opposite order the new
        ' initial values would all be 0.
        For i = 1 To NPARM
            IniKei(i).Text = SolKei(i).Text
            AspThetaIni(i) = AspTheta(i)
            SolKei(i).Text = ""
            AspTheta(i) = 0
        Next i
        ' The earlier test leaves the flag at 2 or more, so this block runs on each successful
        ' click. It drops the solved state and redraws AspG by hiding and showing it.
        If AspPlotFlag >= 0 Then
            AspPlotFlag = 0 '関数近似再計算取消しのため
            AspPNswitch = 0
            AspG.Hide()
            AspG.Show()
        End If

    End Sub


    ''' <summary>
    ''' CheckState 1 is Checked, so ticking CheckAll marks every one of the NPARM coefficients as
    ''' variable, and clearing it marks all of them fixed.
    ''' </summary>
    Private Sub CheckAll_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckAll.CheckStateChanged
        Dim i As Short
        If CheckAll.CheckState = 1 Then
            For i = 1 To NPARM
                Check(i).CheckState = 1
            Next i
        Else
            For i = 1 To NPARM
                Check(i).CheckState = 0
            Next i
        End If

    End Sub


    ''' <summary>
    ''' Blanks and zeroes both the initial and the solution coefficients. Resetting AspPlotFlag to 0
    ''' afterwards makes SolCalButton, ClipButton, ChangeButton and SolSaveButton refuse to work
    ''' until a new fit succeeds.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ClearButton.Click
        Dim i As Short

        If FxBox.Text = "" Then
            MsgBox("関数が定義されていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        If NPARM < 1 Then
            MsgBox("変数係数はありません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        For i = 1 To NPARM
            IniKei(i).Text = ""
            AspThetaIni(i) = 0
            SolKei(i).Text = ""
            AspTheta(i) = 0
        Next i
        If AspPlotFlag >= 0 Then
            AspPlotFlag = 0 '関数近似再計算取消しのため
            AspPNswitch = 0
            AspG.Hide()
            AspG.Show()
        End If

    End Sub

    ''' <summary>
    ''' Copies the solution coefficients to the clipboard, one per line, in coefficient order.
    ''' </summary>
    Private Sub ClipButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ClipButton.Click
        Dim i As Short
        Dim SolText As String
        If FxBox.Text = "" Then
            MsgBox("関数が定義されていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        If AspPlotFlag < 2 Then
            MsgBox("解が求められていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        ' The lines are joined with CRLF and there is no line break after the last value; NPARM 3
        ' gives "a CRLF b CRLF c", which pastes into three rows of one column.
        SolText = ""
        For i = 1 To NPARM - 1
            SolText = SolText & SolKei(i).Text & vbCrLf
        Next i
        SolText = SolText & SolKei(NPARM).Text
        My.Computer.Clipboard.Clear()
        My.Computer.Clipboard.SetText(SolText)
    End Sub

    ''' <summary>
    ''' Fit button for AspFitSel 0, 2 and 9999. It runs a licence check, then a date-window check,
    ''' then the same data and range validation as the plot button, and finally dispatches to a
    ''' fitting routine.
    ''' </summary>
    Private Sub Execute_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Execute.Click
        Dim ChkFlag As Object
        Dim ErrMsg, ErrMsg2 As String

        ' DLLflag chooses between the in-program Check2DriveSerial and the CheckDrive.Common
        ' version, which is passed the user and term variables by the same names.
        If ComAnalysis.DLLflag = 0 Then
            ChkFlag = Check2DriveSerial()
        ElseIf ComAnalysis.DLLflag = 1 Then
            Dim ComChk As New CheckDrive.Common
            ChkFlag = ComChk.Check2DriveSerial(RelStageFlag, Language, UserInfo1, UserInfo2, UserInfo3, TermDates1, TermDates2, UserRandom, HostEther, IssueDateV, TermLimitV, BaseDateV)
        End If
        ' A result below 2 ends the whole application with End, not just this handler.
        If ChkFlag < 2 Then
            End
        End If

        ' Today's date (time of day dropped by DateValue) is compared with OLE-automation dates. A
        ' date after TermLimitV or before IssueDateV shows a message and ends the application.
        If System.DateTime.Compare(CDate(DateAndTime.DateValue(CStr(DateAndTime.Now))), System.DateTime.FromOADate(TermLimitV)) > 0 Then
            MsgBox("ライセンスの有効期限が切れています。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
            End
        ElseIf System.DateTime.Compare(CDate(DateAndTime.DateValue(CStr(DateAndTime.Now))), System.DateTime.FromOADate(IssueDateV)) < 0 Then
            MsgBox("ライセンスの有効期間外です。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
            End
        End If

        'データ点列とフィッティング関数のチェック
        If AspPlotFlag = -1 Then
            MsgBox("測定データが指定されていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If

        ' Unlike Execute2_Click and AspIniPlotButton_Click, this handler does not compare
        ' AspD3data with AspD3func before the range checks.
        If NPARM < 1 Then
            ErrMsg = "近似関数が正しく指定されていません"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        Dim NOBSp As Short
        NOBSp = AspStepEV - AspStepSV + 1
        ' The bounds here are AspExtLV..AspExtUV, while Execute2_Click checks against 1..NOBS.
        If AspStepSV < AspExtLV Or AspStepEV > AspExtUV Then
            ErrMsg = "フィッティング対象区間の指定が適切ではありません。"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        ElseIf AspStepSV >= AspStepEV Then
            ErrMsg = "フィッティング対象区間の指定が適切ではありません。"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        ElseIf NOBSp < 3 Then
            ErrMsg = "フィッティング対象区間のデータ点は3個以上必要です。"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        FuncCheck((1)) '第1引数=1: 近似開始の初期関数値の適切さを確認する。
        If FuncIniCheck Then
            ErrMsg2 = "フィッティング対象範囲で初期関数値を計算できないデータがあります。"
            ErrMsg2 = ErrMsg2 & vbCrLf & "初期設定を見直してください。"
            MsgBox(ErrMsg2, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If

        '以下でフィッティング実行
        AspError = 0
        ' ErrDataNbr is set by AspRegress and AspRegDll to the 1-based point within the range
        ' where the square-root test failed, so it is cleared before each run.
        ErrDataNbr = 0
        ' AspFitSel 0 and 9999 both run the external-program fit, 1 runs the in-process fit and 2
        ' the DLL fit; any other value does nothing.
        If AspFitSel = 0 Then
            AspRegress()
        ElseIf AspFitSel = 1 Then
            AspRegBas()
        ElseIf AspFitSel = 2 Then
            AspRegDll()
        ElseIf AspFitSel = 9999 Then
            AspRegress()
        End If

    End Sub


    ''' <summary>
    ''' Fits through the external program AspEg2.exe. It writes the range points to ASPgen.txt and
    ''' the coefficients and their variable flags to Parmi.txt, zero-fills Parme.txt, runs the
    ''' program until it exits, then reads the solved coefficients back from Parme.txt into AspTheta
    ''' and SolKei.
    ''' </summary>
    Private Sub AspRegress()
        ' Static locals keep their values between calls. Each iCheck slot up to NPARM is reset
        ' inside the loop before use, so earlier flags do not carry over into the written file.
        Static i As Short
        Static factor As Short
        Static iCheck(100) As Short
        Static NOBSa, Count As Object
        Static TYPE_Renamed As Object
        Static Data1, Data2 As Object
        Static P As Object
        Static NPS As Short
        Static Data As Object
        Static Parmx, Parmy, ParmAD, ParmAE, ParmAF, ParmAG As Object
        Static retValue As Object
        Static Data3 As Object

        Static tempSol As String
        Static tempVal As Object
        Static tempAbs As Double
        Static ErrMsg As String

        Static pID As Integer
        Static hProcess, exitCode As Integer
        Static retValue2 As Integer

        On Error GoTo L0
        AspError = 0
        AspDataFile = Me.Controls("FileFullPath").Text
        ' For AspType 1, NPARM is forced to 6. The six coefficients are kept in Parmx..ParmAG for
        ' the square-root test on each point.
        If AspType = 1 Then
            NPARM = 6
        End If
        NPS = NPARM
        For i = 1 To NPARM
            AspTheta(i) = Val(IniKei(i).Text)
            AspThetaIni(i) = AspTheta(i)
        Next i
        If AspType = 1 Then '曲線データ
            Parmx = AspTheta(1)
            Parmy = AspTheta(2)
            ParmAD = AspTheta(3)
            ParmAE = AspTheta(4)
            ParmAF = AspTheta(5)
            ParmAG = AspTheta(6)
        End If

        ' ASPgen.txt is opened before the range is read; the square-root failure path closes it
        ' before leaving.
        FileOpen(99, "ASPgen.txt", OpenMode.Output)

        ' The range is read again from the text boxes rather than from the values the caller
        ' checked, so it is these box values that are written out.
        AspStepSV = Val(StepS.Text) 'フィッティング始点　2010/11/12
        AspStepEV = Val(StepE.Text) 'フィッティング終点　2010/11/12
        ' NOBSt is the shared point count. Start 2 and end 6 give 5, written as the header line
        ' and followed by 5 data lines.
        NOBSt = AspStepEV - AspStepSV + 1
        NOBSa = VB6.Format(NOBSt, "####0")
        NOBSa = VB6.Format(NOBSa, "@@@@@")
        PrintLine(99, NOBSa)

        Count = 0
        Do While Count < NOBSt
            Count = Count + 1
            ' Count runs from 1, so the first line written is Xdata(AspStepSV).
            Data1 = Xdata(AspStepSV + Count - 1) 'フィッティング始点　2010/11/12
            If AspType = 1 Then
                '曲線データ
                TYPE_Renamed = 1 - Parmx * Parmx * (Parmy + 1) * Data1 * Data1
                ' The expression 1 - x²·(y+1)·d² must not be negative for any point. For example
                ' Parmx 0.1, Parmy 0 and data 20 give 1 - 0.01·1·400 = -3, which stops the run
                ' with AspError 905 and ErrDataNbr set to that point.
                If TYPE_Renamed < 0 Then
                    MsgBox("初期値が不適切です" & vbCrLf & "(負値のSQRTを計算しようとしました)", MsgBoxStyle.OkOnly, AppName)
                    AspError = 905
                    ErrDataNbr = Count
                    Me.IniKei(1).Focus()
                    FileClose(99)
                    Exit Sub
                End If
            End If
            ' Each value is formatted with five decimals and then right-aligned: 1.5 becomes
            ' "1.50000", padded to 15 characters for x and to 14 for y. Every line therefore has
            ' fixed columns, x in 1-15 and y in 16-29.
            Data1 = VB6.Format(Data1, "########0.00000")
            Data1 = VB6.Format(Data1, "@@@@@@@@@@@@@@@")

            Data2 = Ydata(AspStepSV + Count - 1) 'フィッティング始点　2010/11/12
            Data2 = VB6.Format(Data2, "########0.00000")
            Data2 = VB6.Format(Data2, "@@@@@@@@@@@@@@")
            PrintLine(99, Data1 & Data2)
        Loop
        FileClose(99)
        'パラメーターの情報 Parmi.txt
        FileOpen(66, "Parmi.txt", OpenMode.Output)
        ' Parmi.txt starts with AspType and NPARM, each right-aligned in 5 characters.
        P = VB6.Format(AspType, "####0")
        P = VB6.Format(P, "@@@@@")
        PrintLine(66, P)
        P = VB6.Format(NPARM, "####0")
        P = VB6.Format(P, "@@@@@")
        PrintLine(66, P)

        ' NPARMV counts the ticked coefficients and ParmV packs their values in order. Ticks on
        ' coefficients 1 and 3 of 4 give NPARMV 2, ParmV(1)=θ1 and ParmV(2)=θ3.
        NPARMV = 0
        Count = 0

        Do While Count < NPARM
            Count = Count + 1
            iCheck(Count) = 0
            If Check(Count).CheckState = 1 Then
                NPARMV = NPARMV + 1
                iCheck(Count) = 1
                ParmV(NPARMV) = AspTheta(Count)
            End If
            ' Each coefficient line is the 0/1 variable flag in 5 characters followed by the value
            ' in 15; a ticked coefficient of 2 is written as "    1" plus "        2.00000".
            P = VB6.Format(iCheck(Count), "####0")
            P = VB6.Format(P, "@@@@@")
            Data = AspTheta(Count)
            Data = VB6.Format(Data, "########0.00000")
            Data = VB6.Format(Data, "@@@@@@@@@@@@@@@")
            PrintLine(66, P & Data)
        Loop
        FileClose(66)
        'この時点で、変数とする係数がないのはエラー
        If NPARMV < 1 Then
            ' This test runs after Parmi.txt has been written, so the file exists even though no
            ' solver is started.
            ErrMsg = "変数として指定された係数がありません"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Return
        Else
            ' Parme.txt is pre-filled with NPARM zero lines; after the solver runs, the same file
            ' is read back as the result.
            FileOpen(66, "Parme.txt", OpenMode.Output)
            For i = 1 To NPARM
                Data = 0
                Data = VB6.Format(Data, "########0.00000")
                Data = VB6.Format(Data, "@@@@@@@@@@@@@@@")
                PrintLine(66, Data)
            Next i
            FileClose(66)

            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' Shell starts AspEg2.exe minimized without focus and without waiting, and returns its
            ' process ID, which the polling below then follows.
            pID = Shell("AspEg2.exe", vbMinimizedNoFocus, False, -1)

            'プロセスへのハンドルを得ます
            hProcess = OpenProcess(PROCESS_QUERY_INFORMATION, 1, pID)

            ' A handle with query rights is opened to the process, and its exit code is polled
            ' until it is no longer STILL_ACTIVE. Application.DoEvents keeps the form repainting
            ' and processing messages while the program runs.
            Do
                'プロセスの状態を取得します
                retValue2 = GetExitCodeProcess(hProcess, exitCode)
                Application.DoEvents()
            Loop While exitCode = STILL_ACTIVE
            ' The process handle is released once the loop ends, whatever the exit code was.
            retValue2 = CloseHandle(hProcess)

            ' A process ID of 0 from Shell is reported as a failure; the data file is deleted and
            ' the solution is not read.
            If pID = 0 Then
                MsgBox("AspEg2で予期しないエラーが発生しました", MsgBoxStyle.OkOnly, AppName)
                If Dir("ASPgen.txt") <> "" Then Kill("ASPgen.txt")
                Exit Sub
            Else
                Windows.Forms.Cursor.Current = Cursors.Default
                ' At this point AspTheta still holds the coefficients that were sent out, so
                ' ResCV..ResAG receive the starting values, not the solved ones read next.
                If AspType = 1 Then '曲線データ
                    ResCV = AspTheta(1)
                    ResCC = AspTheta(2)
                    ResAD = AspTheta(3)
                    ResAE = AspTheta(4)
                    ResAF = AspTheta(5)
                    ResAG = AspTheta(6)
                End If
                ' Only ASPgen.txt is deleted; Parmi.txt and Parme.txt stay in the working folder.
                If Dir("ASPgen.txt") <> "" Then Kill("ASPgen.txt")

                'Parme.txtから係数の情報を読み込む
                FileOpen(88, "Parme.txt", OpenMode.Input)

                ' Input reads one value per coefficient, in order, into AspTheta. This assumes the
                ' solver left at least NPARM values in Parme.txt.
                For i = 1 To NPARM
                    Input(88, AspTheta(i))
                    tempVal = Val(CStr(AspTheta(i)))
                    tempAbs = Math.Abs(tempVal)
                    ' Magnitudes of 999999.99999 or more, or below 0.00001 (including 0), are
                    ' shown in exponent form: 0.0000042 becomes "4.20000E-06" and 0 becomes
                    ' "0.00000E+00". Every value is then right-aligned in 16 characters.
                    If tempAbs >= 999999.99999 Or tempAbs < 0.00001 Then
                        tempVal = VB6.Format(tempVal, "#0.00000E+00")
                    End If
                    SolKei(i).Text = VB6.Format(tempVal, "@@@@@@@@@@@@@@@@")
                Next i
                FileClose(88)

                ' If FuncSolCheck is True after FuncCheck(2), the solution boxes are blanked and
                ' the solved state is not set.
                FuncCheck(2) '第1引数=2: 解係数のチェック
                If FuncSolCheck Then
                    For i = 1 To NPARM
                        SolKei(i).Text = ""
                    Next i
                    tempSol = "近似解を探索できません。"
                    tempSol = tempSol & vbCrLf & "初期設定を見直してください。"
                    MsgBox(tempSol, MsgBoxStyle.OkOnly, AppName)
                Else  '内部エラ－なし
                    ' Equal RMS values before and after the fit count as no solution. The routine
                    ' leaves with the read values still displayed, but without setting AspPlotFlag
                    ' to 2.
                    If RmsSol = RmsIni Then
                        factor = 0
                        For i = 1 To NPARM
                            If AspThetaIni(i) <> factor Then
                                factor = 1
                                Exit For
                            End If
                        Next i
                        tempSol = "近似解を探索できません。"
                        tempSol = tempSol & vbCrLf & "初期設定を見直してください。"
                        MsgBox(tempSol, MsgBoxStyle.OkOnly, AppName)
                        Exit Sub
                    End If
                    ' AspPlotFlag 2 marks a solved fit, which unlocks SolCalButton, ClipButton,
                    ' ChangeButton and SolSaveButton; hiding and showing AspG redraws the plot.
                    AspPNswitch = 0
                    AspPlotFlag = 2 '関数近似済みのフラッグ
                    AspG.Hide()
                    AspG.Show()
                End If

            End If
        End If

' Normal completion also falls through to this label; with Err.Number 0 the Else branch simply
' exits. Other non-zero errors show the number and restore the default cursor.
L0:
        If Err.Number = 71 Then
            tempSol = "フロッピー ディスクをドライブに入れてください。"
            retValue = MsgBox(tempSol, vbRetryCancel)
            If retValue = 1 Then
                Return
            End If
        ElseIf Err.Number = 68 Then
            tempSol = "ドライブまたはパスが見つかりません:" & Data3
            MsgBox(tempSol, 48 + 1)
        ElseIf Err.Number Then
            MsgBox("初期値またはデータが不適切です. AspReExErr.Number=" & Err.Number)
            Windows.Forms.Cursor.Current = Cursors.Default
            Return
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Fit button for AspFitSel 1 and 9999. It runs the licence check without the date window, adds
    ''' the data/function type check, and bounds the range by 1..NOBS instead of AspExtLV..AspExtUV.
    ''' </summary>
    Private Sub Execute2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Execute2.Click
        Dim ChkFlag As Object
        Dim ErrMsg, ErrMsg2 As String

        If ComAnalysis.DLLflag = 0 Then
            ChkFlag = Check2DriveSerial()
        ElseIf ComAnalysis.DLLflag = 1 Then
            Dim ComChk As New CheckDrive.Common
            ChkFlag = ComChk.Check2DriveSerial(RelStageFlag, Language, UserInfo1, UserInfo2, UserInfo3, TermDates1, TermDates2, UserRandom, HostEther, IssueDateV, TermLimitV, BaseDateV)
        End If
        If ChkFlag < 2 Then
            End
        End If

        'データ点列とフィッティング関数のチェック
        If AspPlotFlag = -1 Then
            MsgBox("測定データが指定されていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        If NPARM < 1 Then
            ErrMsg = "近似関数が正しく指定されていません。" & vbCrLf
            ErrMsg = ErrMsg & "(変数とする係数がありません）"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        If AspD3data <> AspD3func Then
            ErrMsg = "データタイプと関数タイプが異なります。" & vbCrLf
            If AspD3data = 1 Then 'データセットが線データの場合
                ErrMsg = ErrMsg & "     データタイプ = 曲線データ" & vbCrLf
            ElseIf AspD3data = 2 Then 'データセットが面データの場合
                ErrMsg = ErrMsg & "     データタイプ = 曲面データ" & vbCrLf
            End If
            If AspD3func = 1 Then '関数が線関数の場合
                ErrMsg = ErrMsg & "     関数タイプ = 曲線関数"
            ElseIf AspD3func = 2 Then  '関数が面関数の場合
                ErrMsg = ErrMsg & "     関数タイプ = 曲面関数"
            End If
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If

        Dim NOBSp As Short
        NOBSp = AspStepEV - AspStepSV + 1

        ' The lower bound here is index 1 and the upper bound is NOBS, whereas the other entry
        ' points use the extension limits AspExtLV and AspExtUV.
        If AspStepSV < 1 Or AspStepEV > NOBS Then
            ErrMsg = "フィッティング対象区間の指定が適切ではありません。"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        ElseIf AspStepSV >= AspStepEV Then
            ErrMsg = "フィッティング対象区間の指定が適切ではありません。"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        ElseIf NOBSp < 3 Then
            ErrMsg = "フィッティング対象区間のデータ点は3個以上必要です。"
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        FuncCheck((1)) '第1引数=1: 近似開始の初期関数値の適切さを確認する。
        If FuncIniCheck Then
            ErrMsg2 = "フィッティング対象範囲で初期関数値を計算できないデータがあります。"
            ErrMsg2 = ErrMsg2 & vbCrLf & "初期設定を見直してください。"
            MsgBox(ErrMsg2, MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If

        '以下でフィッティング実行
        AspError = 0
        ErrDataNbr = 0
        ' For AspFitSel 1, the in-process fit follows the function type: NLfit1 through AspRegBas
        ' for curves and NLfit2 through AspRegBas2 for surfaces.
        If AspFitSel = 0 Then
            AspRegress()
        ElseIf AspFitSel = 1 Then
            If AspD3func = 1 Then
                AspRegBas()
            ElseIf AspD3func = 2 Then
                AspRegBas2()
            End If
        ElseIf AspFitSel = 2 Then
            AspRegDll()
        ElseIf AspFitSel = 9999 Then
            ' With 9999, the external fit runs first and then the in-process fit. The in-process
            ' fit rereads the IniKei boxes, so it starts from the same initial values, and when it
            ' succeeds its result replaces the SolKei text and AspTheta.
            AspRegress()
            If AspD3func = 1 Then
                AspRegBas()
            ElseIf AspD3func = 2 Then
                AspRegBas2()
            End If
        End If

        ' The cursor is reset here because the fit routines can leave early while the wait cursor
        ' is still set.
        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' The form stays on top and the main MIVIRO form is disabled while this form is active;
    ''' FormClosed and Tojiru enable MIVIRO again.
    ''' </summary>
    Private Sub AspFit_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Me.TopMost = True
        MIVIRO.Enabled = False
        If AspFitSel = 0 Then
            Execute.Text = "フィッティング"
            Execute.Visible = True
            Execute2.Visible = False
        ElseIf AspFitSel = 1 Then
            Execute2.Text = "フィッティング"
            Execute.Visible = False
            Execute2.Visible = True
        ElseIf AspFitSel = 2 Then
            Execute.Text = "フィッティング"
            Execute.Visible = True
            Execute2.Visible = False
        ElseIf AspFitSel = 9999 Then
            Execute.Text = "フィッティングI"
            Execute.Visible = True
            Execute2.Text = "フィッティングII"
            Execute2.Visible = True
        Else
            Execute.Visible = False
            Execute2.Visible = False
        End If

        ' Tooltips are reassigned on every activation; Execute and Execute2 share the same text.
        Dim ToolTipText As String
        ToolTipText = "データ点列を含むファイルを呼び出すことができます。"
        ToolTip1.SetToolTip(Me.RegFileButton, ToolTipText)
        ToolTipText = "近似関数の定義ファイルを呼び出すことができます。"
        ToolTip1.SetToolTip(Me.FuncOpenButton, ToolTipText)

        ToolTipText = "初期係数による関数値を計算、プロットします。"
        ToolTip1.SetToolTip(Me.AspIniPlotButton, ToolTipText)
        ToolTipText = "初期係数から出発してデータ点列にフィットする指定の関数の係数を探索します。"
        ToolTip1.SetToolTip(Me.Execute, ToolTipText)
        ToolTip1.SetToolTip(Me.Execute2, ToolTipText)
        ToolTipText = "解係数を初期係数にセットします。"
        ToolTip1.SetToolTip(Me.ChangeButton, ToolTipText)
        ToolTipText = "ユーザ指定の任意のｘ値に対する解係数によるF(x)値を求めることができます。"
        ToolTip1.SetToolTip(Me.SolCalButton, ToolTipText)
        ToolTipText = "初期係数と解係数を全て初期化します。"
        ToolTip1.SetToolTip(Me.ClearButton, ToolTipText)
        ToolTipText = "解係数と解データをテキストファイルに保存します。"
        ToolTip1.SetToolTip(Me.SolSaveButton, ToolTipText)
        ToolTipText = "解係数をWindowsのクリップボードにコピーします。" & vbCrLf
        ToolTipText = ToolTipText & "（例えば、Excelの任意の列に貼り付けることができます。）"
        ToolTip1.SetToolTip(Me.ClipButton, ToolTipText)
    End Sub

    Private Sub AspFit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
    End Sub

    ''' <summary>
    ''' Closing by any means, not only through Tojiru, re-enables the main MIVIRO form and makes it
    ''' visible.
    ''' </summary>
    Private Sub AspFit_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MIVIRO.Enabled = True
        MIVIRO.Visible = True
    End Sub


    Private Sub FuncOpenButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FuncOpenButton.Click
        '「関数式」を登録するため、レジスター登録ウィンドウを開く
        AspFileFlag = 10
        ' AspFileFlag is set to 10 before RegFile is shown; RegFileButton uses 0 and SolSaveButton
        ' 99 for the same window.
        RegFile.Show()
        RegFile.TopMost = True
    End Sub

    ''' <summary>
    ''' Prepares the SolCal window to evaluate the function with the initial coefficients. Only a
    ''' function definition is required, not data or a solution.
    ''' </summary>
    Private Sub IniCalButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IniCalButton.Click
        If Me.Controls("FxBox").Text = "" Then
            MsgBox("関数が定義されていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        SolCal.Text = "初期係数で関数計算"
        SolCal.Controls("Label1").Text = "データ変数の座標値を指定して［計算実行］ボタンをクリックすると初期係数を用いて関数値を計算します。"
        SolCal.Controls("Label1").ForeColor = Color.Red
        SolCal.Controls("SolCalx").Text = ""
        SolCal.Controls("SolCalFx").Text = ""
        SolCal.Controls("SolCalb").Text = ""
        ' For a surface function, the second variable's label and input box are shown and the
        ' result label becomes F(x,y); otherwise they are hidden and the label is F(x).
        If AspD3func = 2 Then
            Dim xvar As String = Me.Controls("FxVar").Text
            Dim yvar As String = Me.Controls("FxVar2").Text
            SolCal.Controls("Label2").Text = xvar
            SolCal.Controls("Label4").Text = yvar
            SolCal.Controls("Label4").Visible = True
            SolCal.Controls("SolCalb").Visible = True
            SolCal.Controls("Label3").Text = "F(" & xvar & "," & yvar & ")"
        Else
            Dim xvar As String = Me.Controls("FxVar").Text
            SolCal.Controls("Label2").Text = xvar
            SolCal.Controls("Label4").Visible = False
            SolCal.Controls("SolCalb").Visible = False
            SolCal.Controls("Label3").Text = "F(" & xvar & ")"
        End If
        ' AspIniSolFlag 0 selects the initial coefficients for SolCal; SolCalButton sets 1 to
        ' select the solution.
        AspIniSolFlag = 0
        SolCal.Show()
        ' This form is disabled while SolCal is open, so the coefficients cannot be edited during
        ' the evaluation.
        Me.Enabled = False
    End Sub


    ''' <summary>
    ''' IniKei is a control array; GetIndex gives the 1-based coefficient number of the clicked box,
    ''' and its whole text is then selected so typing replaces it.
    ''' </summary>
    Private Sub IniKei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IniKei.Click
        Dim Index As Short = IniKei.GetIndex(sender)
        IniKei(Index).SelectionStart = IniKei(Index).TextLength

        IniKei(Index).SelectAll()
    End Sub

    ''' <summary>
    ''' The text on entry is saved in Tag so that Esc in IniKei_KeyUp can restore it.
    ''' </summary>
    Private Sub IniKei_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IniKei.Enter
        Dim Index As Short = IniKei.GetIndex(sender)
        IniKei(Index).SelectionStart = IniKei(Index).TextLength
        IniKei(Index).Tag = IniKei(Index).Text
        IniKei(Index).SelectAll()
    End Sub

    ''' <summary>
    ''' Up and Down arrows move between coefficient boxes within 1..NPARM.
    ''' </summary>
    Private Sub IniKei_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles IniKei.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000
        Dim Index As Short = IniKei.GetIndex(sender)
        ' The Right arrow is left to the box's normal handling.
        If KeyCode = System.Windows.Forms.Keys.Right Then

        ElseIf KeyCode = System.Windows.Forms.Keys.Down And Index < NPARM Then
            IniKei(Index + 1).Focus()

        ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index > 1 Then
            IniKei(Index - 1).Focus()

        ElseIf KeyCode = System.Windows.Forms.Keys.Up And Index = 1 Then
            Exit Sub

        Else
            ' Any other key, including Down on the last box, is marked handled.
            e.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' Enter moves to the next coefficient box, or to the plot button after the last one. Every
    ''' other character goes through InpFloat, which edits the box itself.
    ''' </summary>
    Private Sub IniKei_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IniKei.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = IniKei.GetIndex(eventSender)
        Dim P0 As String = Chr(KeyAscii)
        Dim BSP As String = Chr(8)
        Dim RTN As String = Chr(13)
        ' TempText is shared with the StepS/StepE handlers, so it is cleared here before focus
        ' moves on.
        If P0 = RTN Then
            TempText = ""
            If Index < NPARM Then
                IniKei(Index + 1).Focus()
            Else
                AspIniPlotButton.Focus()
            End If
            KeyAscii = 0
        Else
            ' InpFloat receives the box, a width of 15, the typed character and 1. KeyAscii is
            ' then zeroed so the TextBox does not also insert the character.
            Call InpFloat((IniKei(Index)), (15), P0, (1))
            KeyAscii = 0
        End If
        ' With KeyAscii 0 the key is marked handled, the text is reselected, and the caret is
        ' moved to the end.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            IniKei(Index).SelectAll()
            IniKei(Index).SelectionStart = IniKei(Index).TextLength
        End If
    End Sub

    ''' <summary>
    ''' Esc restores the text saved in Tag on entry and selects it.
    ''' </summary>
    Private Sub IniKei_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles IniKei.KeyUp
        Dim Index As Short = IniKei.GetIndex(sender)
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then '＜Esc＞キーが押されたか調べる
            'インプットボックスを元に戻す
            IniKei(Index).Text = IniKei(Index).Tag
            IniKei(Index).SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' On leaving a box, its text is right-aligned to 15 characters and its value stored in
    ''' AspThetaIni.
    ''' </summary>
    Private Sub IniKei_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IniKei.Leave
        Dim Index As Short = IniKei.GetIndex(eventSender)
        TempText = ""
        IniKei(Index).Text = VB6.Format(IniKei(Index).Text, "@@@@@@@@@@@@@@@")
        AspThetaIni(Index) = Val(IniKei(Index).Text)

        ' For curve data the six coefficients are also mirrored into InitCv..InitAG according to
        ' box number 1 to 6.
        If AspType = 1 Then
            '曲線データ
            If Index = 1 Then InitCv = AspThetaIni(Index)
            If Index = 2 Then InitCC = AspThetaIni(Index)
            If Index = 3 Then InitAD = AspThetaIni(Index)
            If Index = 4 Then InitAE = AspThetaIni(Index)
            If Index = 5 Then InitAF = AspThetaIni(Index)
            If Index = 6 Then InitAG = AspThetaIni(Index)
        End If
    End Sub

    Private Sub RegFileButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RegFileButton.Click
        '「データ点列」を登録するため、レジスター登録ウィンドウを開く
        AspFileFlag = 0
        ' AspFileFlag 0 opens RegFile for a data file instead of a function definition.
        RegFile.Show()
        RegFile.TopMost = True
    End Sub

    ''' <summary>
    ''' Prepares SolCal to evaluate the function with the solved coefficients. It requires a solved
    ''' fit, a function, a data file and matching data/function types.
    ''' </summary>
    Private Sub SolCalButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SolCalButton.Click
        If AspPlotFlag <> 2 Then
            MsgBox("解が求められていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        If Me.Controls("FxBox").Text = "" Then
            MsgBox("関数が定義されていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        If Me.Controls("FileFullPath").Text = "" Then
            MsgBox("データが定義されていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        SolCal.Text = "解係数で関数計算"
        SolCal.Controls("Label1").Text = "データ変数の座標値を指定して［計算実行］ボタンをクリックすると解係数を用いて関数値を計算します。"
        SolCal.Controls("Label1").ForeColor = System.Drawing.ColorTranslator.FromOle(&HC000)
        SolCal.Controls("SolCalx").Text = ""
        SolCal.Controls("SolCalFx").Text = ""
        SolCal.Controls("SolCalb").Text = ""
        ' A surface function needs surface data (AspD3data 2), and any other function type needs
        ' curve data (AspD3data 1); on a mismatch SolCal is not opened.
        If AspD3func = 2 Then
            If AspD3data <> 2 Then
                Dim ErrMsg As String
                ErrMsg = "データタイプと関数タイプが異なります。" & vbCrLf
                ErrMsg = ErrMsg & "あるいは、データが定義されていません。"
                MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            Dim xvar As String = Me.Controls("FxVar").Text
            Dim yvar As String = Me.Controls("FxVar2").Text
            SolCal.Controls("Label2").Text = xvar
            SolCal.Controls("Label4").Text = yvar
            SolCal.Controls("Label4").Visible = True
            SolCal.Controls("SolCalb").Visible = True
            SolCal.Controls("Label3").Text = "F(" & xvar & "," & yvar & ")"
        Else
            If AspD3data <> 1 Then
                Dim ErrMsg As String
                ErrMsg = "データタイプと関数タイプが異なります。" & vbCrLf
                ErrMsg = ErrMsg & "あるいは、関数が定義されていません。"
                MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            Dim xvar As String = Me.Controls("FxVar").Text
            SolCal.Controls("Label2").Text = xvar
            SolCal.Controls("Label4").Visible = False
            SolCal.Controls("SolCalb").Visible = False
            SolCal.Controls("Label3").Text = "F(" & xvar & ")"
        End If
        ' AspIniSolFlag 1 selects the solution coefficients for SolCal.
        AspIniSolFlag = 1
        SolCal.Show()
        Me.Enabled = False
    End Sub


    ''' <summary>
    ''' Saves the solution and its data through RegFile in mode 99. It runs the same licence and
    ''' date checks as Execute_Click first, and errors jump to ErrorHandler.
    ''' </summary>
    Private Sub SolSaveButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SolSaveButton.Click
        On Error GoTo ErrorHandler
        Dim ChkFlag As Object
        If ComAnalysis.DLLflag = 0 Then
            ChkFlag = Check2DriveSerial()
        ElseIf ComAnalysis.DLLflag = 1 Then
            Dim ComChk As New CheckDrive.Common
            ChkFlag = ComChk.Check2DriveSerial(RelStageFlag, Language, UserInfo1, UserInfo2, UserInfo3, TermDates1, TermDates2, UserRandom, HostEther, IssueDateV, TermLimitV, BaseDateV)
        End If

        If ChkFlag < 2 Then
            End
        End If


        If System.DateTime.Compare(CDate(DateAndTime.DateValue(CStr(DateAndTime.Now))), System.DateTime.FromOADate(TermLimitV)) > 0 Then
            MsgBox("ライセンスの有効期限が切れています。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
            End
        ElseIf System.DateTime.Compare(CDate(DateAndTime.DateValue(CStr(DateAndTime.Now))), System.DateTime.FromOADate(IssueDateV)) < 0 Then
            MsgBox("ライセンスの有効期間外です。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
            End
        End If

        If FxBox.Text = "" Then
            MsgBox("関数が定義されていません", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If
        ' Saving is allowed only in the solved state (AspPlotFlag 2); otherwise focus moves to
        ' Execute2 after the message.
        If AspPlotFlag = 2 Then
            AspFileFlag = 99
            RegFile.Show()
            RegFile.TopMost = True
        Else
            MsgBox("解が求められていません", MsgBoxStyle.OkOnly, AppName)
            Execute2.Focus()
        End If
        Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub
' Reached only through On Error, because the normal path leaves by Exit Sub just above.
ErrorHandler: ' エラー発生時に実行される
        If Err.Number <> 0 Then
            MsgBox("予期しないエラーが発生しました。Err.Number= " & Err.Number, MsgBoxStyle.OkOnly, AppName)
            Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The Down arrow moves focus from the end-index box to the function-open button.
    ''' </summary>
    Private Sub StepE_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles StepE.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Down Then
            FuncOpenButton.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Builds the end index by hand from digits, up to 5 characters. Every key is consumed
    ''' (KeyAscii 0), so the TextBox never inserts characters itself.
    ''' </summary>
    Private Sub StepE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles StepE.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim P0 As String = Chr(KeyAscii)
        Dim BSP As String = Chr(8)
        Dim RTN As String = Chr(13)
        If P0 = RTN Then
            FuncOpenButton.Focus()
        Else

            ' A box already holding 5 characters, such as the width-5 text set on Leave, is saved
            ' in TempText and cleared by the first key. Typing therefore replaces "   12" instead
            ' of appending to it.
            If Mid(StepE.Text, 5, 1) <> "" And TempText = "" Then  '4桁のとき
                TempText = StepE.Text
                StepE.Text = ""
            End If
            ' Esc restores the text saved in TempText, but only after that first key has cleared
            ' the box.
            If P0 = Chr(27) And TempText <> "" Then   'Chr(27)=<Esc>Key
                'インプットボックスを元に戻す
                StepE.Text = TempText
                TempText = ""
                KeyAscii = 0
            ElseIf P0 = BSP Then 'バックスペースが押された
                '現在の文字数を取得する
                Dim KeyAsciiRev As Short = Len(StepE.Text)
                ' Backspace removes the last character, and does nothing on an empty box.
                If KeyAsciiRev > 0 Then
                    StepE.Text = Microsoft.VisualBasic.Left(StepE.Text, KeyAsciiRev - 1)
                    KeyAscii = 0
                Else
                    KeyAscii = 0
                End If
            ElseIf Len(StepE.Text) > 4 Then    '入力桁数が4より大きくなる場合
                ' Once 5 characters are present, further keys only beep.
                Beep()
                KeyAscii = 0
            ElseIf P0 >= "0" And P0 <= "9" Then
                ' Digits are appended to the text; any other character beeps and is discarded.
                KeyAscii = 0
                StepE.Text = StepE.Text & P0
            Else
                Beep()
                KeyAscii = 0
            End If
        End If
        ' KeyAscii is 0 on every branch, so the key is marked handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub



    ''' <summary>
    ''' On leaving, the typed end index is clamped and redisplayed right-aligned in 5 characters.
    ''' </summary>
    Private Sub StepE_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StepE.Leave
        TempText = ""
        StepE.Text = VB6.Format(StepE.Text, "@@@@@")
        AspStepEV = Val(StepE.Text) 'フィッティング終点　2010/11/12
        ' The end index is raised to at least start + 2, so the range holds at least 3 points, and
        ' then capped at AspExtUV. Start 10 with 8 typed gives 12; with AspExtUV 50, typing 80
        ' gives 50. The cap is applied last, so it wins if start + 2 exceeds AspExtUV.
        If AspStepEV < AspStepSV + 2 Then AspStepEV = AspStepSV + 2
        If AspStepEV > AspExtUV Then AspStepEV = AspExtUV
        Dim ErrMsg As String
        ErrMsg = VB6.Format(AspStepEV, "####0")
        StepE.Text = VB6.Format(ErrMsg, "@@@@@")
    End Sub


    ''' <summary>
    ''' The Down arrow moves focus from the start-index box to the end-index box.
    ''' </summary>
    Private Sub StepS_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles StepS.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Down Then
            StepE.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Same digit-entry rules as StepE_KeyPress, except that Enter moves focus to the end-index
    ''' box.
    ''' </summary>
    Private Sub StepS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles StepS.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim P0 As String = Chr(KeyAscii)
        Dim BSP As String = Chr(8)
        Dim RTN As String = Chr(13)
        If P0 = RTN Then
            StepE.Focus()
        Else

            If Mid(StepS.Text, 5, 1) <> "" And TempText = "" Then  '4桁のとき
                TempText = StepS.Text
                StepS.Text = ""
            End If
            If P0 = Chr(27) And TempText <> "" Then   'Chr(27)=<Esc>Key
                'インプットボックスを元に戻す
                StepS.Text = TempText
                TempText = ""
                KeyAscii = 0
            ElseIf P0 = BSP Then 'バックスペースが押された
                '現在の文字数を取得する
                Dim KeyAsciiRev As Short = Len(StepS.Text)
                If KeyAsciiRev > 0 Then
                    StepS.Text = Microsoft.VisualBasic.Left(StepS.Text, KeyAsciiRev - 1)
                    KeyAscii = 0
                Else
                    KeyAscii = 0
                End If
            ElseIf Len(StepS.Text) > 4 Then    '入力桁数が4より大きくなる場合
                Beep()
                KeyAscii = 0
            ElseIf P0 >= "0" And P0 <= "9" Then
                KeyAscii = 0
                StepS.Text = StepS.Text & P0
            Else
                Beep()
                KeyAscii = 0
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' On leaving, the typed start index is right-aligned and read into AspStepSV.
    ''' </summary>
    Private Sub StepS_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StepS.Leave
        TempText = ""
        StepS.Text = VB6.Format(StepS.Text, "@@@@@")
        AspStepSV = Val(StepS.Text) 'フィッティング始点　2010/11/12
        ' A start outside AspExtLV..AspExtUV is reset to AspExtLV: with limits 1 and 100, typing 0
        ' gives 1. The text is reformatted only in this case.
        If AspStepSV < AspExtLV Or AspStepSV > AspExtUV Then
            AspStepSV = AspExtLV
            Dim ErrMsg As String
            ErrMsg = VB6.Format(AspStepSV, "####0")
            StepS.Text = VB6.Format(ErrMsg, "@@@@@")
        End If
    End Sub

    Private Sub Tojiru_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Tojiru.Click
        ' The plot and Mout windows are hidden and closed before this form, and then MIVIRO is
        ' enabled again.
        Dim g As System.Drawing.Graphics = AspG.CreateGraphics
        AspG.Controls("AspP").Visible = False
        ' The AspG client area is cleared through a Graphics object created for it, after its AspP
        ' control is hidden and before the windows are closed.
        g.Clear(System.Drawing.Color.Empty)
        AspG.Visible = False
        Mout.Visible = False
        Me.Visible = False
        AspG.Close()
        Mout.Close()
        Me.Close()
        MIVIRO.Enabled = True
    End Sub

    ''' <summary>
    ''' Fits in-process with NLfit1. The range points are copied into XCdata/YCdata from index 1,
    ''' and the varied coefficients are packed into ParmV with index maps both ways. Afterwards,
    ''' AspTheta is rebuilt from the initial values with the solved ParmV entries put in place.
    ''' </summary>
    Private Sub AspRegBas()
        ' 非線形関数フィッティングの時に使用する
        Dim i, factor As Short
        Dim Data1 As Double
        Dim NPS As Short
        Dim Parmx, Parmy, ParmAD, ParmAE, ParmAF, ParmAG As Double
        Dim tempKei As String, tempSol As String, tempVal As Object, tempAbs As Double

        'レーベンバーグ・マーカート法をBasicに置き換えられたことを前提に

        AspError = 0
        AspDataFile = Me.Controls("FileFullPath").Text
        If AspType = 1 Then
            NPARM = 6
        End If
        NPS = NPARM
        For i = 1 To NPARM
            AspTheta(i) = Val(IniKei(i).Text)
            AspThetaIni(i) = AspTheta(i)
        Next i
        If AspType = 1 Then '曲線データ
            Parmx = AspTheta(1)
            Parmy = AspTheta(2)
            ParmAD = AspTheta(3)
            ParmAE = AspTheta(4)
            ParmAF = AspTheta(5)
            ParmAG = AspTheta(6)
        End If

        ' As in AspRegress, the range is read again from the boxes.
        AspStepSV = Val(StepS.Text) 'フィッティング始点　2010/11/12
        AspStepEV = Val(StepE.Text) 'フィッティング終点　2010/11/12
        NOBSt = AspStepEV - AspStepSV + 1
        ' Only the point count is checked here; the bounds were checked by the calling button
        ' handler.
        If NOBSt < 3 Then
            MsgBox("フィッティングには3個以上のデータが必要です。", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If

        ' XCdata(1) is Xdata(AspStepSV), so the solver sees the range starting at index 1.
        i = 0
        Do While i < NOBSt  'フィッティング対象区間のデータを取り出す
            i = i + 1
            Data1 = Xdata(AspStepSV + i - 1) 'フィッティング始点　2010/11/12
            XCdata(i) = Data1
            YCdata(i) = Ydata(AspStepSV + i - 1) 'フィッティング始点　2010/11/12
        Loop

        'この時点で、変数とする係数がないのはエラー
        NPARMV = 0
        ' NPARMV, iCheck and ParmV are the shared arrays here, filled the same way as in
        ' AspRegress: ParmV holds the varied coefficients in order.
        i = 0
        Do While i < NPARM
            i = i + 1
            iCheck(i) = 0
            If Check(i).CheckState = 1 Then
                NPARMV = NPARMV + 1
                iCheck(i) = 1
                ParmV(NPARMV) = AspTheta(i)
            End If
        Loop

        If NPARMV < 1 Then
            tempKei = "変数として指定された係数がありません"
            MsgBox(tempKei, MsgBoxStyle.OkOnly, AppName)
            Return
        Else
            ' Both maps are zeroed first, so an unticked coefficient keeps 0 in NPV0.
            For i = 1 To NPARM
                NPV_Renamed(i) = 0
                NPV0(i) = 0
            Next i
            NparmVV = 0
            ' NPV_Renamed maps packed position to coefficient number and NPV0 maps the reverse.
            ' Ticks on 2 and 5 of 6 give NPV_Renamed(1)=2, NPV_Renamed(2)=5, NPV0(2)=1 and
            ' NPV0(5)=2.
            For i = 1 To NPARM
                If iCheck(i) = 1 Then
                    NparmVV = NparmVV + 1
                    NPV_Renamed(NparmVV) = i
                    NPV0(i) = NparmVV
                End If
            Next i
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' NLfit1 is run between the wait and default cursors; ParmV is read afterwards as the
            ' solved values of the varied coefficients.
            NLfit1()
            Windows.Forms.Cursor.Current = Cursors.Default
            ' ResCV..ResAG are copied from AspTheta right after NLfit1, before the ParmV values
            ' are merged back below.
            If AspType = 1 Then '曲線データ
                ResCV = AspTheta(1)
                ResCC = AspTheta(2)
                ResAD = AspTheta(3)
                ResAE = AspTheta(4)
                ResAF = AspTheta(5)
                ResAG = AspTheta(6)
            End If
            ' Each coefficient first takes its initial value, and the ticked ones are then
            ' replaced through NPV0, so fixed coefficients stay exactly as entered.
            For i = 1 To NPARM
                AspTheta(i) = AspThetaIni(i)    '「クリアー」状態にする 初期チェック
                If iCheck(i) = 1 Then AspTheta(i) = ParmV(NPV0(i))    '「解」状態にする
            Next i

            FuncCheck(2) '第1引数=2: 解係数のチェック　汎用サブ
            ' When FuncSolCheck is True after FuncCheck(2), the solution boxes are blanked and the
            ' solved state is not set.
            If FuncSolCheck Then
                For i = 1 To NPARM
                    SolKei(i).Text = ""
                Next i
                tempSol = "近似解を探索できません。"
                tempSol = tempSol & vbCrLf & "初期設定を見直してください。"
                MsgBox(tempSol, MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If

            ' 内部エラー
            If RmsSol = RmsIni Then
                ' Reached when the RMS values before and after the fit are equal; this is treated
                ' as no solution, and the routine leaves without setting AspPlotFlag to 2.
                factor = 0
                For i = 1 To NPARM
                    If AspThetaIni(i) <> factor Then
                        factor = 1
                        Exit For
                    End If
                Next i
                tempSol = "近似解を探索できません。"
                tempSol = tempSol & vbCrLf & "初期設定を見直してください。"
                MsgBox(tempSol, MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            Else
                '内部エラ－なし
                For i = 1 To NPARM
                    ' Display formatting follows the same exponent rule and 16-character alignment
                    ' as AspRegress.
                    tempVal = Val(CStr(AspTheta(i)))
                    tempAbs = Math.Abs(tempVal)
                    If tempAbs >= 999999.99999 Or tempAbs < 0.00001 Then
                        tempVal = VB6.Format(tempVal, "#0.00000E+00")
                    End If
                    SolKei(i).Text = VB6.Format(tempVal, "@@@@@@@@@@@@@@@@")
                Next i

                ' The plot window is closed and reopened in the solved state, rather than hidden
                ' and shown.
                AspPNswitch = 0
                AspPlotFlag = 2 '関数近似済みのフラッグ
                AspG.Close()
                AspG.Show()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same steps as AspRegBas, but NLfit2 is called, and the plot is reopened with the view angles
    ''' reset as AspIniPlotButton_Click does. Execute2_Click calls this routine for surface
    ''' functions.
    ''' </summary>
    Private Sub AspRegBas2()

        ' Ｘ軸、Y軸の角度の初期値を設定して、フィッティングを実行する

        ' 非線形関数フィッティングの時に使用する

        Dim i, factor As Short
        Dim Data1 As Double
        Dim NPS As Short
        Dim Parmx, Parmy, ParmAD, ParmAE, ParmAF, ParmAG As Double
        Dim tempKei As String, tempSol As String, tempVal As Object, tempAbs As Double

        'レーベンバーグ・マーカート法をBasicに置き換えられたことを前提に

        AspError = 0
        AspDataFile = Me.Controls("FileFullPath").Text
        If AspType = 1 Then
            NPARM = 6
        End If
        NPS = NPARM
        For i = 1 To NPARM
            AspTheta(i) = Val(IniKei(i).Text)
            AspThetaIni(i) = AspTheta(i)
        Next i
        If AspType = 1 Then '曲線データ
            Parmx = AspTheta(1)
            Parmy = AspTheta(2)
            ParmAD = AspTheta(3)
            ParmAE = AspTheta(4)
            ParmAF = AspTheta(5)
            ParmAG = AspTheta(6)
        End If

        AspStepSV = Val(StepS.Text) 'フィッティング始点　2010/11/12
        AspStepEV = Val(StepE.Text) 'フィッティング終点　2010/11/12
        NOBSt = AspStepEV - AspStepSV + 1
        If NOBSt < 3 Then
            MsgBox("フィッティングには3個以上のデータが必要です。", MsgBoxStyle.OkOnly, AppName)
            Exit Sub
        End If

        i = 0
        Do While i < NOBSt  'フィッティング対象区間のデータを取り出す
            i = i + 1
            Data1 = Xdata(AspStepSV + i - 1) 'フィッティング始点　2010/11/12
            XCdata(i) = Data1
            YCdata(i) = Ydata(AspStepSV + i - 1) 'フィッティング始点　2010/11/12
        Loop

        'この時点で、変数とする係数がないのはエラー
        NPARMV = 0
        i = 0
        Do While i < NPARM
            i = i + 1
            iCheck(i) = 0
            If Check(i).CheckState = 1 Then
                NPARMV = NPARMV + 1
                iCheck(i) = 1
                ParmV(NPARMV) = AspTheta(i)
            End If
        Loop

        If NPARMV < 1 Then
            tempKei = "変数として指定された係数がありません"
            MsgBox(tempKei, MsgBoxStyle.OkOnly, AppName)
            Return
        Else
            For i = 1 To NPARM
                NPV_Renamed(i) = 0
                NPV0(i) = 0
            Next i
            NparmVV = 0
            For i = 1 To NPARM
                If iCheck(i) = 1 Then
                    NparmVV = NparmVV + 1
                    NPV_Renamed(NparmVV) = i
                    NPV0(i) = NparmVV
                End If
            Next i
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' NLfit2 works on the same XCdata/YCdata, ParmV and index maps as NLfit1.
            NLfit2()

            Windows.Forms.Cursor.Current = Cursors.Default
            If AspType = 1 Then '曲線データ
                ResCV = AspTheta(1)
                ResCC = AspTheta(2)
                ResAD = AspTheta(3)
                ResAE = AspTheta(4)
                ResAF = AspTheta(5)
                ResAG = AspTheta(6)
            End If
            For i = 1 To NPARM
                AspTheta(i) = AspThetaIni(i)    '「クリアー」状態にする 初期チェック
                If iCheck(i) = 1 Then AspTheta(i) = ParmV(NPV0(i))    '「解」状態にする
            Next i

            FuncCheck(2) '第1引数=2: 解係数のチェック　汎用サブ
            If FuncSolCheck Then
                For i = 1 To NPARM
                    SolKei(i).Text = ""
                Next i
                tempSol = "近似解を探索できません。"
                tempSol = tempSol & vbCrLf & "初期設定を見直してください。"
                MsgBox(tempSol, MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If

            ' 内部エラー
            If RmsSol = RmsIni Then
                factor = 0
                For i = 1 To NPARM
                    If AspThetaIni(i) <> factor Then
                        factor = 1
                        Exit For
                    End If
                Next i
                tempSol = "近似解を探索できません。"
                tempSol = tempSol & vbCrLf & "初期設定を見直してください。"
                MsgBox(tempSol, MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            Else
                '内部エラ－なし
                For i = 1 To NPARM
                    tempVal = Val(CStr(AspTheta(i)))
                    tempAbs = Math.Abs(tempVal)
                    If tempAbs >= 999999.99999 Or tempAbs < 0.00001 Then
                        tempVal = VB6.Format(tempVal, "#0.00000E+00")
                    End If
                    SolKei(i).Text = VB6.Format(tempVal, "@@@@@@@@@@@@@@@@")
                Next i
                Windows.Forms.Cursor.Current = Cursors.Default

                AspPNswitch = 0
                AspPlotFlag = 2 '関数近似済みのフラッグ
                AspG.Close()
                ' View angles 30 and -30 with DatALPotFlag 1 are set between closing and showing
                ' AspG, so the new window opens with the default view.
                xAlpha = 30
                yBeta = -30
                DatALPotFlag = 1 '初めてプロットにはｘ、y軸の「アルファー・ベータ」軸の設定値を使う

                AspG.Show()
                Windows.Forms.Cursor.Current = Cursors.Default
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fits through the function AspRf2, using the same file exchange as AspRegress: ASPgen.txt and
    ''' Parmi.txt as input, and Parme.txt for the result.
    ''' </summary>
    Private Sub AspRegDll()
        Dim NPS As Short
        ' iCheck and ParmV are declared locally here, so the shared arrays of the same names used
        ' by AspRegBas are not changed by this routine.
        Dim iCheck(100) As Short
        Dim P As Object
        Dim ParmV(100) As Double
        Dim NOBSa, Count As Object
        Dim TYPE_Renamed As Object
        Dim Data1, Data2 As Object
        Dim Data As Object
        Dim ParmAD, ParmAE, ParmAF, ParmAG As Object
        Dim Parmx As Double = 0
        Dim Parmy As Double = 0
        Dim factor As Object
        Dim tempKei As String
        Dim tempSol As String
        Dim tempVal As Object
        Dim tempAbs As Double
        Dim i As Short
        'レーベンバーグ・マーカート法のDLLサブ
        On Error GoTo L0
        AspError = 0
        AspDataFile = Me.Controls("FileFullPath").Text
        If AspType = 1 Then
            NPARM = 6
        End If
        NPS = NPARM
        For i = 1 To NPARM
            AspTheta(i) = Val(IniKei(i).Text)
            AspThetaIni(i) = AspTheta(i)
        Next i
        If AspType = 1 Then '曲線データ
            Parmx = AspTheta(1)
            Parmy = AspTheta(2)
            ParmAD = AspTheta(3)
            ParmAE = AspTheta(4)
            ParmAF = AspTheta(5)
            ParmAG = AspTheta(6)
        End If

        ' The file layout written here is identical to AspRegress, so both back ends can read the
        ' same format.
        FileOpen(99, "ASPgen.txt", OpenMode.Output)

        AspStepSV = Val(StepS.Text) 'フィッティング始点　2010/11/12
        AspStepEV = Val(StepE.Text) 'フィッティング終点　2010/11/12
        NOBSt = AspStepEV - AspStepSV + 1
        NOBSa = VB6.Format(NOBSt, "####0")
        NOBSa = VB6.Format(NOBSa, "@@@@@")
        PrintLine(99, NOBSa)

        Count = 0
        Do While Count < NOBSt
            Count = Count + 1
            Data1 = Xdata(AspStepSV + Count - 1) 'フィッティング始点　2010/11/12
            If AspType = 1 Then
                '曲線データ
                TYPE_Renamed = 1 - Parmx * Parmx * (Parmy + 1) * Data1 * Data1
                If TYPE_Renamed < 0 Then
                    MsgBox("初期値が不適切です" & vbCrLf & "(負値のSQRTを計算しようとしました)", MsgBoxStyle.OkOnly, AppName)
                    AspError = 905
                    ErrDataNbr = Count
                    Me.IniKei(1).Focus()
                    FileClose(99)
                    Exit Sub
                End If
            End If
            Data1 = VB6.Format(Data1, "########0.00000")
            Data1 = VB6.Format(Data1, "@@@@@@@@@@@@@@@")

            Data2 = Ydata(AspStepSV + Count - 1) 'フィッティング始点　2010/11/12
            Data2 = VB6.Format(Data2, "########0.00000")
            Data2 = VB6.Format(Data2, "@@@@@@@@@@@@@@")
            PrintLine(99, Data1 & Data2)
        Loop
        FileClose(99)
        'パラメーターの情報 Parmi.txt
        FileOpen(66, "Parmi.txt", OpenMode.Output)
        P = VB6.Format(AspType, "####0")
        P = VB6.Format(P, "@@@@@")
        PrintLine(66, P)
        P = VB6.Format(NPARM, "####0")
        P = VB6.Format(P, "@@@@@")
        PrintLine(66, P)

        NPARMV = 0
        Count = 0

        Do While Count < NPARM
            Count = Count + 1
            iCheck(Count) = 0
            If Check(Count).CheckState = 1 Then
                NPARMV = NPARMV + 1
                iCheck(Count) = 1
                ParmV(NPARMV) = AspTheta(Count)
            End If
            P = VB6.Format(iCheck(Count), "####0")
            P = VB6.Format(P, "@@@@@")
            Data = AspTheta(Count)
            Data = VB6.Format(Data, "########0.00000")
            Data = VB6.Format(Data, "@@@@@@@@@@@@@@@")
            PrintLine(66, P & Data)
        Loop
        FileClose(66)
        'この時点で、変数とする係数がないのはエラー
        If NPARMV < 1 Then
            tempKei = "変数として指定された係数がありません"
            MsgBox(tempKei, MsgBoxStyle.OkOnly, AppName)
            Return
        Else
            FileOpen(66, "Parme.txt", OpenMode.Output)
            For i = 1 To NPARM
                Data = 0
                Data = VB6.Format(Data, "########0.00000")
                Data = VB6.Format(Data, "@@@@@@@@@@@@@@@")
                PrintLine(66, Data)
            Next i
            FileClose(66)

            'DLL呼び出し　計算結果はParme.txtへ
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' AspRf2 is expected to write its coefficients into the zero-filled Parme.txt; its
            ' return value is kept in ftemp.
            Dim ftemp As Object = AspRf2()

            ' The run continues only when Err.LastDllError equals 183 after the call; any other
            ' value is shown as an error code and the routine exits.
            If Err.LastDllError <> 183 Then
                ' DLLの実行に失敗した
                MsgBox("ｴﾗｰ ｺｰﾄﾞ : " & Err.LastDllError, MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            ' The return value is stored in AspError, and 0 is treated as a failed run.
            AspError = ftemp
            If ftemp = 0 Then
                MsgBox("AspEg2で予期しないエラーが発生しました", MsgBoxStyle.OkOnly, AppName)
                If Dir("ASPgen.txt") <> "" Then Kill("ASPgen.txt")
                Exit Sub
            Else
                Windows.Forms.Cursor.Current = Cursors.Default
                If AspType = 1 Then '曲線データ
                    ResCV = AspTheta(1)
                    ResCC = AspTheta(2)
                    ResAD = AspTheta(3)
                    ResAE = AspTheta(4)
                    ResAF = AspTheta(5)
                    ResAG = AspTheta(6)
                End If
                ' As in AspRegress, only ASPgen.txt is deleted after the run.
                If Dir("ASPgen.txt") <> "" Then Kill("ASPgen.txt")

                'Parme.txtから係数の情報を読み込む
                FileOpen(88, "Parme.txt", OpenMode.Input)

                For i = 1 To NPARM
                    Input(88, AspTheta(i))
                    tempVal = Val(CStr(AspTheta(i)))
                    tempAbs = Math.Abs(tempVal)
                    If tempAbs >= 999999.99999 Or tempAbs < 0.00001 Then
                        tempVal = VB6.Format(tempVal, "#0.00000E+00")
                    End If
                    SolKei(i).Text = VB6.Format(tempVal, "@@@@@@@@@@@@@@@@")
                Next i
                FileClose(88)

                FuncCheck(2) '第1引数=2: 解係数のチェック　汎用サブ
                If FuncSolCheck Then
                    For i = 1 To NPARM
                        SolKei(i).Text = ""
                    Next i
                    tempSol = "近似解を探索できません。"
                    tempSol = tempSol & vbCrLf & "初期設定を見直してください。"
                    MsgBox(tempSol, MsgBoxStyle.OkOnly, AppName)
                Else  '内部エラ－なし
                    If RmsSol = RmsIni Then
                        factor = 0
                        For i = 1 To NPARM
                            If AspThetaIni(i) <> 0 Then
                                factor = 1
                                Exit For
                            End If
                        Next i
                        tempSol = "近似解を探索できません。"
                        tempSol = tempSol & vbCrLf & "初期設定を見直してください。"
                        MsgBox(tempSol, MsgBoxStyle.OkOnly, AppName)
                        Exit Sub
                    End If
                    AspPNswitch = 0
                    AspPlotFlag = 2 '関数近似済みのフラッグ
                    AspG.Hide()
                    AspG.Show()
                End If

            End If
        End If

' Normal completion also reaches this label; nothing is shown unless an error number is set.
L0:
        If Err.Number Then
            MsgBox("初期値またはデータが不適切です. AspRgDErr.Number=" & Err.Number, MsgBoxStyle.OkOnly, AppName)
            Windows.Forms.Cursor.Current = Cursors.Default
        End If

    End Sub


    ''' <summary>
    ''' Gaining focus puts the form on top again, as Activated does.
    ''' </summary>
    Private Sub AspFit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        Me.TopMost = True
    End Sub

    ''' <summary>
    ''' Fixed position and size; the help file is hlp\MIVIRO.chm under the executable's folder.
    ''' </summary>
    Private Sub AspFit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 10
        Me.Left = 10
        Me.Width = 500
        Me.Height = 720
        ' The help namespace is built from the folder of the running executable.
        Dim SystemInfos As New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        HelpProvider1.HelpNamespace = SystemInfos.Directory.FullName & "\hlp\MIVIRO.chm"
    End Sub


End Class
