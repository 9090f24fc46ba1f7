' Runs a file dialog built from drive, folder, pattern and file list controls, whose whole
' behaviour is chosen by the shared AspFileFlag. The flags are 0 and 5 for opening measured data,
' 6 for saving data, 10 for loading a substrate function, 101 for loading a function into the
' editor, 11 for saving a function and 99 for saving the fit report. Load fills the pattern list
' for the flag. DataLoadPattern then sets the title, start folder, filter and suggested name.
' OK_Button_Click builds the full path, reads or writes file number 9, and pushes the results into
' shared globals and the AspFit2, AspFunc and AspG forms. AspFit2 and Mout stay disabled while
' this dialog is active and are enabled again when it closes.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class RegFile2
    Inherits System.Windows.Forms.Form
    Private Sub Cancell_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancell_Button.Click
        ' Closing without OK leaves every shared path and data global untouched;
        ' RegFile2_FormClosed still re-enables AspFit2 and Mout.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs from Load and again on every activation, so each time the dialog regains focus its
    ''' folder, pattern and file-name box are reset from AspFileFlag and the default paths. Any file
    ''' error while setting the folder is reported through L0 and leaves the dialog unshown.
    ''' </summary>
    Private Sub DataLoadPattern()
        On Error GoTo L0
        ' Titles by flag: 0 and 5 open measured data, 99 saves the approximate solution, 6 saves
        ' measured data, 10 opens a substrate function, 101 opens a function definition and 11
        ' saves one. Any other flag keeps the current title.
        If AspFileFlag = 0 Then
            Me.Text = "測定データファイルを開く"
        Else
            If AspFileFlag = 99 Then
                Me.Text = "近似解のファイル保存"
            Else
                If AspFileFlag = 5 Then
                    Me.Text = "測定データファイルを開く"
                Else
                    If AspFileFlag = 6 Then
                        Me.Text = "測定データファイルの保存"
                    Else
                        If AspFileFlag = 10 Then
                            Me.Text = "基板関数のファイルを開く"
                        Else
                            If AspFileFlag = 101 Then
                                Me.Text = "関数定義のファイルを開く"
                            Else
                                If AspFileFlag = 11 Then
                                    Me.Text = "関数定義のファイル保存"
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Drive1.Enabled = True
        Dir1.Enabled = True
        FilePattern.Enabled = True
        File1.Enabled = True
        FileMei.Enabled = True

        ' Takes the first entry that RegFile2_Load added, so Load must fill FilePattern before
        ' this runs; for data flags that is "*.txt" and for function flags "*.fnc".
        FilePattern.Text = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(FilePattern, 0)
        File1.Pattern = FilePattern.Text

        FileMei.Text = ""
        If AspFileFlag = 0 Then
            ' Data flags start in a "Data" subfolder under DefaultDataPath, or under the program
            ' folder when DefaultDataPath is empty. A missing folder raises error 76, which L0
            ' reports together with the attempted path.
            If DefaultDataPath = "" Then Dir1.Path = My.Application.Info.DirectoryPath & "\Data" Else Dir1.Path = DefaultDataPath & "\Data"
            ' Drive1 is set from the folder path so that the drive box matches the chosen folder.
            Drive1.Drive = Dir1.Path

            FileMei.Text = "*.txt"
        Else
            If AspFileFlag = 5 Then
                If DefaultDataPath = "" Then Dir1.Path = My.Application.Info.DirectoryPath & "\Data" Else Dir1.Path = DefaultDataPath & "\Data"
                Drive1.Drive = Dir1.Path

                FileMei.Text = "*.txt"
            Else
                If AspFileFlag = 6 Then
                    If DefaultDataPath = "" Then Dir1.Path = My.Application.Info.DirectoryPath & "\Data" Else Dir1.Path = DefaultDataPath & "\Data"
                    Drive1.Drive = Dir1.Path

                    FileMei.Text = "*.txt"
                Else
                    If AspFileFlag = 10 Then
                        ' Function flags use DefaultFuncPath plus "\Func", or the program folder
                        ' plus "\FUNC" when no default is set.
                        If DefaultFuncPath = "" Then Dir1.Path = My.Application.Info.DirectoryPath & "\FUNC" Else Dir1.Path = DefaultFuncPath & "\Func"
                        Drive1.Drive = Dir1.Path

                        FileMei.Text = "*.fnc"
                    Else
                        If AspFileFlag = 101 Then
                            If DefaultFuncPath = "" Then Dir1.Path = My.Application.Info.DirectoryPath & "\FUNC" Else Dir1.Path = DefaultFuncPath & "\Func"
                            Drive1.Drive = Dir1.Path

                            FileMei.Text = "*.fnc"
                        Else
                            If AspFileFlag = 11 Then
                                If DefaultFuncPath = "" Then Dir1.Path = My.Application.Info.DirectoryPath & "\FUNC" Else Dir1.Path = DefaultFuncPath & "\Func"
                                Drive1.Drive = Dir1.Path

                                ' When saving a function, the suggested file name is the current
                                ' name in the editor's FuncName box plus ".fnc". For example, a
                                ' name of "Wave" proposes "Wave.fnc".
                                FileMei.Text = AspFunc.Controls.Item("FuncName").Text & ".fnc"
                            Else
                                If AspFileFlag = 99 Then
                                    ' The report save starts directly in SavePath, with no
                                    ' subfolder added.
                                    Dir1.Path = SavePath
                                    Drive1.Drive = Dir1.Path
                                    FileMei.Text = "*.txt"
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        'ファイル選択画面を表示する
        Me.Show()
        Exit Sub

L0:
        ' Only errors 53 and 76 get their own text; every other error number is shown raw.
        If (Err.Number = 53) Then
            MsgBox("ファイルが見つかりません。", MsgBoxStyle.OKOnly, AppName)
        Else
            If (Err.Number = 76) Then
                MsgBox("パスが見つかりません。" & Chr(13) & Chr(10) & Dir1.Path, MsgBoxStyle.OKOnly, AppName)
            Else
                MsgBox("ファイルエラー #" & Err.Number, MsgBoxStyle.OKOnly, AppName)
            End If
        End If
        Exit Sub

    End Sub
    Private Sub Dir1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dir1.Change
        ' Keeps the file list on the same folder whenever the folder box reports a change,
        ' including changes made by code in DataLoadPattern and Drive1_SelectedIndexChanged.
        File1.Path = Dir1.Path

    End Sub

    Private Sub Dir1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dir1.SelectedIndexChanged
        ' Moves to the highlighted folder only when it differs from the current path, which avoids
        ' reassigning the same path when the selection event repeats.
        If Dir1.Path <> Dir1.DirList(Dir1.DirListIndex) Then
            Dir1.Path = Dir1.DirList(Dir1.DirListIndex)
            File1.Path = Dir1.Path
        End If

    End Sub

    Private Sub Drive1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Drive1.SelectedIndexChanged
        ' Setting the folder box to the drive root moves it to the new drive, and the file list
        ' then follows through Dir1_Change.
        Dir1.Path = Drive1.Drive

    End Sub

    Private Sub File1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles File1.SelectedIndexChanged
        ' Picking a file copies its bare name into FileMei; OK later joins that name onto
        ' Dir1.Path.
        FileMei.Text = File1.FileName

    End Sub

    Private Sub File1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles File1.DoubleClick
        ' A double-click acts exactly as pressing OK with the current folder and FileMei contents.
        OK_Button_Click(OK_Button, New System.EventArgs())
    End Sub
    Private Sub FilePattern_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FilePattern.SelectedIndexChanged
        File1.Pattern = FilePattern.Text

    End Sub

    Private Sub FilePattern_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FilePattern.KeyPress
        Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(eventArgs.KeyChar)
        ' A pattern typed into the box takes effect only on Enter (key code 13); choosing an item
        ' from the list applies at once through FilePattern_SelectedIndexChanged.
        If KeyAscii = 13 Then File1.Pattern = FilePattern.Text

        eventArgs.KeyChar = Microsoft.VisualBasic.Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub RegFile2_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        DataLoadPattern()
        ' Disabled while the dialog has focus; RegFile2_FormClosed turns both forms back on.
        AspFit2.Enabled = False
        Mout.Enabled = False
    End Sub

    Private Sub RegFile2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Flags 0, 5, 6 and 99 offer "*.txt" then "*.*", and 10, 11 and 101 offer "*.fnc" then
        ' "*.*". Any other flag leaves the list empty.
        If (AspFileFlag = 0 Or AspFileFlag = 99) Then
            FilePattern.Items.Add("*.txt")
            FilePattern.Items.Add("*.*")
        Else
            If (AspFileFlag = 5 Or AspFileFlag = 6) Then
                FilePattern.Items.Add("*.txt")
                FilePattern.Items.Add("*.*")
            Else
                If (AspFileFlag = 10 Or AspFileFlag = 11 Or AspFileFlag = 101) Then
                    FilePattern.Items.Add("*.fnc")
                    FilePattern.Items.Add("*.*")
                Else
                End If
            End If
        End If

        DataLoadPattern()

    End Sub
    Private Sub RegFile2_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        AspFit2.Enabled = True
        Mout.Enabled = True

    End Sub

    ''' <summary>
    ''' Completes the dialog for the current AspFileFlag. It builds the full path, dispatches to the
    ''' read or write branch for that flag, then closes the form and refreshes the graph form where
    ''' needed. Every file operation uses file number 9, and any runtime error jumps to L0, which
    ''' closes number 9 before reporting.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK_Button.Click
        Dim strMess As String
        Dim UcaseAspDataFile, UcaseTextFileListBox As String
        Dim Xmess(8) As Object

        Dim kazu, N As Short
        Dim Msgrtn As Short
        Dim NOBStemp As Short
        Dim Asp_Titletemp As String
        Dim AspD3datatemp As Short
        Dim Temporary As String
        Dim Result As Short
        Dim j, i, kskstp, NOBSmax As Short
        Dim kskFlag As Object
        Dim strFuncTmp As String
        Dim AspKeiVal As Object

        Dim D3functemp As Short
        Dim guidevarstemp As String
        Dim guidevars2temp As String
        Dim huncdeftemp As String
        Dim Stdfunctemp As String
        Dim tempbuff As String = ""
        Dim SampNbrBuf As Short
        Dim CalcNbr As Integer

        On Error GoTo L0

        'パス+ファイル+ファイル空間名称の設定
        If Microsoft.VisualBasic.Right(Dir1.Path, 1) = "\" Then
            If AspFileFlag = 0 Then
                AspDataFile = Dir1.Path & FileMei.Text
            Else
                If AspFileFlag = 5 Then
                    AspDataFile = Dir1.Path & FileMei.Text
                Else
                    If AspFileFlag = 6 Then
                        AspDataFile = Dir1.Path & FileMei.Text
                    Else
                        If AspFileFlag = 10 Or AspFileFlag = 101 Then
                            AspFuncFile = Dir1.Path & FileMei.Text
                        Else
                            If AspFileFlag = 11 Then
                                AspFuncFile = Dir1.Path & FileMei.Text
                            Else
                                If AspFileFlag = 99 Then
                                    AspSolFile = Dir1.Path & FileMei.Text
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Else
            If AspFileFlag = 0 Then
                AspDataFile = Dir1.Path & "\" & FileMei.Text
            Else
                If AspFileFlag = 5 Then
                    AspDataFile = Dir1.Path & "\" & FileMei.Text
                Else
                    If AspFileFlag = 6 Then
                        AspDataFile = Dir1.Path & "\" & FileMei.Text
                    Else
                        If AspFileFlag = 10 Or AspFileFlag = 101 Then
                            AspFuncFile = Dir1.Path & "\" & FileMei.Text
                        Else
                            If AspFileFlag = 11 Then
                                AspFuncFile = Dir1.Path & "\" & FileMei.Text
                            Else
                                If AspFileFlag = 99 Then
                                    AspSolFile = Dir1.Path & "\" & FileMei.Text
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The bare name is kept so the tutorial checks below can compare it against the sample
        ' file names. Those comparisons are exact, including case.
        UcaseTextFileListBox = FileMei.Text
        ' AspFileDir remembers the chosen folder. AspFilePath mirrors whichever of the three paths
        ' the flag just set, and the function branches later show it in the UI.
        AspFileDir = Dir1.Path

        If AspFileFlag = 0 Then
            AspFilePath = AspDataFile
        Else
            If AspFileFlag = 5 Then
                AspFilePath = AspDataFile
            Else
                If AspFileFlag = 6 Then
                    AspFilePath = AspDataFile
                Else
                    If AspFileFlag = 10 Or AspFileFlag = 101 Then
                        AspFilePath = AspFuncFile
                    Else
                        If AspFileFlag = 11 Then
                            AspFilePath = AspFuncFile
                        Else
                            If AspFileFlag = 99 Then
                                AspFilePath = AspSolFile
                            End If
                        End If
                    End If
                End If
            End If
        End If


        'AspDataFile または AspFuncFile の場合、ファイル読み込みを行う
        If AspFileFlag = 0 Then
            '#### 測定データの読み込みと書き出しパラメータの設定 ####

            If (TutorialFlag <> 0) Then
                ' In tutorial mode, each sample file name maps to a code in SampNbr. For example,
                ' "_Plane5steps.txt" gives 50. Any other name gives 0.
                SampNbr = 0
                If (UcaseTextFileListBox = "_Asp104steps.csv") Then
                    SampNbr = 104
                Else
                    If (UcaseTextFileListBox = "_Asp104steps.txt") Then
                        SampNbr = 105
                    Else
                        If (UcaseTextFileListBox = "_Asp100steps_Diff.txt") Then
                            SampNbr = 100
                        Else
                            If (UcaseTextFileListBox = "_Conrady10steps.txt") Then
                                SampNbr = 10
                            Else
                                If (UcaseTextFileListBox = "_Gompertz30steps.txt") Then
                                    SampNbr = 30
                                Else
                                    If (UcaseTextFileListBox = "_Plane5steps.txt") Then
                                        SampNbr = 50
                                    Else
                                        If (UcaseTextFileListBox = "_Plane5steps_Diff.txt") Then
                                            SampNbr = 51
                                        Else
                                            If (UcaseTextFileListBox = "_WaveFront27steps.txt") Then
                                                SampNbr = 27
                                            Else
                                                If (UcaseTextFileListBox = "_Asp2-25steps.txt") Then
                                                    SampNbr = 25
                                                Else
                                                    If (UcaseTextFileListBox = "_Asp49steps.txt") Then
                                                        SampNbr = 49
                                                    Else
                                                        SampNbr = 0
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Data file layout: a title line, then the dimension (1 for a curve, 2 for a surface),
            ' then the count N, then N records of x,y or x,xb,y. Input reads the next delimited
            ' field and converts it to the variable's type.
            Dim buff As String = ""
            Dim tmpD3data As Short = 0
            Dim tmpNOBS As Integer = 0
            Dim tmpXdata(1024) As Double
            Dim tmpYdata(1024) As Double
            ' The title line is read whole, so it may contain commas; it becomes Asp_Title only
            ' after every check has passed.
            FileOpen(9, AspDataFile, OpenMode.Input)
            buff = LineInput(9)
            If TutorialFlag <> 0 Then
                If SampNbr = 104 And buff = "Asp104steps_CSV" Then
                ElseIf SampNbr = 105 And buff = "Asp104steps_Txt" Then
                ElseIf SampNbr = 100 And buff = "Asp100steps_Diff" Then
                ElseIf SampNbr = 10 And buff = "Conrady10steps" Then
                ElseIf SampNbr = 30 And buff = "Gompertz30steps" Then
                ElseIf SampNbr = 50 And buff = "Plane5steps" Then
                ElseIf SampNbr = 51 And buff = "Plane5steps_Diff" Then
                ElseIf SampNbr = 27 And buff = "WaveFront27steps" Then
                ElseIf SampNbr = 25 And buff = "Asp2-25steps" Then
                ElseIf SampNbr = 49 And buff = "Asp49steps" Then
                Else
                End If
            End If

            ' A non-numeric dimension field raises error 13, which L0 reports as a type mismatch.
            Input(9, tmpD3data)
            ' The dimension is checked against the loaded function only in spline mode. A curve
            ' function (1) rejects non-curve data, and a surface function (2) rejects non-surface
            ' data. Any other AspD3func value lets the file through.
            If AspSplineMode = 1 And tmpD3data <> AspD3func Then
                If AspD3func = 1 Then
                    If tmpD3data <> 1 Then
                        FileClose(9)
                        strMess = "基板関数が曲線用ですがデータが曲線（一次元）用ではありません。"
                        MsgBox(strMess, MsgBoxStyle.OKOnly, AppName)
                        Exit Sub
                    End If
                Else
                    If AspD3func = 2 Then
                        If tmpD3data <> 2 Then
                            FileClose(9)
                            strMess = "基板関数が曲面用ですがデータが曲面（二次元）用ではありません。"
                            MsgBox(strMess, MsgBoxStyle.OKOnly, AppName)
                            Exit Sub
                        End If
                    End If
                End If
            End If
            Input(9, tmpNOBS)

            ' In tutorial mode a listed sample is accepted only with its own count; for example,
            ' code 50 requires N = 5. Any other file must stay within DemoLimDataNbr1 for curves
            ' or DemoLimDataNbr2 for surfaces, or it is rejected with its count shown.
            If TutorialFlag <> 0 Then
                If SampNbr = 104 And tmpNOBS = 104 Then
                ElseIf SampNbr = 105 And tmpNOBS = 104 Then
                ElseIf SampNbr = 100 And tmpNOBS = 100 Then
                ElseIf SampNbr = 10 And tmpNOBS = 10 Then
                ElseIf SampNbr = 30 And tmpNOBS = 30 Then
                ElseIf SampNbr = 50 And tmpNOBS = 5 Then
                ElseIf SampNbr = 51 And tmpNOBS = 5 Then
                ElseIf SampNbr = 27 And tmpNOBS = 27 Then
                ElseIf SampNbr = 25 And tmpNOBS = 25 Then
                ElseIf SampNbr = 49 And tmpNOBS = 49 Then
                Else
                    If (tmpD3data = 1) And (tmpNOBS <= DemoLimDataNbr1) Then
                    ElseIf (tmpD3data = 2) And (tmpNOBS <= DemoLimDataNbr2) Then
                    Else
                        FileClose(9)
                        strMess = "Lite版所定のデータではありません。"
                        strMess = strMess & "Nbr.Data = " & CStr(tmpNOBS)
                        MsgBox(strMess, MsgBoxStyle.OKOnly, AppName)
                        Exit Sub
                    End If
                End If
            End If

            ' The count must lie in 3..1024 so that indices 1..N fit the 1024-bound arrays. This
            ' check comes after the tutorial limit check.
            If ((tmpNOBS < 3) Or (tmpNOBS > 1024)) Then
                MsgBox("データ数が適切ではありません" & vbCrLf & " （3 <= N <= 1024） が必要です" & vbCrLf & "あるいはデータが適切ではありません", MsgBoxStyle.OKOnly, AppName)
                FileClose(9)
                Exit Sub
            End If

            ' NDPstat becomes the first index whose |y| is below 1e10, and NDPend the last such
            ' index after it. For y = 1e12, 5, 7, 1e12 this gives NDPstat = 2 and NDPend = 3. With
            ' only one valid point, NDPend stays 0.
            NDPstat = 0
            NDPend = 0

            For kazu = 1 To tmpNOBS
                If (tmpD3data = 1) Then
                    ' Curve records are held in local arrays and copied to the shared arrays
                    ' only after every check has passed.
                    Input(9, tmpXdata(kazu))
                    Input(9, tmpYdata(kazu))

                    If (kazu > 1) Then
                        ' x must rise strictly, so a repeated value is rejected too. For example,
                        ' with x = 1.0, 2.0, 2.0 the load stops at the third record.
                        If (tmpXdata(kazu) <= tmpXdata(kazu - 1)) Then
                            MsgBox("xデータが単調増加になっていません", MsgBoxStyle.OKOnly, AppName)
                            FileClose(9)
                            Exit Sub
                        End If
                    End If
                    If ((NDPstat = 0) And (System.Math.Abs(tmpYdata(kazu)) < 1.0E+10)) Then
                        NDPstat = kazu
                    Else
                        If ((NDPstat > 0) And (System.Math.Abs(tmpYdata(kazu)) < 1.0E+10)) Then
                            NDPend = kazu
                        End If
                    End If
                Else
                    If (tmpD3data = 2) Then
                        ' Surface records go straight into the shared Xdata, Xdatb and Ydata
                        ' arrays, unlike curve records.
                        Input(9, Xdata(kazu))
                        Input(9, Xdatb(kazu))
                        Input(9, Ydata(kazu))

                        If ((NDPstat = 0) And (System.Math.Abs(Ydata(kazu)) < 1.0E+10)) Then
                            NDPstat = kazu
                        Else
                            If ((NDPstat > 0) And (System.Math.Abs(Ydata(kazu)) < 1.0E+10)) Then
                                NDPend = kazu
                            End If
                        End If
                    End If
                End If
            Next kazu

            FileClose(9)

            ' The surface checks run after the file is closed and receive the new count. A nonzero
            ' return from either one abandons the load before NOBS and the other globals are
            ' changed.
            If (tmpD3data = 2) Then
                Msgrtn = CheckDoubleValue(tmpNOBS)
                If Msgrtn <> 0 Then
                    FileClose(9)
                    Exit Sub
                End If
                Msgrtn = D3DataCheck(tmpNOBS) 'データの正方性チェック
                If Msgrtn <> 0 Then
                    FileClose(9)
                    Exit Sub
                End If
            End If

            If (tmpD3data = 1) Then
                ' Only indices 1..N are copied, so entries above N keep whatever an earlier load
                ' left there.
                For kazu = 1 To tmpNOBS
                    Xdata(kazu) = tmpXdata(kazu)
                    Ydata(kazu) = tmpYdata(kazu)
                Next kazu
            End If

            ' The title, dimension and count are committed only here, after every rejection path
            ' has already exited.
            Asp_Title = buff
            AspD3data = tmpD3data
            NOBS = tmpNOBS

            ' The step range boxes are editable only for curve data.
            If (AspD3data = 1) Then
                AspFit2.Controls.Item("StepS").Enabled = True
                AspFit2.Controls.Item("StepE").Enabled = True
            Else
                If (AspD3data = 2) Then
                    AspFit2.Controls.Item("StepS").Enabled = False
                    AspFit2.Controls.Item("StepE").Enabled = False
                End If
            End If
            'Display NDPstat
            AspExtLV = NDPstat
            AspExtUV = NDPend

            AspFit2.Controls.Item("FileFullPath").Text = AspDataFile
            AspFit2.Controls.Item("DataName").Text = Asp_Title
            Xmess(0) = NDPstat
            ' "####0" gives the bare integer and "@@@@@" right-aligns it to five characters. For
            ' example, 12 becomes "   12".
            Xmess(0) = VB6.Format(Xmess(0), "####0")
            Xmess(0) = VB6.Format(Xmess(0), "@@@@@")
            AspFit2.Controls.Item("StepS").Text = Xmess(0)

            ' The initial fitting range equals the valid-value range found above.
            AspStepSV = NDPstat
            Xmess(0) = NDPend
            Xmess(0) = VB6.Format(Xmess(0), "####0")
            Xmess(0) = VB6.Format(Xmess(0), "@@@@@")
            AspFit2.Controls.Item("StepE").Text = Xmess(0)

            AspStepEV = NDPend
            ' ZahyoFlag is reset to 0 on every successful data load.
            ZahyoFlag = 0


        ElseIf AspFileFlag = 5 Then

        ElseIf AspFileFlag = 6 Then

            '測定データの書き出し
            '保存しようとする関数名を調べる
            'データファイル名の欄に書き込むようになってます2005.1.7
            '保存しようとするデータファイル名と同じ名前のファイル名があるか調べる

            UcaseAspDataFile = UCase(AspDataFile)
            ' Every entry in the file list is compared, as a full uppercase path, with the target
            ' path, so names that differ only in case count as the same file. With an empty list
            ' no prompt appears.
            kazu = File1.Items.Count
            For N = 0 To kazu - 1
                UcaseTextFileListBox = UCase(Dir1.Path & If(Microsoft.VisualBasic.Right(Dir1.Path, 1) = "\", "", "\") & File1.Items(N))
                If UcaseAspDataFile = UcaseTextFileListBox Then
                    Temporary = CStr(MsgBox("同じ名前のファイルがあります。" & vbLf & "上書きしていいですか", MsgBoxStyle.OKCancel + MsgBoxStyle.Exclamation, Nothing))

                    ' Cancel returns focus to the name box and keeps the dialog open for another
                    ' choice.
                    If Temporary = MsgBoxResult.Cancel Then
                        FileMei.Focus()
                        Exit Sub
                    End If
                End If
            Next N
            ' WriteDataFile runs with AspDataFile already set to the chosen path.
            Call WriteDataFile()


        ElseIf AspFileFlag = 10 Or AspFileFlag = 101 Then

            '#### 関数定義の読み込み #####

            huncdeftemp = ""
            D3functemp = 0
            guidevarstemp = ""
            guidevars2temp = ""
            Stdfunctemp = ""
            ' Function file layout: a title line, then the dimension, then the variable name, then
            ' a second variable name only when the dimension is 2, then the function text in the
            ' remaining fields.
            FileOpen(9, AspFuncFile, OpenMode.Input)
            If TutorialFlag <> 0 Then
                SampNbrBuf = 0
                ' In tutorial mode, sample function file names map to codes in SampNbrBuf. For
                ' example, "_Conrady.fnc" gives 505. Unlisted names give 0.
                If UcaseTextFileListBox = "_円錐曲線_10次.fnc" Then
                    SampNbrBuf = 501
                Else
                    If UcaseTextFileListBox = "_Conrady.fnc" Then
                        SampNbrBuf = 505
                    Else
                        If UcaseTextFileListBox = "_ゴンペルツ曲線.fnc" Then
                            SampNbrBuf = 510
                        Else
                            If UcaseTextFileListBox = "_波面.fnc" Then
                                SampNbrBuf = 530
                            Else
                                If UcaseTextFileListBox = "_アナモフィック非球面.fnc" Then
                                    SampNbrBuf = 531
                                Else
                                    If UcaseTextFileListBox = "_円錐曲線_SPL.fnc" Then
                                        SampNbrBuf = 551
                                    Else
                                        If UcaseTextFileListBox = "_Conrady_SPL.fnc" Then
                                            SampNbrBuf = 555
                                        Else
                                            If UcaseTextFileListBox = "_ゴンペルツ曲線_SPL.fnc" Then
                                                SampNbrBuf = 560
                                            Else
                                                If UcaseTextFileListBox = "_波面_SPL.fnc" Then
                                                    SampNbrBuf = 580
                                                Else
                                                    If UcaseTextFileListBox = "_アナモフィック非球面_SPL.fnc" Then
                                                        SampNbrBuf = 581
                                                    Else
                                                        If UcaseTextFileListBox = "_平面_SPL.fnc" Then
                                                            SampNbrBuf = 582
                                                        Else
                                                            SampNbrBuf = 0
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            huncdeftemp = LineInput(9)
            If TutorialFlag <> 0 Then
                If SampNbrBuf = 501 And huncdeftemp = "円錐曲線_10次" Then
                ElseIf SampNbrBuf = 505 And huncdeftemp = "Conradyの式" Then
                ElseIf SampNbrBuf = 510 And huncdeftemp = "ゴンペルツ曲線" Then
                ElseIf SampNbrBuf = 530 And huncdeftemp = "波面サンプル" Then
                ElseIf SampNbrBuf = 531 And huncdeftemp = "アナモフィック非球面" Then
                ElseIf SampNbrBuf = 551 And huncdeftemp = "円錐曲線_SPL" Then
                ElseIf SampNbrBuf = 555 And huncdeftemp = "Conradyの式_SPL" Then
                ElseIf SampNbrBuf = 560 And huncdeftemp = "ゴンペルツ曲線_SPL" Then
                ElseIf SampNbrBuf = 580 And huncdeftemp = "波面サンプル_SPL" Then
                ElseIf SampNbrBuf = 581 And huncdeftemp = "アナモフィック非球面_SPL" Then
                ElseIf SampNbrBuf = 582 And huncdeftemp = "平面_SPL" Then
                Else
                End If
            End If

            ' The dimension check runs only when loading a substrate function (flag 10) in spline
            ' mode. It rejects a function whose dimension disagrees with data already loaded as
            ' curve (1) or surface (2).
            Input(9, D3functemp)
            If AspFileFlag = 10 Then
                If AspSplineMode = 1 And D3functemp <> AspD3data Then
                    If AspD3data = 1 Then
                        If D3functemp <> 1 Then
                            FileClose(9)
                            strMess = "データが曲線用ですが基板関数が曲線（一次元）用ではありません。"
                            MsgBox(strMess, MsgBoxStyle.OKOnly, AppName)
                            Exit Sub
                        End If
                    Else
                        If AspD3data = 2 Then
                            If D3functemp <> 2 Then
                                FileClose(9)
                                strMess = "データが曲面用ですが基板関数が曲面（二次元）用ではありません。"
                                MsgBox(strMess, MsgBoxStyle.OKOnly, AppName)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
            Input(9, guidevarstemp)
            ' The second variable is read only for surface functions. For curves it stays empty,
            ' and the rest of the file is read as function text.
            If D3functemp = 2 Then
                Input(9, guidevars2temp)
            End If

            If TutorialFlag <> 0 Then
                If SampNbrBuf = 501 And guidevarstemp = "r" Then
                ElseIf SampNbrBuf = 505 And guidevarstemp = "v" Then
                ElseIf SampNbrBuf = 510 And guidevarstemp = "x" Then
                ElseIf SampNbrBuf = 530 And guidevarstemp = "x" And guidevars2temp = "z" Then
                ElseIf SampNbrBuf = 531 And guidevarstemp = "x" And guidevars2temp = "y" Then
                ElseIf SampNbrBuf = 551 And guidevarstemp = "r" Then
                ElseIf SampNbrBuf = 555 And guidevarstemp = "v" Then
                ElseIf SampNbrBuf = 560 And guidevarstemp = "x" Then
                ElseIf SampNbrBuf = 580 And guidevarstemp = "x" And guidevars2temp = "z" Then
                ElseIf SampNbrBuf = 581 And guidevarstemp = "x" And guidevars2temp = "y" Then
                ElseIf SampNbrBuf = 582 And guidevarstemp = "x1" And guidevars2temp = "x2" Then
                Else
                End If
            End If
            Stdfunctemp = ""
            ' Every remaining field is appended with nothing in between, until end of file.
            Do While (EOF(9) <> True)
                Input(9, tempbuff)
                Stdfunctemp = Stdfunctemp & tempbuff
            Loop
            FileClose(9)

            ' A file that holds only the header, with no function text, is rejected, and the
            ' globals keep their earlier contents.
            If (Stdfunctemp = "") Then
                FileClose(9)
                MsgBox("近似関数の定義がありません。", MsgBoxStyle.OKOnly, AppName)
                Exit Sub
            End If

            ' The globals take the new definition first. For flag 10, they are cleared again if
            ' parsing with GenerateRevPoland leaves NPARM above zero.
            AspFuncTitle = huncdeftemp
            AspD3func = D3functemp
            AspFuncVar = guidevarstemp
            AspFuncVar2 = guidevars2temp
            AspStdIn = Stdfunctemp

            If AspFileFlag = 10 Then
                Call RevPoland.GenerateRevPoland()
                ' NPARM above zero means the expression still contains fitting parameters. Spline
                ' interpolation needs a function whose coefficients are all constants, so the
                ' definition is rejected and NPARM reset to 0.
                If (NPARM > 0) Then
                    AspFuncTitle = ""
                    AspD3func = 0
                    AspFuncVar = ""
                    AspFuncVar2 = ""
                    AspStdIn = ""
                    NPARM = 0
                    strMess = "スプライン補間では、関数式の係数は定数でなければなりません。"
                    MsgBox(strMess, MsgBoxStyle.OKOnly, AppName)
                    Exit Sub
                End If
            End If

            'AspFileFlag によって折り返す
            If AspFileFlag = 10 Then

                AspFuncTitle = huncdeftemp
                AspD3func = D3functemp
                AspFuncVar = guidevarstemp
                AspFuncVar2 = guidevars2temp
                AspStdIn = Stdfunctemp

                AspFit2.Controls.Item("FuncFullPath").Text = AspFilePath
                If AspD3func = 1 Then
                    ' The label shows the variables. For example, variable "r" gives "F(r)=", and
                    ' surface variables "x" and "y" give "F(x,y)=".
                    AspFit2.Controls.Item("FuncLabel").Text = "F(" & AspFuncVar & ")="
                Else
                    If AspD3func = 2 Then
                        AspFit2.Controls.Item("FuncLabel").Text = "F(" & AspFuncVar & "," & AspFuncVar2 & ")="
                    End If
                End If
                AspFit2.Controls.Item("FxBox").Text = AspStdIn

                AspFit2.Controls.Item("FxVar").Text = AspFuncVar
                If AspD3func = 1 Then
                    AspFit2.Controls.Item("FxVar2").Visible = False
                Else
                    If AspD3func = 2 Then
                        AspFit2.Controls.Item("FxVar2").Text = AspFuncVar2
                        AspFit2.Controls.Item("FxVar2").Visible = True
                    End If
                End If
                AspFit2.Controls.Item("FxName").Text = AspFuncTitle

            ElseIf (AspFileFlag = 101) Then

                ' For flag 101 the definition goes into the function editor form, whose caption
                ' shows the file path.
                AspFunc.Text = "近似関数の定義・編集 [" + AspFilePath + "]"
                AspFunc.Controls.Item("FuncDef").Text = AspStdIn
                AspFunc.Controls.Item("VarName").Text = AspFuncVar
                If AspD3func = 1 Then
                    AspFunc.Controls.Item("VarName2").Visible = False
                Else
                    If AspD3func = 2 Then
                        AspFunc.Controls.Item("VarName2").Text = AspFuncVar2
                        AspFunc.Controls.Item("VarName2").Visible = True
                    End If
                End If

                AspFunc.Controls.Item("FuncName").Text = AspFuncTitle
            End If

            If AspFileFlag = 10 Then
                ' Only a substrate function load re-enables the main forms here; FormClosed
                ' enables them for every flag.
                AspFit2.Enabled = True
                Mout.Enabled = True
            End If

        ElseIf AspFileFlag = 11 Then

            'ファイルオープン。
            FileOpen(9, AspFuncFile, OpenMode.Output)
            PrintLine(9, AspFuncTitle)
            PrintLine(9, AspD3func)
            PrintLine(9, AspFuncVar)
            If AspD3func = 2 Then
                PrintLine(9, AspFuncVar2)
            End If
            PrintLine(9, AspStdIn)
            FileClose(9)

        ElseIf AspFileFlag = 99 Then

            'ファイルオープン。
            FileOpen(9, AspSolFile, OpenMode.Output)

            strMess = "データ識別名：" & Asp_Title
            PrintLine(9, strMess)

            strMess = "フィッティング対象区間：" & Str(AspStepSV) & "-" & Str(AspStepEV) & "（全区間 " & Str(1) & "-" & Str(NOBS) & "）"
            PrintLine(9, strMess)

            strMess = "関数識別名：" & AspFuncTitle
            PrintLine(9, strMess)


            ' One line per coefficient, from 1 to NPARM, written in scientific format; with NPARM
            ' = 0 no coefficient lines appear.
            For kazu = 1 To NPARM
                AspKeiVal = VB6.Format(AspTheta(kazu), "scientific")
                PrintLine(9, AspKeiLabel(kazu) & "      " & AspKeiVal)
            Next kazu

            strMess = "----------"
            PrintLine(9, strMess)

            ' Print writes without a line break and PrintLine ends the line, so each header or row
            ' builds up field by field on one line.
            strMess = "    i"
            Print(9, strMess)

            ' Curve reports add a column of initial values; surface reports add the second x
            ' column instead.
            If (AspD3data = 1) Then
                strMess = "          " & AspFuncVar & "      "
                Print(9, strMess)
                strMess = "      F測定値 "
                Print(9, strMess)
                strMess = "      F初期値 "
                Print(9, strMess)
                strMess = "      F関数値 "
                Print(9, strMess)
                strMess = "       F近似誤差 "
                PrintLine(9, strMess)
            Else
                If (AspD3data = 2) Then
                    strMess = "          " & AspFuncVar & "      "
                    Print(9, strMess)
                    strMess = "       " & AspFuncVar2 & "     "
                    Print(9, strMess)
                    strMess = "    F測定値         F関数値   F近似誤差"
                    PrintLine(9, strMess)
                End If
            End If

            ' Rows cover every point from 1 to NOBS, not just the fitting range.
            For kskstp = 1 To NOBS
                strMess = VB6.Format(kskstp, "####0")

                strMess = VB6.Format(kskstp, "@@@@@")
                Print(9, strMess)
                ' Values of magnitude 1e8 or more use exponent format and smaller ones use five
                ' fixed decimals. "@@@@@@@@@@@@@@@" then right-aligns each value in a 15-character
                ' column.
                If (System.Math.Abs(Xdata(kskstp)) >= 1.0E+08) Then
                    strMess = VB6.Format(Xdata(kskstp), "0.000000E+00")
                Else
                    strMess = VB6.Format(Xdata(kskstp), "########0.00000")
                End If
                strMess = VB6.Format(strMess, "@@@@@@@@@@@@@@@")
                Print(9, strMess)

                If (AspD3data = 2) Then
                    If (System.Math.Abs(Xdatb(kskstp)) >= 1.0E+08) Then
                        strMess = VB6.Format(Xdatb(kskstp), "0.000000E+00")
                    Else
                        strMess = VB6.Format(Xdatb(kskstp), "########0.00000")
                    End If
                    strMess = VB6.Format(strMess, "@@@@@@@@@@@@@@@")
                    Print(9, strMess)
                End If

                If (System.Math.Abs(Ydata(kskstp)) >= 1.0E+08) Then
                    strMess = VB6.Format(Ydata(kskstp), "0.000000E+00")
                Else
                    strMess = VB6.Format(Ydata(kskstp), "########0.00000")
                End If

                strMess = VB6.Format(strMess, "@@@@@@@@@@@@@@@")


                Print(9, strMess)

                ' One-variable data has the column of initial values after the measured one.
                If (AspD3data = 1) Then
                    If (System.Math.Abs(YdataIni(kskstp)) >= 1.0E+08) Then
                        strMess = VB6.Format(YdataIni(kskstp), "0.000000E+00")
                    Else
                        strMess = VB6.Format(YdataIni(kskstp), "########0.00000")
                    End If
                    strMess = VB6.Format(strMess, "@@@@@@@@@@@@@@@")
                    Print(9, strMess)
                End If

                If (System.Math.Abs(YdataSol(kskstp)) >= 1.0E+08) Then
                    strMess = VB6.Format(YdataSol(kskstp), "0.000000E+00")
                Else
                    strMess = VB6.Format(YdataSol(kskstp), "########0.00000")
                End If

                strMess = VB6.Format(strMess, "@@@@@@@@@@@@@@@")
                Print(9, strMess)

                ' The error column is filled only between AspExtLV and AspExtUV; rows outside that
                ' range print "--".
                If ((kskstp < AspExtLV) Or (AspExtUV < kskstp)) Then
                    strMess = "      --       "
                Else
                    ' The error is the fitted value minus the measured one. For example, fitted
                    ' 1.25 and measured 1.0 give 0.25, printed as "0.25000" right-aligned to 15
                    ' characters.
                    strMess = YdataSol(kskstp) - Ydata(kskstp)
                    If (System.Math.Abs(CDbl(strMess)) >= 1.0E+08) Then
                        strMess = VB6.Format(strMess, "0.000000E+00")
                    Else
                        strMess = VB6.Format(strMess, "########0.00000")
                    End If
                End If

                strMess = VB6.Format(strMess, "@@@@@@@@@@@@@@@")
                PrintLine(9, strMess)
            Next kskstp

            FileClose(9)
        End If

' Every branch that finishes without an early exit arrives here. Closing the form triggers
' FormClosed, and the code below still runs afterwards to refresh the graph.
L5:
        Me.Close()

        ' New data marks the function as not yet fitted and resets the plot conversion. Hiding and
        ' showing AspG makes it redraw with the new data.
        If AspFileFlag = 0 Then
            '// 新しい測定データがロードされた  
            DataFuncRenewed = 1 '// 関数はフィットしていない
            AspPlotFlag = 0 '// データ変換のリセット
            AspPNswitch = 0 'ごまかし手段 1.1.4
            AspG.Hide()
            AspG.Show()

        ElseIf AspFileFlag = 1 Then
            'No Action 2005.2.18
        Else
            If AspFileFlag = 10 Then
                ' A reloaded substrate function triggers the same refresh only when AspPlotFlag is
                ' zero or positive, and marks the state with DataFuncRenewed = 2.
                If (0 <= AspPlotFlag) Then
                    DataFuncRenewed = 2 '// Function reloadedその 2005.12.14
                    AspPlotFlag = 0 '// データ変換のリセット
                    AspPNswitch = 0 'ごまかし手段 1.1.4
                    AspG.Hide()
                    AspG.Show()
                End If
            Else
                If (AspFileFlag = 11) Then
                    'No Action 2005.2.18
                End If
            End If
        End If

L6:
        Me.Close()
        Exit Sub

L0:
        ' File number 9 is closed first so that a read or write that fails midway does not leave
        ' it open for the next attempt.
        FileClose(9)

        If Err.Number = 13 Then
            MsgBox("型が一致しません", MsgBoxStyle.OKOnly, AppName)
        Else
            If (Err.Number = 5) Then
                MsgBox("プロシージャの呼び出し、または引数が不正です。", MsgBoxStyle.OKOnly, AppName)
            Else
                If (Err.Number = 55) Then
                    MsgBox("ファイルはすでに開かれています。", MsgBoxStyle.OKOnly, AppName)
                Else
                    If (Err.Number = 52) Then
                        MsgBox("ファイル名または番号が不正です。", MsgBoxStyle.OKOnly, AppName)
                    Else
                        If (Err.Number = 53) Then
                            MsgBox("ファイルが見つかりません。", MsgBoxStyle.OKOnly, AppName)
                        Else
                            ' Error 62 means the input ran past the end of the file, for example
                            ' when a data file holds fewer records than its count field states.
                            If (Err.Number = 62) Then
                                MsgBox("ファイルにデータが足りません。", MsgBoxStyle.OKOnly, AppName)
                            Else
                                If (Err.Number = 75) Then
                                    MsgBox("パス名が無効です。", MsgBoxStyle.OKOnly, AppName)
                                Else
                                    If (Err.Number = 76) Then
                                        MsgBox("パスが見つかりません。", MsgBoxStyle.OKOnly, AppName)
                                    Else
                                        MsgBox("ファイルエラー" & Err.Number, MsgBoxStyle.OKOnly, AppName)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Exit Sub

    End Sub
    Private Sub AspOneF(ByRef Moji As Object, ByRef startx As Object, ByRef Haba As Object, ByRef cont As Object)
        'Only one character
        Dim rtnstr As String
        Dim mjswitch As Short
        Dim g As System.Drawing.Graphics
        Dim fnt As System.Drawing.Font
        Dim bsh As System.Drawing.SolidBrush
        Dim rsz As System.Drawing.SizeF
        Dim Width As Double

        g = AspH.CreateGraphics
        fnt = New System.Drawing.Font("MS 明朝", 10, FontStyle.Regular)
        bsh = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        rsz = New System.Drawing.SizeF()
        rsz = g.MeasureString(Moji, fnt)
        Width = rsz.Width
        If startx = 0 Then

        End If
        If cont = 1 Then

        End If

    End Sub
End Class
