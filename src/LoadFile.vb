''' <summary>
''' Acts as a file dialog built from drive, folder, pattern and file-list controls. DEFINI.FileIO
''' sets its mode: 1 opens a lens data file, -1 saves under a new name, -11 overwrites the current
''' file, and 0 only picks the default folder and pattern. Load places the form relative to MIVIRO,
''' fills the pattern list, calls DataLoadPattern to set up the controls and starting folder, and
''' disables the main form until FormClosed re-enables it. OK_Button_Click first runs a drive check,
''' then stores the defaults or calls InputOpen or OutputOpen. Those two read or write through file
''' numbers 5 and 6 and record CurDataDir, CurDataFile and LensDataFile for later modes.
''' </summary>
Friend Class LoadFile
	Inherits System.Windows.Forms.Form
	Private Sub Cancell_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancell_Button.Click

        ' Closing raises FormClosed, which re-enables MIVIRO and saves this dialog's offset for
        ' the next opening.
        Close()

        If DEFINI.EditOpen = 0 Then
        End If

    End Sub

	''' <summary>
	''' Sets the title, the enabled controls and the starting drive, folder, pattern and name for
	''' the current FileIO mode. Load must fill FilePattern before this call when AspFileFlag is 0;
	''' otherwise the list is filled only inside the FileIO 1 branches.
	''' </summary>
	Private Sub DataLoadPattern()


		' Any runtime error, such as a Dir1.Path that does not exist, jumps to the handler. The
		' handler shows a message, and the setup steps after the failing line are not done.
		On Error GoTo ErrorHandler

		Dim tmpName As String
		Dim tmpFileNameLen, kk As Short
		Dim pp As Object

		Me.TopMost = True

        'ファイルの種類によるタイトル名の設定

        Select Case DEFINI.FileIO
            Case 1
                Me.Text = "レンズデータファイルを開く"
            Case -1
                Me.Text = "名前を付けてレンズデータを保存"
            Case -11
                Me.Text = "レンズデータを上書き保存"
            Case 0
                Me.Text = "データファイルディレクトリの暗黙値指定"
        End Select


		' Everything is enabled first, so each mode below only has to disable what it does not
		' use.
		Drive1.Enabled = True
		Dir1.Enabled = True
		FilePattern.Enabled = True
		File1.Enabled = True
		FileMei.Enabled = True

		FilePattern.Text = VB6.GetItemString(FilePattern, 0) 'Default pattern
		File1.Pattern = FilePattern.Text
		FileMei.Text = ""

		If DEFINI.FileIO = 1 Then

            ' With no previous file, browsing starts in the Lens subfolder of DefaultDataPath, or
            ' of the executable's folder when DefaultDataPath is empty.
            If DEFINI.LensDataFile = "" Then
                If DEFINI.DefaultDataPath = "" Then
                    Dir1.Path = My.Application.Info.DirectoryPath & "\Lens"
                Else
                    Dir1.Path = DEFINI.DefaultDataPath & "\Lens"
                End If

                ' Dir1.Path is assigned again after Drive1. Changing Drive1 fires
                ' Drive1_SelectedIndexChanged, which resets Dir1.Path to the drive alone.
                tmpName = Dir1.Path
                Drive1.Drive = tmpName
                Dir1.Path = tmpName
                FileMei.Text = "*.*"
                If DEFINI.AspFileFlag <> 0 Then
                    FilePattern.Items.Add("*.*")
                    FilePattern.Items.Add("*.miviro")
                    FilePattern.Items.Add("*.txt")
                End If
                FilePattern.Text = VB6.GetItemString(FilePattern, 0)
                File1.Pattern = FilePattern.Text
            Else
                tmpName = DEFINI.LensDataFile
                kk = 0
                ' Scans backward for the last "\"; when found, tmpFileNameLen is moved to the
                ' first character of the file name and kk holds the file name length. For
                ' "C:\Lens\a.miviro" (13 characters) the "\" is at 8, so tmpFileNameLen = 9 and kk =
                ' 5, giving folder "C:\Lens" and name "a.miviro".
                For tmpFileNameLen = Len(tmpName) To 1 Step -1
                    pp = Mid(tmpName, tmpFileNameLen, 1)
                    If pp = "\" Then
                        tmpFileNameLen = tmpFileNameLen + 1
                        Exit For
                    End If
                    kk = kk + 1
                Next

                FileMei.Text = "*.miviro"
                If DEFINI.AspFileFlag <> 0 Then
                    FilePattern.Items.Add("*.*")
                    FilePattern.Items.Add("*.miviro")
                    FilePattern.Items.Add("*.txt")
                End If
                FilePattern.Text = VB6.GetItemString(FilePattern, 0)
                File1.Pattern = FilePattern.Text
                File1.Pattern = FilePattern.Text
                ' The first tmpFileNameLen - 1 characters run up to and including the last
                ' backslash. For "D:\data\x.txt" the backslash is at 8, so both controls get
                ' "D:\data\".
                Drive1.Drive = Mid(tmpName, 1, tmpFileNameLen - 1)
                Dir1.Path = Mid(tmpName, 1, tmpFileNameLen - 1)

            End If

        ElseIf DEFINI.FileIO = -1 Then

            ' Save-as starts in the same Lens folder as open mode and proposes "*.miviro" as the
            ' name.
            If DEFINI.LensDataFile = "" Then
                If DEFINI.DefaultDataPath = "" Then
                    Dir1.Path = My.Application.Info.DirectoryPath & "\Lens"
                Else
                    Dir1.Path = DEFINI.DefaultDataPath & "\Lens"
                End If

                tmpName = Dir1.Path
                Drive1.Drive = tmpName
                Dir1.Path = tmpName
                FileMei.Text = "*.miviro"
            Else
                tmpName = DEFINI.LensDataFile
                kk = 0
                For tmpFileNameLen = Len(tmpName) To 1 Step -1
                    pp = Mid(tmpName, tmpFileNameLen, 1)
                    If pp = "\" Then
                        tmpFileNameLen = tmpFileNameLen + 1
                        Exit For
                    End If
                    kk = kk + 1
                Next
                ' The name is kk characters from tmpFileNameLen. For "D:\data\x.txt" (13
                ' characters) tmpFileNameLen = 9 and kk = 5, so FileMei becomes "x.txt".
                FileMei.Text = Mid(tmpName, tmpFileNameLen, kk)
                ' Showing every file matters here. OutputOpen's overwrite check only compares
                ' against names listed in File1.
                FilePattern.Text = "*.*"
                File1.Pattern = FilePattern.Text
                Drive1.Drive = Mid(tmpName, 1, tmpFileNameLen - 1)
                Dir1.Path = Mid(tmpName, 1, tmpFileNameLen - 1)
            End If

        ElseIf DEFINI.FileIO = -11 Then
            ' Overwrite mode fixes the target to CurDataFile, so OutputOpen joins this name to
            ' the folder Dir1 shows, which is set to CurDataDir here.
            Drive1.Enabled = False
            Dir1.Enabled = False
            FilePattern.Enabled = False
            File1.Enabled = False
            FileMei.Text = DEFINI.CurDataFile
            FileMei.Enabled = False
            Drive1.Drive = DEFINI.CurDataDir
            Dir1.Path = DEFINI.CurDataDir

        ElseIf DEFINI.FileIO = 0 Then
            Me.Text = "データファイルディレクトリの暗黙値指定"
            Drive1.Enabled = True
            Dir1.Enabled = True
            FilePattern.Enabled = True
            File1.Enabled = False
            FileMei.Enabled = False
            Drive1.Drive = DEFINI.DefaultDrive
            Dir1.Path = DEFINI.DefaultPath
            FilePattern.Text = DEFINI.DefaultPattern
            File1.Pattern = FilePattern.Text
            FileMei.Text = ""
        End If

        Exit Sub

ErrorHandler:
        If Err.Number = 53 Then         'File not found
            MsgBox("ファイルが見つかりません。", MsgBoxStyle.OkOnly, DEFINI.AppName)
        Else
            If Err.Number = 76 Then     'Path not found
                MsgBox("パスが見つかりません。" & vbCrLf & Dir1.Path, MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("ファイルエラー #" & Err.Number, MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        End If

	End Sub

	Private Sub Dir1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dir1.Change

		' Keeps the file list showing the folder Dir1 is in.
		File1.Path = Dir1.Path

	End Sub

	Private Sub Dir1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dir1.SelectedIndexChanged

		' DirList(DirListIndex) is the highlighted folder. Comparing first avoids setting the same
		' path again.
		If Dir1.Path <> Dir1.DirList(Dir1.DirListIndex) Then
			Dir1.Path = Dir1.DirList(Dir1.DirListIndex)
			File1.Path = Dir1.Path
		End If

	End Sub

	Private Sub Drive1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Drive1.SelectedIndexChanged

        ' Moving Dir1 fires Dir1_Change, which moves File1. A drive change therefore reaches all
        ' three controls.
        Dir1.Path = Drive1.Drive

	End Sub

	Private Sub File1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles File1.SelectedIndexChanged

		' FileMei is the name OutputOpen writes to, so picking a file in the list selects it as
		' the save target.
		FileMei.Text = File1.FileName

	End Sub

	Private Sub File1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles File1.DoubleClick

		' Double-clicking a file behaves exactly like pressing OK.
		OK_Button_Click(OK_Button, New System.EventArgs())

	End Sub

	Private Sub FilePattern_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FilePattern.SelectedIndexChanged

		File1.Pattern = FilePattern.Text

	End Sub

	Private Sub FilePattern_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FilePattern.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		' Enter (13) applies a pattern typed by hand. Picking one from the list is handled by
		' FilePattern_SelectedIndexChanged.
		If KeyAscii = 13 Then
			File1.Pattern = FilePattern.Text
		End If
		' The key passes through unchanged; it is only swallowed when its code is 0.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If

	End Sub

	Private Sub LoadFile_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

	End Sub

	Private Sub LoadFile_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' OutLFY and OutLFX are written by FormClosed, so the dialog reopens at the same offset
		' from the main window where it was last left.
		Me.StartPosition = FormStartPosition.Manual
		Me.Top = MIVIRO.Top + ComAnalysis.OutLFY
		Me.Left = MIVIRO.Left + ComAnalysis.OutLFX

		'コントロールの初期化
		If DEFINI.AspFileFlag = 0 Then
			FilePattern.Items.Add(("*.*"))
			FilePattern.Items.Add(("*.miviro"))
			FilePattern.Items.Add(("*.txt"))
		End If
		DataLoadPattern()

		'メインフォームを無効に
		MIVIRO.Enabled = False
		If ComAnalysis.LensDrawnFlag = 1 Then
			LensDrawG.Enabled = False
		End If

		Me.TopMost = True


	End Sub
    'レンズデータのインプットファイルオープン
	Private Sub InputOpen()
		Dim InitialValue As Short
		Dim tempst As String
        Dim errobj As Exception

        ' Starts false so that a failed open leaves OK_Button_Click from adding the file to the
        ' recent-file list.
        m_InputOpened = False

        'オープンするレンズファイルの絶対パス

        If Strings.Right(Dir1.Path, 1) = "\" Then
            ' The path comes from the file highlighted in File1, not from FileMei, so a file must
            ' be selected in the list.
            tempst = Dir1.Path & File1.FileName
        Else
            tempst = Dir1.Path & "\" & File1.FileName
        End If

        '指定されたレンズファイルをオープン

        Try
            ' A failed open shows a message and returns with m_InputOpened still false and nothing
            ' else changed.
            FileOpen(5, tempst, OpenMode.Input)
        Catch ex As Exception
            errobj = ex
            MsgBox("レンズファイルが開けません", MsgBoxStyle.OkOnly, DEFINI.AppName)
            FileClose(5)
            Exit Sub
        End Try

        ' The last three characters, upper-cased: "a.miviro" gives "MIVIRO". Every branch below
        ' currently reads the file the same way.
        DEFINI.Extension = UCase(Strings.Right(tempst, 3))

        If DEFINI.Extension = "ALF" Then
            DEFINI.InZdt(1, InitialValue)
            ' InZdt reads from file 5 and returns a status in InitialValue. A value from 1 to 5
            ' inclusive goes to ErrLabel1; any other value, including 0, counts as a good read.
            If InitialValue >= 1 And InitialValue <= 5 Then GoTo ErrLabel1
        ElseIf DEFINI.Extension = "TXT" Then
            DEFINI.InZdt(1, InitialValue)
            If InitialValue >= 1 And InitialValue <= 5 Then GoTo ErrLabel1
        ElseIf DEFINI.Extension = "MOS" Then
            DEFINI.InZdt(1, InitialValue)
            If InitialValue >= 1 And InitialValue <= 5 Then GoTo ErrLabel1
        Else
            DEFINI.InZdt(1, InitialValue)
            If InitialValue >= 1 And InitialValue <= 5 Then GoTo ErrLabel1
        End If

        FileClose(5)

        MIVIRO.Lens.Focus()
        ' Puts the cursor on column 2, row 1 of the Lens grid, and LDcol and LDrow are kept equal
        ' to that cell.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(2, 1)
        ComAnalysis.LDcol = 2 : ComAnalysis.LDrow = 1

        'カレントデータファイル名

        DEFINI.CurDataDir = Dir1.Path
        DEFINI.CurDataFile = File1.FileName

        'タイトルバー表示の切り換え

        MIVIRO.Text = DEFINI.AppName & " [" & tempst & "]"

        ' The next DataLoadPattern starts from this path, and OK_Button_Click adds it to the
        ' recent-file list.
        DEFINI.LensDataFile = tempst

        m_InputOpened = True
        DEFINI.DispPxtMain()

        ' Every analysis setting returns to a fixed default for the newly loaded lens. Some of
        ' them are assigned twice in this list.
        DEFINI.RayObjYV = 0
        DEFINI.RayObjXV = 0
        DEFINI.RayObjZV = 0
        DEFINI.RayRefYV = 0
        DEFINI.RayRefXV = 0
        DEFINI.WaveNbrV = 1
        ComAnalysis.SPDwaveNbr = 0
        ComAnalysis.PVopdLim = ComAnalysis.PVopdLimDefault
        ComAnalysis.DefocusZ = 0

        ComAnalysis.YshiftRSPH = 0
        ComAnalysis.MTFfrqMax = 0
        ComAnalysis.MTFfrqInterval = 0
        ' The Y range runs from -1 to 1 with 11 rays, and the X range from 0 to 1 with 6.
        ComAnalysis.RayYloV = -1
        ComAnalysis.RayYupV = 1
        ComAnalysis.RayYNbrV = 11
        ComAnalysis.RayXloV = 0
        ComAnalysis.RayXupV = 1
        ComAnalysis.RayXNbrV = 6
        DEFINI.RayObjYV = 0
        DEFINI.RayObjXV = 0
        DEFINI.RayObjZV = 0
        DEFINI.RayRefYV = 0
        DEFINI.RayRefXV = 0
        DEFINI.WaveNbrV = 1
        ComAnalysis.EntPupilScale = 1
        ComAnalysis.SPDwaveNbr = 0
        ComAnalysis.IntensityPatch = 0
        ComAnalysis.PLObjNbr = 11
        ' The 11 entries at indexes 1 to 11, matching PLObjNbr, run from 1.0 down to 0.0 in steps
        ' of 0.1. PLAxialY below repeats the same values for PLAxRayNbr.
        ComAnalysis.PLObjY(1) = 1.0#
        ComAnalysis.PLObjY(2) = 0.9#
        ComAnalysis.PLObjY(3) = 0.8#
        ComAnalysis.PLObjY(4) = 0.7#
        ComAnalysis.PLObjY(5) = 0.6#
        ComAnalysis.PLObjY(6) = 0.5#
        ComAnalysis.PLObjY(7) = 0.4#
        ComAnalysis.PLObjY(8) = 0.3#
        ComAnalysis.PLObjY(9) = 0.2#
        ComAnalysis.PLObjY(10) = 0.1#
        ComAnalysis.PLObjY(11) = 0.0#
        ComAnalysis.PLAxRayNbr = 11
        ComAnalysis.PLAxialY(1) = 1.0#
        ComAnalysis.PLAxialY(2) = 0.9#
        ComAnalysis.PLAxialY(3) = 0.8#
        ComAnalysis.PLAxialY(4) = 0.7#
        ComAnalysis.PLAxialY(5) = 0.6#
        ComAnalysis.PLAxialY(6) = 0.5#
        ComAnalysis.PLAxialY(7) = 0.4#
        ComAnalysis.PLAxialY(8) = 0.3#
        ComAnalysis.PLAxialY(9) = 0.2#
        ComAnalysis.PLAxialY(10) = 0.1#
        ComAnalysis.PLAxialY(11) = 0.0#
        ComAnalysis.SpdPlotScale = 0
        ComAnalysis.SAscaleV = 0
        ComAnalysis.ASTscaleV = 0
        ComAnalysis.DISscaleV = 0
        ComAnalysis.COLscaleV = 0
        ComAnalysis.COMscaleV = 0
        ComAnalysis.LenSca = 0

        DEFINI.TempText = ""

        Exit Sub

ErrLabel1:
        ' A failed read closes file 5, clears the editing state and hides MIVIRO's lens-data and
        ' editing controls.
        FileClose(5)

        'Data file read error #/File not found/Path not found
        DEFINI.EditOpen = 0


        DEFINI.NewDataFlag = 0
        ' Each name must match a direct child of MIVIRO. Controls(name) returns Nothing for an
        ' unknown key, and setting Visible on it would fail.
        MIVIRO.Controls("Kakunin").Visible = False
        MIVIRO.Controls("LensListButton").Visible = False
        MIVIRO.Controls("EditorComment").Visible = False

        MIVIRO.Controls("LensDrawButton").Visible = False

        MIVIRO.Controls("TraButton").Visible = False
        MIVIRO.Controls("EditLabel").Visible = False
        MIVIRO.Controls("EditCloseLabel").Visible = False
        MIVIRO.Controls("EditClose").Visible = False


        MIVIRO.Controls("EditIns").Visible = False
        MIVIRO.Controls("EditDel").Visible = False
        MIVIRO.Controls("EditCopy").Visible = False
        MIVIRO.Controls("EditCut").Visible = False
        MIVIRO.Controls("EditPaste").Visible = False


        MIVIRO.Controls("AspDataLabel").Visible = False
        MIVIRO.Controls("AspDataName").Visible = False


        MIVIRO.Controls("Lens").Visible = False
        MIVIRO.Text = DEFINI.CopyRight
        If DEFINI.DemoFlag Then MIVIRO.Text = DEFINI.AppName + " Lite " + DEFINI.VerNbr
        MIVIRO.Controls("EFLlabel").Visible = False
        MIVIRO.Controls("APERTlabel").Visible = False
        MIVIRO.Controls("FIELDlabel").Visible = False

        MIVIRO.Controls("EflBox").Visible = False
        MIVIRO.Controls("ApertBox").Visible = False
        MIVIRO.Controls("FieldBox").Visible = False

        MIVIRO.Controls("MagLabel").Visible = False
        MIVIRO.Controls("MagBox").Visible = False
        DEFINI.NEditLines = 0

        ' Messages are in English only when Language is "ENG"; any other value gives Japanese.
        If ComAnalysis.Language = "ENG" Then
            If Err.Number = 53 Then
                MsgBox("File not found(inputopen)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                If Err.Number = 76 Then
                    MsgBox("File path not found(inputopen)" & vbCrLf & Dir1.Path, MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("Data file Error(inputopen) #" & Err.Number, MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
            End If
        Else
            If Err.Number = 53 Then
                MsgBox("ファイルが見つかりません。(inputopen)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                If Err.Number = 76 Then
                    MsgBox("パスが見つかりません。(inputopen)" & vbCrLf & Dir1.Path, MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("データファイルエラー(inputopen) #" & Err.Number, MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
            End If
        End If

    End Sub

    Private Sub LoadFile_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Me.StartPosition = FormStartPosition.Manual
        ' The offset is stored relative to MIVIRO, so LoadFile_Load can restore it even if the
        ' main window has moved.
        ComAnalysis.OutLFY = Me.Top - MIVIRO.Top
        ComAnalysis.OutLFX = Me.Left - MIVIRO.Left

        MIVIRO.Enabled = True
        If ComAnalysis.LensDrawnFlag = 1 Then
            LensDrawG.Enabled = True
        End If

    End Sub

    Private Sub OK_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK_Button.Click

        Dim tempst As String

        'Check drives
        Dim obj As Object

        ' DLLflag chooses between DEFINI's own drive check and the CheckDrive.Common one. A result
        ' below 2 ends the whole application at once through End.
        If ComAnalysis.DLLflag = 0 Then
            obj = DEFINI.Check2DriveSerial()
        Else
            Dim objs As New CheckDrive.Common
            obj = objs.Check2DriveSerial(ComAnalysis.RelStageFlag, ComAnalysis.Language, DEFINI.UserInfo1, DEFINI.UserInfo2, DEFINI.UserInfo3, DEFINI.TermDates1, DEFINI.TermDates2, DEFINI.UserRandom, DEFINI.HostEther, DEFINI.IssueDateV, DEFINI.TermLimitV, DEFINI.BaseDateV)
        End If

        If obj < 2 Then End
        ' Mode 0 stores the chosen drive, folder and pattern as the defaults DataLoadPattern uses
        ' next time.
        If DEFINI.FileIO = 0 Then
            DEFINI.DefaultDrive = Drive1.Drive
            DEFINI.DefaultPath = Dir1.Path
            DEFINI.DefaultPattern = FilePattern.Text
            Me.Close()
        ElseIf DEFINI.FileIO = 1 Then


            InputOpen()

            ' Only a successful InputOpen reaches the recent-file list.
            If m_InputOpened Then MIVIRO.m_MruList.Add(DEFINI.LensDataFile)

        ElseIf DEFINI.FileIO = -1 Then


            tempst = FileMei.Text

            ' InStr returns 0 when a character is absent, so the Or of all results is nonzero if
            ' any forbidden character appears.
            If InStr(tempst, "\") Or InStr(tempst, "/") Or InStr(tempst, ":") Or InStr(tempst, "*") Or InStr(tempst, "?") Or InStr(tempst, """") Or InStr(tempst, "<") Or InStr(tempst, ">") Or InStr(tempst, "|") Then
                MsgBox("\ / : * ? "" < > |　はファイル名に使えません")
                FileMei.Focus()
                Exit Sub
            End If
            ' Only the local copy loses its extension, for the checks below; FileMei.Text keeps
            ' it. ".miviro" becomes "" and is rejected, and "a.b.miviro" becomes "a.b".
            If InStr(tempst, ".") > 0 Then
                tempst = Strings.Left(tempst, InStrRev(tempst, ".") - 1)
            End If
            If tempst = "" Then
                MsgBox("ファイル名がありません")
                FileMei.Focus()
                Exit Sub
            End If
            ' Rejects any base name whose last character is a space, not only names made entirely
            ' of spaces. For "ab " the last space is at 3, which equals Len.
            If InStrRev(tempst, " ") = Len(tempst) Then
                MsgBox("ファイル名が空白のみで構成されています")
                FileMei.Focus()
                Exit Sub
            End If

            OutputOpen()

            ' OutputOpen changes LensDataFile only when its save-as open succeeds; otherwise the
            ' earlier value is added.
            MIVIRO.m_MruList.Add(DEFINI.LensDataFile)

        ElseIf DEFINI.FileIO = -11 Then
            OutputOpen()
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Builds the target from Dir1.Path and FileMei.Text. In save-as mode it first confirms
    ''' overwriting a listed file and clearing its read-only flag. It then opens file 6 for output,
    ''' calls Out330 and closes file 6, and records the folder and name as the current data file.
    ''' </summary>
    Private Sub OutputOpen()
        Dim tmp As String
        Dim i As Short
        Dim FileNamaStr As Object
        Dim tempst As String

        Dim TmpFile As String
        Dim atr As System.IO.FileAttributes
        Dim Result_msg As String
        Dim errobj As Exception

        If DEFINI.FileIO = -11 Then
            If Strings.Right(Dir1.Path, 1) = "\" Then
                tempst = Dir1.Path & FileMei.Text
            Else
                tempst = Dir1.Path & "\" & FileMei.Text
            End If
            Try
                ' OpenMode.Output creates the file, or empties it if it already exists.
                FileOpen(6, tempst, OpenMode.Output)
            Catch ex As Exception
                errobj = ex
                MsgBox("レンズファイルが開けません", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Exit Sub
            End Try
        Else
            If Strings.Right(Dir1.Path, 1) = "\" Then
                tempst = Dir1.Path & FileMei.Text
            Else
                tempst = Dir1.Path & "\" & FileMei.Text
            End If

            ' Upper-cased because Windows file names are case-insensitive, so "A.MIVIRO" and "a.miviro"
            ' count as the same file.
            tmp = UCase(tempst)

            If DEFINI.FileIO = -1 Then
                ' Only names listed in File1 are compared, so the filter matters. With pattern
                ' "*.txt", an existing "a.miviro" is not found and no confirmation is asked.
                For i = 0 To File1.Items.Count - 1
                    If Strings.Right(Dir1.Path, 1) = "\" Then
                        FileNamaStr = UCase(Dir1.Path & File1.Items(i))
                    Else
                        FileNamaStr = UCase(Dir1.Path & "\" & File1.Items(i))
                    End If
                    If tmp = FileNamaStr Then
                        Result_msg = MsgBox("同じ名前のファイルがあります。" & vbLf & "上書きしていいですか", MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1)
                        If Result_msg = MsgBoxResult.Cancel Then
                            FileMei.Focus()
                            Exit Sub
                        End If

                        ' tmp is the upper-cased path; it still reaches the same file, because
                        ' Windows paths ignore case.
                        atr = System.IO.File.GetAttributes(tmp)
                        If (atr And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                            Result_msg = MsgBox("読み取り専用属性があります。" & vbLf & "読み取り専用属性を削除していいですか", MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1)
                            If Result_msg = MsgBoxResult.Cancel Then
                                FileMei.Focus()
                                Exit Sub
                            End If
                            ' Clears only the ReadOnly bit and keeps every other attribute.
                            System.IO.File.SetAttributes(tmp, atr And Not System.IO.FileAttributes.ReadOnly)
                        End If
                    End If
                Next
            End If

            TmpFile = tempst

            Try
                FileOpen(6, tempst, OpenMode.Output)
            Catch ex As Exception
                errobj = ex
                tempst = TmpFile
                MsgBox("レンズファイルが開けません", MsgBoxStyle.OkOnly, DEFINI.AppName)
                FileClose(5)
                Exit Sub
            End Try

            'タイトルバー表示の切り換え
            MIVIRO.Text = DEFINI.AppName & " [" & tempst & "]"
            DEFINI.LensDataFile = tempst

        End If
        'Write LensData file

        DEFINI.Extension = UCase(Strings.Right(tempst, 3))

        If DEFINI.Extension = "ALF" Then


            DEFINI.Out330()


            FileClose(6)

            ' Refreshing makes a newly created file appear in the list.
            File1.Refresh()
            DEFINI.CurDataDir = Dir1.Path
            DEFINI.CurDataFile = FileMei.Text

            Me.Close()

        ElseIf DEFINI.Extension = "MOS" Then


            DEFINI.Out330()

            FileClose(6)

            File1.Refresh()
            DEFINI.CurDataDir = Dir1.Path
            DEFINI.CurDataFile = FileMei.Text
            Me.Close()
        ElseIf DEFINI.Extension = "TXT" Then

            DEFINI.Out330()


            FileClose(6)

            File1.Refresh()
            DEFINI.CurDataDir = Dir1.Path
            DEFINI.CurDataFile = FileMei.Text
            Me.Close()
        Else
            DEFINI.Out330()
            FileClose(6)
            File1.Refresh()
            DEFINI.CurDataDir = Dir1.Path
            DEFINI.CurDataFile = FileMei.Text
            Me.Close()
        End If

    End Sub

	Private WithEvents m_MruList As MruList

	Private m_InputOpened As Boolean

	Private m_MenuItems As Collection


End Class
