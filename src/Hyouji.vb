' Runs a result window that shows lens data and lets the user copy it, save it to a text file
' under SavePath, or open the LensMoveG graph. The global Mokuteki picks the mode: 11 shows the
' graph command and saves move data, 2 hides the graph and saves component data, 1 shows the graph
' without changing captions, and any other value hides it. Copy and both save routines build their
' text through MemoryClip or MemoryClip_English, chosen by ComAnalysis.Language. Load places and
' sizes the window from offsets kept in ComAnalysis, and FormClosed writes them back and undoes
' Load's disabling of MIVIRO.
Option Strict Off
Option Explicit On
Friend Class Hyouji
	Inherits System.Windows.Forms.Form
	
	
	
	'UPGRADE_NOTE: DrawP イベント DrawP.Change はアップグレードされませんでした。 詳細は、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
	
    Private Sub SavePosition()
        ' Writes the displayed position or component text to one file, replacing any earlier
        ' content because the file is opened for Output, and reports success or failure by message
        ' box.
        Dim TempPath As String
        Dim LENSd As String = ""
        On Error GoTo ErrorHandler
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Mokuteki 2 selects the component file name, and every other mode that reaches here
        ' writes the position file, so a new mode needs its own branch here.
        If Mokuteki = 2 Then
            TempPath = SavePath & "\LensComponentData.txt"
        Else
            TempPath = SavePath & "\LensPositionData.txt"
        End If
        'UPGRADE_WARNING: オープン ステートメントの ファイル名の拡張子は、Visual Basic .NET では異なっています。 詳細は、'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
        FileOpen(9, TempPath, OpenMode.Output)
        ' Passing 1 asks the builder to put the text into LENSd, which is then written with one
        ' PrintLine; Copy passes 0 instead and ignores LENSd.
        If ComAnalysis.Language = "ENG" Then
            Call MemoryClip_English(LENSd, 1)     'Modify Jan. 27
        Else
            Call MemoryClip(LENSd, 1)     'Modify Jan. 27
        End If
        'UPGRADE_WARNING: Print は新しい動作をサポートしています。 詳細は、'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="92AFD64C-4C9E-475A-AA7A-BF99C9934417"' をクリックしてください。
        PrintLine(9, LENSd)
        FileClose(9)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If ComAnalysis.Language = "ENG" Then
            MsgBox("Saved the displayed data to '" & TempPath & "' file.", MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("表示内容をファイル '" & TempPath & "' に保存しました。", MsgBoxStyle.OkOnly, AppName)
        End If
        Exit Sub

' File number 9 is closed here too, because an error after FileOpen would leave it open and block
' the next save that reuses number 9. Error 76 is the runtime's path-not-found code. This handler
' shows Japanese text whatever the language setting is.
ErrorHandler: 
        System.Windows.Forms.Cursor.Current = Cursors.Default
        FileClose(9)
        If Err().Number = 76 Then
            MsgBox("パスが見つかりません。" & vbCrLf & TempPath, MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました--LensPositionData", MsgBoxStyle.OkOnly, AppName)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as SavePosition but always writes LensMoveData.txt and is reached
    ''' only in mode 11. Its success message names the sav folder instead of the full path.
    ''' </summary>
    Private Sub SaveLensMove()
        Dim TempPath As String
        Dim LENSd As String = ""
        On Error GoTo ErrorHandler
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        TempPath = SavePath & "\LensMoveData.txt"
        'UPGRADE_WARNING: オープン ステートメントの ファイル名の拡張子は、Visual Basic .NET では異なっています。 詳細は、'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
        FileOpen(9, TempPath, OpenMode.Output)
        If ComAnalysis.Language = "ENG" Then
            Call MemoryClip_English(LENSd, 1)     'Modify Jan. 27
        Else
            Call MemoryClip(LENSd, 1)     'Modify Jan. 27
        End If
        'UPGRADE_WARNING: Print は新しい動作をサポートしています。 詳細は、'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="92AFD64C-4C9E-475A-AA7A-BF99C9934417"' をクリックしてください。
        PrintLine(9, LENSd)
        FileClose(9)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If ComAnalysis.Language = "ENG" Then
            MsgBox("Saved the display data to 'LensMoveData.txt' file in 'sav' folder.", MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("表示内容を savフォルダのファイル LensMoveData.txt に保存しました。", MsgBoxStyle.OkOnly, AppName)
        End If
        Exit Sub

' Unlike the handler in SavePosition, this one chooses the message language from
' ComAnalysis.Language.
ErrorHandler: 
        System.Windows.Forms.Cursor.Current = Cursors.Default
        FileClose(9)
        If ComAnalysis.Language = "ENG" Then
            If Err().Number = 76 Then
                MsgBox("File Path not found.r--SaveLensMove" & vbCrLf & TempPath, MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("Unexpected Error--SaveLensMove", MsgBoxStyle.OkOnly, AppName)
            End If
        Else
            If Err().Number = 76 Then
                MsgBox("パスが見つかりません。r--SaveLensMove" & vbCrLf & TempPath, MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("予期しないエラーが発生しましたr--SaveLensMove", MsgBoxStyle.OkOnly, AppName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Trial users (TrialFlag 1) are turned away before any text is built.
    ''' </summary>
    Public Sub Copy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Copy.Click
        If TrialFlag = 1 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Not available for Unregistered uer.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("未登録版ではコピーできません。", MsgBoxStyle.OkOnly, AppName)
            End If
            Exit Sub
        End If
        Dim LENSd As String = ""
        If ComAnalysis.Language = "ENG" Then
            ' With 0 any copying is left to the builder, since LENSd is discarded when this
            ' handler returns.
            Call MemoryClip_English(LENSd, 0)     'Modify Jan. 27
        Else
            Call MemoryClip(LENSd, 0)     'Modify Jan. 27
        End If
    End Sub

    Private Sub Hyouji_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        'UPGRADe ERROr - Handled Sign - Add - Modify Feb. 01, 04

        If TutorialFlag <> 0 Then
            ' A nonzero TutorialFlag disables saving for the whole life of this window, while Copy
            ' stays available.
            SaveLensPosition.Enabled = False
        End If

        ' Only modes 11 and 2 set button captions for the chosen language; mode 1 shows the graph
        ' command but keeps the designer captions.
        If Mokuteki = 11 Then
            MovePlot.Visible = True
            MovePlot.Enabled = True
            If ComAnalysis.Language = "ENG" Then
                _Modoru_1.Text = "Close"
                Copy.Text = "Copy"
                SaveLensPosition.Text = "Save"
                MovePlot.Text = "Graph"
            Else
                _Modoru_1.Text = "閉じる"
                Copy.Text = "コピー"
                SaveLensPosition.Text = "ファイル保存"
                MovePlot.Text = "レンズ移動図"
            End If
        ElseIf Mokuteki = 2 Then
            'UPGRADE_WARNING: フォーム Hyouji.MainMenu1.MovePlot のプロパティの既定値が最新に更新されました。 詳細情報: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            MovePlot.Visible = False
            If ComAnalysis.Language = "ENG" Then
                _Modoru_1.Text = "Close"
                Copy.Text = "Copy"
                SaveLensPosition.Text = "Save"

            Else
                _Modoru_1.Text = "閉じる"
                Copy.Text = "コピー"
                SaveLensPosition.Text = "ファイル保存"
            End If
        ElseIf Mokuteki = 1 Then
            MovePlot.Visible = True
            MovePlot.Enabled = True
        Else
            'UPGRADE_WARNING: フォーム Hyouji.MainMenu1.MovePlot のプロパティの既定値が最新に更新されました。 詳細情報: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            MovePlot.Visible = False
        End If
        ' During a position search this window stays above Tansaku. Otherwise the main MIVIRO window
        ' is disabled so this one behaves as modal, and FormClosed enables MIVIRO again.
        If Tansaku.Visible Then
            Me.TopMost = True
        Else
            If MIVIRO.Enabled = True Then MIVIRO.Enabled = False
        End If

        ' A manual start position is needed so that the Top and Left set below are used instead of
        ' a position Windows picks.
        Me.StartPosition = FormStartPosition.Manual
        ' For example, MIVIRO.Top = 100 and OutHOY = 30 give Top = 130.
        Me.Top = MIVIRO.Top + ComAnalysis.OutHOY
        Me.Left = MIVIRO.Left + ComAnalysis.OutHOX

        ' Size comes from the values FormClosed stored the last time this window closed.
        Me.Width = ComAnalysis.HyoujiWidth
        Me.Height = ComAnalysis.HyoujiHeight

    End Sub

    Private Sub Hyouji_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' UPPGRADE ERROR - Handled Sign - Add - Modify Feb 01, 04

        ComAnalysis.OutHOY = Me.Top - MIVIRO.Top
        ComAnalysis.OutHOX = Me.Left - MIVIRO.Left


        ' Offsets are kept relative to the main window. A form closed within 50 pixels of a
        ' primary screen edge resets its offset to 30, so the next Load does not place it off
        ' screen. For example, with Top = 20 the stored OutHOY becomes 30, whatever MIVIRO.Top is.
        If Me.Top <= 50 Then ComAnalysis.OutHOY = 30
        ' With a primary screen 1080 pixels high, any Top of 1030 or more also resets OutHOY to
        ' 30.
        If Me.Top >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - 50 Then ComAnalysis.OutHOY = 30
        If Me.Left <= 50 Then ComAnalysis.OutHOX = 30
        If Me.Left >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - 50 Then ComAnalysis.OutHOX = 30

        ComAnalysis.HyoujiWidth = Me.Width
        ComAnalysis.HyoujiHeight = Me.Height

        ' Closing the graph here covers every way this form can close, not only the Modoru button.
        LensMoveG.Close()

        ' When Tansaku is hidden the stored position count is cleared, so a later MovePlot click
        ' is refused until two or more positions exist again; during a search the count is kept.
        If Tansaku.Visible = False Then
            MaxDataMemory = 0
        End If

        ' LensDrawG is enabled again only when ComAnalysis.LensDrawnFlag is 1, and focus returns
        ' to MIVIRO.Lens.
        If Tansaku.Visible = False Then
            MIVIRO.Enabled = True
            If ComAnalysis.LensDrawnFlag = 1 Then
                LensDrawG.Enabled = True
            End If
            MIVIRO.Lens.Focus()
        End If
    End Sub

    Public Sub Modoru_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Modoru.Click
        Dim Index As Short = Modoru.GetIndex(eventSender)
        LensMoveG.Close()
        If Tansaku.Visible Then    'if shown during "Position Exploice" function, ..Tansaku field is active, ..MIVIRO field is not active.
            ' Tansaku is activated after this form closes, so focus goes back to the search
            ' window.
            Me.Close()
            Tansaku.Activate()
        Else   ' shown during other functions, ..MIVIRO is active, ..Tansaku does not exist
            ' Me.Close raises FormClosed, which enables MIVIRO again when Tansaku is hidden, so
            ' the Activate call below reaches an enabled window.
            Me.Close()
            MIVIRO.Activate()
        End If
    End Sub

    Public Sub MovePlot_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MovePlot.Click

        ' MaxDataMemory is the count of stored positions, and a graph needs at least two, so a
        ' count of 0 or 1 stops here.
        If MaxDataMemory < 2 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("More than 2 position data needed to draw graph.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("グラフを描くためには二つ以上のポジションデータが必要です", MsgBoxStyle.OkOnly, AppName)
            End If
            Exit Sub
        End If

        LensMoveG.Show()
        ' CBool(1) is True, so the graph stays above the other windows.
        LensMoveG.TopMost = CBool(1)

    End Sub

    Public Sub SaveLensPosition_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SaveLensPosition.Click
        If TrialFlag = 1 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Not available for Unregistered uer.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("未登録版ではファイル保存できません。", MsgBoxStyle.OkOnly, AppName)
            End If
            Exit Sub
        End If
        ' Mode 11 saves move data, and every other mode goes to SavePosition, which chooses
        ' between the component and position files.
        If Mokuteki = 11 Then SaveLensMove() : Exit Sub
        Call SavePosition()
    End Sub
End Class
