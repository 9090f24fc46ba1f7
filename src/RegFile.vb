' Acts as a file dialog for the fitting program, with its mode set by the global AspFileFlag
' before the form opens: measured data is read (0), data is written through WriteDataFile (6), a
' function definition is read (10, 101) or written (11), and a fitted-solution report is written
' (99). Load fills the pattern list and DataLoadPattern sets the caption, start folder and default
' pattern. The drive, folder, pattern and file lists then keep one another in step through their
' change handlers. OK, or a double-click on a file, joins the folder and name into the mode's
' global path, reads or writes that file on unit 9, pushes the results into the AspFit form's
' controls and closes the dialog, while the AspFit and Mout forms stay disabled until it closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Compatibility

Friend Class RegFile
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cancel leaves every path and fit global as it was; closing only runs FormClosed, which
    ''' re-enables the other forms.
    ''' </summary>
    Private Sub Cancell_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancell_Button.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Sets the caption from AspFileFlag, enables the pickers and selects the first pattern, so
    ''' Load must have filled the list first. It then points the folder list at the mode's default:
    ''' Data under DefaultDataPath for data modes, FUNC under DefaultFuncPath for function modes,
    ''' the program folder when that default is empty, and SavePath for mode 99.
    ''' </summary>
    Private Sub DataLoadPattern()

        ' Any error while setting the pattern, folder or drive jumps to L1, which reports it and
        ' skips Me.Show.
        On Error GoTo L1

        If AspFileFlag = 0 Then

            Me.Text = "測定データファイルを開く"

        ElseIf AspFileFlag = 99 Then

            Me.Text = "近似解のファイル保存"

        ElseIf AspFileFlag = 5 Then

            Me.Text = "測定データファイルを開く"

        ElseIf AspFileFlag = 6 Then

            Me.Text = "測定データファイルの保存"

        ElseIf AspFileFlag = 10 Then

            Me.Text = "近似関数のファイルを開く"

        ElseIf AspFileFlag = 101 Then

            Me.Text = "関数定義のファイルを開く"

        ElseIf AspFileFlag = 11 Then

            Me.Text = "関数定義のファイル保存"

        End If

        Drive1.Enabled = True

        Dir1.Enabled = True

        FilePattern.Enabled = True

        File1.Enabled = True

        FileMei.Enabled = True

        ' Item 0 is the mode's own extension because Load adds it first, and File1 is filtered by
        ' it.
        FilePattern.Text = Compatibility.VB6.GetItemString(FilePattern, 0)

        File1.Pattern = FilePattern.Text

        ' Cleared here so mode 11 opens with an empty name; the other listed modes then put a
        ' wildcard in the box.
        FileMei.Text = ""

        If AspFileFlag = 0 Then

            If DefaultDataPath = "" Then
                ' Example: with DefaultDataPath empty and the program in C:\App, the list opens at
                ' C:\App\Data.
                Dir1.Path = My.Application.Info.DirectoryPath & "\Data"
            Else
                Dir1.Path = DefaultDataPath & "\Data"
            End If

            ' Keeps the drive list on the drive of the chosen folder.
            Drive1.Drive = Dir1.Path

            FileMei.Text = "*.txt"

        ElseIf AspFileFlag = 5 Then

            If DefaultDataPath = "" Then
                Dir1.Path = My.Application.Info.DirectoryPath & "\Data"
            Else
                Dir1.Path = DefaultDataPath & "\Data"
            End If

            Drive1.Drive = Dir1.Path

            FileMei.Text = "*.txt"

        ElseIf AspFileFlag = 6 Then

            If DefaultDataPath = "" Then
                Dir1.Path = My.Application.Info.DirectoryPath & "\Data"
            Else
                Dir1.Path = DefaultDataPath & "\Data"
            End If

            Drive1.Drive = Dir1.Path

            FileMei.Text = "*.txt"

        ElseIf AspFileFlag = 10 Then

            If DefaultFuncPath = "" Then
                Dir1.Path = My.Application.Info.DirectoryPath & "\FUNC"
            Else
                Dir1.Path = DefaultFuncPath & "\FUNC"
            End If

            Drive1.Drive = Dir1.Path

            FileMei.Text = "*.fnc"

        ElseIf AspFileFlag = 101 Then

            If DefaultFuncPath = "" Then
                Dir1.Path = My.Application.Info.DirectoryPath & "\FUNC"
            Else
                Dir1.Path = DefaultFuncPath & "\FUNC"
            End If

            Drive1.Drive = Dir1.Path

            FileMei.Text = "*.fnc"

        ElseIf AspFileFlag = 11 Then

        ElseIf AspFileFlag = 99 Then

            ' Mode 99 uses SavePath as it is, with no Data subfolder added and no fallback when it
            ' is empty.
            Dir1.Path = CStr(SavePath)

            Drive1.Drive = Dir1.Path

            FileMei.Text = "*.txt"

        End If

L0:

        ' Reached only when every step above succeeded; the error path returns without showing the
        ' form.
        Me.Show()

        Exit Sub

L1:

        ' Errors 53 and 76 get their own messages, the latter naming the folder that failed; any
        ' other error shows only its number.
        If Err.Number = 53 Then

            Call MsgBox("ファイルが見つかりません。", MsgBoxStyle.OkOnly, AppName)

        ElseIf Err.Number = 76 Then

            Call MsgBox("パスが見つかりません。" & vbNewLine & Dir1.Path, MsgBoxStyle.OkOnly, AppName)

        Else

            Call MsgBox("ファイルエラー #" & Err.Number, MsgBoxStyle.OkOnly, AppName)

        End If

    End Sub

    ' Update file1 when dir1 changes.
    Private Sub Dir1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dir1.Change

        File1.Path = Dir1.Path

    End Sub

    ' Update dir1 when new dir list is selected.
    Private Sub Dir1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dir1.SelectedIndexChanged

        ' The guard skips reassigning when the chosen entry is already the current folder.
        If Dir1.Path <> Dir1.DirList(Dir1.DirListIndex) Then

            Dir1.Path = Dir1.DirList(Dir1.DirListIndex)

            File1.Path = Dir1.Path

        End If

    End Sub

    ' Update dir1 when new drive is selected.
    Private Sub Drive1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Drive1.SelectedIndexChanged

        ' Setting the folder raises Dir1.Change, which then refreshes File1.
        Dir1.Path = Drive1.Drive

    End Sub

    ' Update the file name box when a new file is selected.
    Private Sub File1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles File1.SelectedIndexChanged

        FileMei.Text = File1.FileName

    End Sub

    Private Sub File1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles File1.DoubleClick

        ' A double-click acts as OK, using the name that the selection just put in FileMei.
        OK_Button_Click(OK_Button, New System.EventArgs())

    End Sub

    Private Sub FilePattern_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FilePattern.SelectedIndexChanged

        ' Choosing another pattern refilters the file list at once.
        File1.Pattern = FilePattern.Text

    End Sub

    Private Sub FilePattern_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FilePattern.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter applies a pattern typed into the box, so custom wildcards filter the list as well.
        If KeyAscii = 13 Then File1.Pattern = FilePattern.Text
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub RegFile_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        ' Runs on every activation, so the caption, folder, pattern and file name are reset
        ' whenever the form regains focus, not only when it first appears.
        Call DataLoadPattern()
        ' Disabling the other forms makes this dialog behave as modal; FormClosed undoes it.
        AspFit.Enabled = False
        Mout.Enabled = False


    End Sub

    Private Sub RegFile_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        ' Data and solution modes list *.txt first and function modes *.fnc first; any other mode
        ' leaves the list empty.
        If AspFileFlag = 0 Or AspFileFlag = 99 Then

            FilePattern.Items.Add("*.txt")
            FilePattern.Items.Add("*.*")

        ElseIf AspFileFlag = 5 Or AspFileFlag = 6 Then

            FilePattern.Items.Add("*.txt")
            FilePattern.Items.Add("*.*")

        ElseIf AspFileFlag = 10 Or AspFileFlag = 11 Or AspFileFlag = 101 Then

            FilePattern.Items.Add("*.fnc")
            FilePattern.Items.Add("*.*")

        Else

        End If

        ' DataLoadPattern depends on the items added above, since it selects item 0.
        Call DataLoadPattern()

    End Sub

    Private Sub RegFile_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        AspFit.Enabled = True
        Mout.Enabled = True

    End Sub

    ''' <summary>
    ''' Dispatches on AspFileFlag. Every early Exit Sub leaves the dialog open so another file can
    ''' be picked, and only a completed branch reaches the closing and reset code at the end.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK_Button.Click
        Dim Linek As Object
        Dim Linej As String
        Dim errdat As Short
        Dim errd3dat As Short
        Dim nk As Short
        Dim mMsg As String
        Dim ErrMsg As String
        Dim asm As String
        Dim aspModelTitle As String
        Dim NDP As Integer

        Linej = ""

        Dim LoopCount As Short
        Dim LineMess As String
        Dim pstr As String
        Dim LoopKei As Short, LoopN As Short
        Dim AspLineData As String

        Dim SmpFuncNbr As Short
        Dim LoopGyo As Short
        Dim param As Short, Fname As String


        ' Avoids a doubled separator when the folder ends in a backslash, as a drive root does:
        ' C:\ with a.txt gives C:\a.txt, while C:\Data gives C:\Data\a.txt.
        If Microsoft.VisualBasic.Right(Dir1.Path, 1) = "\" Then
            If AspFileFlag = 0 Then
                AspDataFile = Dir1.Path & FileMei.Text
            ElseIf AspFileFlag = 5 Then
                AspDataFile = Dir1.Path & FileMei.Text
            ElseIf AspFileFlag = 6 Then
                AspDataFile = Dir1.Path & FileMei.Text
            ElseIf AspFileFlag = 10 Or AspFileFlag = 101 Then
                AspFuncFile = Dir1.Path & FileMei.Text
            ElseIf AspFileFlag = 11 Then
                AspFuncFile = Dir1.Path & FileMei.Text
            ElseIf AspFileFlag = 99 Then
                AspSolFile = Dir1.Path & FileMei.Text


            End If

        Else

            If AspFileFlag = 0 Then
                AspDataFile = Dir1.Path & "\" & FileMei.Text
            ElseIf AspFileFlag = 5 Then
                AspDataFile = Dir1.Path & "\" & FileMei.Text
            ElseIf AspFileFlag = 6 Then
                AspDataFile = Dir1.Path & "\" & FileMei.Text
            ElseIf AspFileFlag = 10 Or AspFileFlag = 101 Then
                AspFuncFile = Dir1.Path & "\" & FileMei.Text
            ElseIf AspFileFlag = 11 Then
                AspFuncFile = Dir1.Path & "\" & FileMei.Text
            ElseIf AspFileFlag = 99 Then
                AspSolFile = Dir1.Path & "\" & FileMei.Text
            End If

        End If

        ' Fname is the bare name, used below to recognise tutorial sample files.
        Fname = FileMei.Text

        ' AspFilePath receives whichever path global the mode just filled, so one global holds the
        ' chosen path in every listed mode.
        AspFileDir = Dir1.Path

        If AspFileFlag = 0 Then
            AspFilePath = AspDataFile
        ElseIf AspFileFlag = 5 Then
            AspFilePath = AspDataFile
        ElseIf AspFileFlag = 6 Then
            AspFilePath = AspDataFile
        ElseIf AspFileFlag = 10 Or AspFileFlag = 101 Then
            AspFilePath = AspFuncFile
        ElseIf AspFileFlag = 11 Then
            AspFilePath = AspFuncFile
        ElseIf AspFileFlag = 99 Then
            AspFilePath = AspSolFile
        End If

        If AspFileFlag = 0 Then
            ' In tutorial mode each sample file name maps to a code that fixes the point count it
            ' must hold below; any other name gets 0.
            If TutorialFlag Then
                SampNbr = 0
                If Fname = "_Asp104steps.csv" Then
                    SampNbr = 104
                ElseIf Fname = "_Asp104steps.txt" Then
                    SampNbr = 105
                ElseIf Fname = "_Asp100steps_Diff.txt" Then
                    SampNbr = 100
                ElseIf Fname = "_Conrady10steps.txt" Then
                    SampNbr = 10
                ElseIf Fname = "_Gompertz30steps.txt" Then
                    SampNbr = 30
                ElseIf Fname = "_Plane5steps.txt" Then
                    SampNbr = 50
                ElseIf Fname = "_Plane5steps_Diff.txt" Then
                    SampNbr = 51
                ElseIf Fname = "_WaveFront27steps.txt" Then
                    SampNbr = 27
                ElseIf Fname = "_Asp2-25steps.txt" Then
                    SampNbr = 25
                ElseIf Fname = "_Asp49steps.txt" Then
                    SampNbr = 49
                Else
                    SampNbr = 0
                End If
            End If

            mMsg = ""
            param = 0
            NDP = 0
            If Not File.Exists(AspDataFile) Then
                Call MsgBox("ファイルが見つかりません。", MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            Dim OldXdata As Object = Xdata.Clone()
            Dim OldXdatb As Object = Xdatb.Clone()
            Dim OldYdata As Object = Ydata.Clone()
            ' File unit 9 is used for every read and write in this method, and each exit after
            ' opening it closes it.
            FileOpen(9, AspDataFile, OpenMode.Input)
            Try
            mMsg = LineInput(9)
            If TutorialFlag Then
                If (SampNbr = 104) And (mMsg = "Asp104steps_CSV") Then
                ElseIf (SampNbr = 105) And (mMsg = "Asp104steps_Txt") Then
                ElseIf (SampNbr = 100) And (mMsg = "Asp100steps_Diff") Then
                ElseIf (SampNbr = 10) And (mMsg = "Conrady10steps") Then
                ElseIf (SampNbr = 30) And (mMsg = "Gompertz30steps") Then
                ElseIf (SampNbr = 50) And (mMsg = "Plane5steps") Then
                ElseIf (SampNbr = 51) And (mMsg = "Plane5steps_Diff") Then
                ElseIf (SampNbr = 27) And (mMsg = "WaveFront27steps") Then
                ElseIf (SampNbr = 25) And (mMsg = "Asp2-25steps") Then
                ElseIf (SampNbr = 49) And (mMsg = "Asp49steps") Then
                End If
            End If

            ' Header layout: the title line, then the variable count param (1 or 2) and the number
            ' of points NDP.
            Input(9, param)
            Input(9, NDP)

            ' In tutorial mode a file passes only as a known sample with its expected count, or
            ' when its count is within the demo limit for its variable count. For example,
            ' _Plane5steps.txt has code 50 and must hold 5 points. Anything else is closed and
            ' rejected.
            If TutorialFlag Then
                If (SampNbr = 104) And (NDP = 104) Then
                ElseIf (SampNbr = 105) And (NDP = 104) Then
                ElseIf (SampNbr = 100) And (NDP = 100) Then
                ElseIf (SampNbr = 10) And (NDP = 10) Then
                ElseIf (SampNbr = 30) And (NDP = 30) Then
                ElseIf (SampNbr = 50) And (NDP = 5) Then
                ElseIf (SampNbr = 51) And (NDP = 5) Then
                ElseIf (SampNbr = 27) And (NDP = 27) Then
                ElseIf (SampNbr = 25) And (NDP = 25) Then
                ElseIf (SampNbr = 49) And (NDP = 49) Then
                ElseIf (param = 1) And (NDP <= DemoLimDataNbr1) Then
                ElseIf (param = 2) And (NDP <= DemoLimDataNbr2) Then
                Else
                    FileClose(9)
                    ErrMsg = "Lite版所定のデータではありません。"
                    ErrMsg = ErrMsg & "Nbr.Data = " & NDP
                    Call MsgBox(ErrMsg, MsgBoxStyle.OkOnly, AppName)
                    Exit Sub
                End If
            End If

            ' Counts outside 3 to 1024 are rejected before any array element is written.
            If NDP < 3 Or NDP > 1024 Then
                Call MsgBox("データ数が適切ではありません" & vbCrLf & " （3 <= N <= 1024） が必要です" & vbNewLine & "あるいはデータが適切ではありません", MsgBoxStyle.OkOnly, AppName)
                FileClose(9)
                Exit Sub
            End If

            ' Xdata, Xdatb and Ydata are overwritten while reading and restored from the copies
            ' above if the file is rejected. Asp_Title, NOBS and the range globals are set only
            ' after every check passes.
            LoopN = 0
            ' NDPstat becomes the first point whose |y| is below 1E+10, and NDPend becomes the
            ' last such point after it. For example, y values of 1E+12, 3, 4, 1E+12 and 5 give
            ' NDPstat 2 and NDPend 5; if only one point qualifies, NDPend stays 0.
            NDPstat = 0
            NDPend = 0

            Do While LoopN < NDP
                LoopN = LoopN + 1
                ' One-variable rows are x,y pairs; two-variable rows are x1,x2,y triples.
                If param = 1 Then

                    Input(9, Xdata(LoopN))
                    Input(9, Ydata(LoopN))
                    ' x must rise strictly from point to point; an equal or falling x rejects the
                    ' file and restores the arrays.
                    If LoopN > 1 And Xdata(LoopN) <= Xdata(LoopN - 1) Then
                        MsgBox("xデータが単調増加になっていません", MsgBoxStyle.OkOnly, AppName)
                        FileClose(9)
                        Xdata = OldXdata
                        Xdatb = OldXdatb
                        Ydata = OldYdata
                        Exit Sub
                    End If
                    If NDPstat = 0 And Math.Abs(Ydata(LoopN)) < 1.0E+10 Then
                        NDPstat = LoopN
                    ElseIf NDPstat > 0 And Math.Abs(Ydata(LoopN)) < 1.0E+10 Then
                        NDPend = LoopN
                    End If

                ElseIf param = 2 Then

                    ' Two-variable rows get no ordering check here; they are checked after the
                    ' whole file is read.
                    Input(9, Xdata(LoopN))
                    Input(9, Xdatb(LoopN))
                    Input(9, Ydata(LoopN))
                    If NDPstat = 0 And Math.Abs(Ydata(LoopN)) < 1.0E+10 Then
                        NDPstat = LoopN
                    ElseIf NDPstat > 0 And Math.Abs(Ydata(LoopN)) < 1.0E+10 Then
                        NDPend = LoopN
                    End If

                End If
            Loop
            Catch ex As Exception
                ' Any read or conversion failure in the header or the rows lands here: the file is
                ' closed, the arrays are restored and the dialog stays open.
                FileClose(9)
                Xdata = OldXdata
                Xdatb = OldXdatb
                Ydata = OldYdata
                Call MsgBox("データが適切ではありません", MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End Try

            FileClose(9)


            If param = 2 Then
                ' A nonzero result from CheckDoubleValue, or then from D3DataCheck, rejects the
                ' two-variable data and restores the arrays.
                errdat = CheckDoubleValue(NDP)
                If errdat Then
                    FileClose(9)
                    Xdata = OldXdata
                    Xdatb = OldXdatb
                    Ydata = OldYdata
                    Exit Sub
                Else
                    errd3dat = D3DataCheck(NDP)
                    If errd3dat Then
                        FileClose(9)
                        Xdata = OldXdata
                        Xdatb = OldXdatb
                        Ydata = OldYdata
                        Exit Sub
                    End If
                End If
            End If

            ' Reached only after every check passes, so the title, variable count, point count and
            ' ranges all change together.
            Asp_Title = mMsg
            AspD3data = param
            NOBS = NDP
            ' The start and end step boxes are usable only for one-variable data.
            If AspD3data = 1 Then

                AspFit.Controls("StepS").Enabled = True
                AspFit.Controls("StepE").Enabled = True

            ElseIf AspD3data = 2 Then

                AspFit.Controls("StepS").Enabled = False
                AspFit.Controls("StepE").Enabled = False

            End If

            ' The valid range found while reading becomes both the extent limits and the initial
            ' step range.
            AspExtLV = NDPstat
            AspExtUV = NDPend
            AspFit.Controls("DataName").Text = Asp_Title
            Linek = NDPstat
            ' Formats as an integer and then right-aligns it in five characters, so 7 becomes four
            ' spaces followed by 7.
            Linek = Compatibility.VB6.Format(Linek, "####0")
            Linek = Compatibility.VB6.Format(Linek, "@@@@@")
            AspFit.Controls("StepS").Text = Linek
            AspStepSV = NDPstat
            Linek = NDPend
            Linek = Compatibility.VB6.Format(Linek, "####0")
            Linek = Compatibility.VB6.Format(Linek, "@@@@@")
            AspFit.Controls("StepE").Text = Linek
            AspStepEV = NDPend
            AspFit.Controls("FileFullPath").Text = AspDataFile
            ZahyoFlag = 0

        ElseIf AspFileFlag = 5 Then

        ElseIf AspFileFlag = 6 Then

            ' The target path is upper-cased and compared with each listed file's path built the
            ' same way, so case does not matter. OK goes on to write, while Cancel returns focus
            ' to the name box and keeps the dialog open.
            aspModelTitle = UCase(AspDataFile)
            nk = CShort(File1.Items.Count)
            LoopCount = 0

            Do While LoopCount < nk
                asm = UCase(Dir1.Path & If(Microsoft.VisualBasic.Right(Dir1.Path, 1) = "\", "", "\") & File1.Items(LoopCount))
                If aspModelTitle = asm Then
                    LineMess = CStr(MsgBox("同じ名前のファイルがあります。" & vbLf & "上書きしていいですか", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation))
                    If LineMess = MsgBoxResult.Cancel Then
                        FileMei.Focus()
                        Exit Sub
                    Else

                    End If
                End If
                LoopCount = LoopCount + 1
            Loop

            ' WriteDataFile writes to the AspDataFile path set above.
            Call WriteDataFile()

        ElseIf AspFileFlag = 10 Or AspFileFlag = 101 Then

            If Not File.Exists(AspFuncFile) Then
                Call MsgBox("ファイルが見つかりません。", MsgBoxStyle.OkOnly, AppName)
                Exit Sub
            End If
            ' The current definition is saved so that a file with no definition text leaves it
            ' unchanged.
            Dim OldFuncTitle As Object = AspFuncTitle
            Dim OldD3func As Object = AspD3func
            Dim OldFuncVar As Object = AspFuncVar
            Dim OldFuncVar2 As Object = AspFuncVar2
            Dim OldStdIn As Object = AspStdIn
            AspFuncTitle = ""
            AspD3func = 0
            AspFuncVar = ""
            AspFuncVar2 = ""
            AspStdIn = ""

            FileOpen(9, AspFuncFile, OpenMode.Input)
            Try

            If TutorialFlag Then

                ' Tutorial sample function names map to codes here as the data file names do.
                SmpFuncNbr = 0
                If Fname = "_円錐曲線_10次.fnc" Then
                    SmpFuncNbr = 501
                ElseIf Fname = "_Conrady.fnc" Then
                    SmpFuncNbr = 505
                ElseIf Fname = "_ゴンペルツ曲線.fnc" Then
                    SmpFuncNbr = 510
                ElseIf Fname = "_波面.fnc" Then
                    SmpFuncNbr = 530
                ElseIf Fname = "_アナモフィック非球面.fnc" Then
                    SmpFuncNbr = 531
                ElseIf Fname = "_円錐曲線_SPL.fnc" Then
                    SmpFuncNbr = 551
                ElseIf Fname = "_Conrady_SPL.fnc" Then
                    SmpFuncNbr = 555
                ElseIf Fname = "_ゴンペルツ曲線_SPL.fnc" Then
                    SmpFuncNbr = 560
                ElseIf Fname = "_波面_SPL.fnc" Then
                    SmpFuncNbr = 580
                ElseIf Fname = "_アナモフィック非球面_SPL.fnc" Then
                    SmpFuncNbr = 581
                ElseIf Fname = "_平面_SPL.fnc" Then
                    SmpFuncNbr = 582
                Else
                    SmpFuncNbr = 0
                End If
            End If

            ' File layout: the title line, then the variable count, the first variable name, the
            ' second name only when the count is 2, and then the definition text.
            AspFuncTitle = LineInput(9)

            If TutorialFlag Then
                If (SmpFuncNbr = 501) And (AspFuncTitle = "円錐曲線_10次") Then
                ElseIf (SmpFuncNbr = 505) And (AspFuncTitle = "Conradyの式") Then
                ElseIf (SmpFuncNbr = 510) And (AspFuncTitle = "ゴンペルツ曲線") Then
                ElseIf (SmpFuncNbr = 530) And (AspFuncTitle = "波面サンプル") Then
                ElseIf (SmpFuncNbr = 531) And (AspFuncTitle = "アナモフィック非球面") Then
                ElseIf (SmpFuncNbr = 551) And (AspFuncTitle = "円錐曲線_SPL") Then
                ElseIf (SmpFuncNbr = 555) And (AspFuncTitle = "Conradyの式_SPL") Then
                ElseIf (SmpFuncNbr = 560) And (AspFuncTitle = "ゴンペルツ曲線_SPL") Then
                ElseIf (SmpFuncNbr = 580) And (AspFuncTitle = "波面サンプル_SPL") Then
                ElseIf (SmpFuncNbr = 581) And (AspFuncTitle = "アナモフィック非球面_SPL") Then
                ElseIf (SmpFuncNbr = 582) And (AspFuncTitle = "平面_SPL") Then
                End If
            End If

            Input(9, AspD3func)
            Input(9, AspFuncVar)
            If AspD3func = 2 Then
                Input(9, AspFuncVar2)
            End If

            If TutorialFlag Then
                If (SmpFuncNbr = 501) And (AspFuncVar = "r") Then
                ElseIf (SmpFuncNbr = 505) And (AspFuncVar = "v") Then
                ElseIf (SmpFuncNbr = 510) And (AspFuncVar = "x") Then
                ElseIf (SmpFuncNbr = 530) And (AspFuncVar = "x") And (AspFuncVar2 = "z") Then
                ElseIf (SmpFuncNbr = 531) And (AspFuncVar = "x") And (AspFuncVar2 = "y") Then
                ElseIf (SmpFuncNbr = 551) And (AspFuncVar = "r") Then
                ElseIf (SmpFuncNbr = 555) And (AspFuncVar = "v") Then
                ElseIf (SmpFuncNbr = 560) And (AspFuncVar = "x") Then
                ElseIf (SmpFuncNbr = 580) And (AspFuncVar = "x") And (AspFuncVar2 = "z") Then
                ElseIf (SmpFuncNbr = 581) And (AspFuncVar = "x") And (AspFuncVar2 = "y") Then
                ElseIf (SmpFuncNbr = 582) And (AspFuncVar = "x1") And (AspFuncVar2 = "x2") Then
                End If
            End If

            AspStdIn = ""
            ' Each Input call returns one delimited field, and the fields are joined with nothing
            ' between them to form the definition text.
            Do Until EOF(9)
                Input(9, Linej)
                AspStdIn = AspStdIn & Linej
            Loop
            Catch ex As Exception
                ' A malformed file is rejected below like one with no definition text.
                AspStdIn = ""
            End Try

            ' Empty text, whether from a file with no body or from a failed read, restores the
            ' previous definition and keeps the dialog open.
            If AspStdIn = "" Then
                MsgBox("近似関数の定義がありません。", MsgBoxStyle.OkOnly, AppName)
                FileClose(9)
                AspFuncTitle = OldFuncTitle
                AspD3func = OldD3func
                AspFuncVar = OldFuncVar
                AspFuncVar2 = OldFuncVar2
                AspStdIn = OldStdIn
                Exit Sub
            End If

            ' Only mode 10 copies the definition into AspFit's boxes; mode 101 leaves them as they
            ' were, though the globals already hold the new definition.
            If AspFileFlag = 10 Then
                AspFit.Controls("FuncFullPath").Text = AspFilePath
                If AspD3func = 1 Then
                    AspFit.Controls("FuncLabel").Text = "F(" & AspFuncVar & ")="
                ElseIf AspD3func = 2 Then
                    AspFit.Controls("FuncLabel").Text = "F(" & AspFuncVar & "," & AspFuncVar2 & ")="
                End If
                AspFit.Controls("FxBox").Text = AspStdIn
                AspFit.Controls("FxVar").Text = AspFuncVar
                If AspD3func = 1 Then
                    ' One-variable functions hide the second-variable box.
                    AspFit.Controls("FxVar2").Visible = False
                ElseIf AspD3func = 2 Then
                    AspFit.Controls("FxVar2").Text = AspFuncVar2
                    AspFit.Controls("FxVar2").Visible = True
                End If
                AspFit.Controls("FxName").Text = AspFuncTitle

            ElseIf AspFileFlag = 101 Then

            End If

            FileClose(9)

            If AspFileFlag = 10 Then
                ' Control-array elements 2 to NPARM are unloaded, leaving element 1 in place.
                For LoopKei = 2 To NPARM
                    AspFit.KeiLabel.Unload(LoopKei)
                    AspFit.IniKei.Unload(LoopKei)
                    AspFit.Check.Unload(LoopKei)
                    AspFit.SolKei.Unload(LoopKei)
                Next LoopKei

                AspFit.Enabled = True
                ' GenerateRevPoland runs once the new definition is in both the globals and
                ' AspFit.
                Call GenerateRevPoland()

            End If

        ElseIf AspFileFlag = 11 Then
            ' Same overwrite check as in mode 6, made against AspFuncFile.
            aspModelTitle = UCase(AspFuncFile)
            nk = CShort(File1.Items.Count)
            LoopCount = 0

            Do While LoopCount < nk
                asm = UCase(Dir1.Path & If(Microsoft.VisualBasic.Right(Dir1.Path, 1) = "\", "", "\") & File1.Items(LoopCount))
                If aspModelTitle = asm Then
                    LineMess = CStr(MsgBox("同じ名前のファイルがあります。" & vbLf & "上書きしていいですか", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation))
                    If LineMess = MsgBoxResult.Cancel Then
                        FileMei.Focus()
                        Exit Sub
                    Else

                    End If
                End If
                LoopCount = LoopCount + 1
            Loop

            ' Writes the fields in the order mode 10 reads them back: title, variable count, first
            ' name, second name only for two variables, then the definition.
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

            ' Report layout: data title, fitted range with the full range 1 to NOBS, function
            ' title, one line per coefficient label with its value in scientific form, a
            ' separator, a column header and one row per point.
            FileOpen(9, AspSolFile, OpenMode.Output)

            PrintLine(9, "データ識別名：" & Asp_Title)

            ' Str gives positive numbers a leading space, so a range of 3 to 40 prints as " 3-
            ' 40".
            AspLineData = "フィッティング対象区間：" & Str(AspStepSV) & "-" & Str(AspStepEV) & "（全区間 " & Str(1) & "-" & Str(NOBS) & "）"
            PrintLine(9, AspLineData)

            PrintLine(9, "関数識別名：" & AspFuncTitle)

            For LoopKei = 1 To NPARM
                pstr = Compatibility.VB6.Format(AspTheta(LoopKei), "scientific")
                PrintLine(9, AspKeiLabel(LoopKei) & "      " & pstr)
            Next LoopKei

            AspLineData = "----------"
            PrintLine(9, AspLineData)

            AspLineData = "    i"
            Print(9, AspLineData)

            ' The header columns follow the row layout: one-variable reports carry an
            ' initial-value column that two-variable reports lack.
            If AspD3data = 1 Then
                AspLineData = "          " & AspFuncVar & "      "
                Print(9, AspLineData)
                AspLineData = "      F測定値 "
                Print(9, AspLineData)
                AspLineData = "      F初期値 "
                Print(9, AspLineData)
                AspLineData = "      F関数値 "
                Print(9, AspLineData)
                AspLineData = "       F近似誤差 "
                PrintLine(9, AspLineData)
            ElseIf AspD3data = 2 Then
                AspLineData = "          " & AspFuncVar & "      "
                Print(9, AspLineData)
                AspLineData = "       " & AspFuncVar2 & "     "
                Print(9, AspLineData)
                AspLineData = "    F測定値         F関数値   F近似誤差"
                PrintLine(9, AspLineData)
            End If

            For LoopGyo = 1 To NOBS

                AspLineData = Compatibility.VB6.Format(LoopGyo, "####0")
                AspLineData = Compatibility.VB6.Format(LoopGyo, "@@@@@")
                Print(9, AspLineData)

                ' Each value uses exponent form when |v| is 1E+8 or more and fixed five decimals
                ' below that, then is right-aligned in 15 characters; 12.5 prints as 12.50000
                ' after seven spaces.
                If System.Math.Abs(Xdata(LoopGyo)) >= 100000000.0 Then
                    AspLineData = Compatibility.VB6.Format(Xdata(LoopGyo), "0.000000E+00")
                Else
                    AspLineData = Compatibility.VB6.Format(Xdata(LoopGyo), "########0.00000")
                End If
                AspLineData = Compatibility.VB6.Format(AspLineData, "@@@@@@@@@@@@@@@")
                Print(9, AspLineData)

                If AspD3data = 2 Then
                    If System.Math.Abs(Xdatb(LoopGyo)) >= 100000000.0 Then
                        AspLineData = Compatibility.VB6.Format(Xdatb(LoopGyo), "0.000000E+00")
                    Else
                        AspLineData = Compatibility.VB6.Format(Xdatb(LoopGyo), "########0.00000")
                    End If
                    AspLineData = Compatibility.VB6.Format(AspLineData, "@@@@@@@@@@@@@@@")
                    Print(9, AspLineData)
                End If

                If System.Math.Abs(Ydata(LoopGyo)) >= 100000000.0 Then
                    AspLineData = Compatibility.VB6.Format(Ydata(LoopGyo), "0.000000E+00")
                Else
                    AspLineData = Compatibility.VB6.Format(Ydata(LoopGyo), "########0.00000")
                End If
                AspLineData = Compatibility.VB6.Format(AspLineData, "@@@@@@@@@@@@@@@")
                Print(9, AspLineData)

                ' One-variable data has the column of initial values after the measured one.
                If AspD3data = 1 Then
                    If System.Math.Abs(YdataIni(LoopGyo)) >= 100000000.0 Then
                        AspLineData = Compatibility.VB6.Format(YdataIni(LoopGyo), "0.000000E+00")
                    Else
                        AspLineData = Compatibility.VB6.Format(YdataIni(LoopGyo), "########0.00000")
                    End If
                    AspLineData = Compatibility.VB6.Format(AspLineData, "@@@@@@@@@@@@@@@")
                    Print(9, AspLineData)
                End If

                If System.Math.Abs(YdataSol(LoopGyo)) >= 100000000.0 Then
                    AspLineData = Compatibility.VB6.Format(YdataSol(LoopGyo), "0.000000E+00")
                Else
                    AspLineData = Compatibility.VB6.Format(YdataSol(LoopGyo), "########0.00000")
                End If
                AspLineData = Compatibility.VB6.Format(AspLineData, "@@@@@@@@@@@@@@@")
                Print(9, AspLineData)

                ' The error column (fitted minus measured) is filled only inside AspExtLV to
                ' AspExtUV and shows a dash placeholder outside it. For example, fitted 3.2 and
                ' measured 3.0 give 0.20000.
                If LoopGyo < AspExtLV Or LoopGyo > AspExtUV Then
                    AspLineData = "      --       "
                Else
                    pstr = YdataSol(LoopGyo) - Ydata(LoopGyo)
                    If System.Math.Abs(CDbl(pstr)) >= 100000000.0 Then
                        AspLineData = Compatibility.VB6.Format(pstr, "0.000000E+00")
                    Else
                        AspLineData = Compatibility.VB6.Format(pstr, "########0.00000")
                    End If
                End If
                AspLineData = Compatibility.VB6.Format(AspLineData, "@@@@@@@@@@@@@@@")
                PrintLine(9, AspLineData)
            Next LoopGyo

            FileClose(9)

        End If

        ' The dialog closes here, before the follow-up below resets the fit and plot state.
        Call Me.Close()

        If AspFileFlag = 0 Then

            ' Loading new data clears the initial and solved coefficients for 1 to NPARM, both in
            ' their AspFit boxes and in the arrays.
            If NPARM > 0 Then
                For LoopKei = 1 To NPARM
                    AspFit.IniKei(LoopKei).Text = ""
                    AspThetaIni(LoopKei) = 0
                    AspFit.SolKei(LoopKei).Text = ""
                    AspTheta(LoopKei) = 0
                Next LoopKei
            End If

            ' The plot offsets and flags are reset, and AspG is hidden and shown again.
            as_xzero_move = 0
            as_yzero_move = 0
            AspPlotFlag = 0
            AspPNswitch = 0

            AspG.Hide()
            AspG.Show()

        ElseIf AspFileFlag = 1 Then

        ElseIf AspFileFlag = 10 Then

            ' After mode 10, the same plot reset runs only when AspPlotFlag is not negative.
            If AspPlotFlag >= 0 Then
                as_xzero_move = 0
                as_yzero_move = 0
                AspPlotFlag = 0
                AspPNswitch = 0

                AspG.Hide()
                AspG.Show()
            End If

        ElseIf AspFileFlag = 11 Then

        End If

        Call Me.Close()

    End Sub

    Private Sub AspOneF(ByRef Moji As Object, ByRef startx As Object, ByRef Haba As Object, ByRef cont As Object)

        Dim grp As System.Drawing.Graphics
        Dim fon As System.Drawing.Font
        Dim brs As System.Drawing.SolidBrush
        Dim sis As System.Drawing.SizeF

        grp = AspH.CreateGraphics()

        fon = New System.Drawing.Font("MS 明朝", 10, System.Drawing.FontStyle.Regular)
        brs = New System.Drawing.SolidBrush(Color.Black)
        sis = New System.Drawing.SizeF
        ' Width of Moji as drawn on AspH's surface in the 10-point font.
        sis = grp.MeasureString(Moji, fon)
        Dim w_width As Double = sis.Width

        If startx = 0 Then
        Else
        End If

        If cont = 1 Then

        Else

        End If

    End Sub

End Class
