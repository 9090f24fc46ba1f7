' Handles four main-form commands and holds a private routine that loads a coefficient table from
' a text file. The spot and ray-trace handlers share one gate before they set the shared mode
' values and open their window. Lens data must be open, Rn(Msurf - 1, 1) must have absolute value
' 1, and ir must be zero after DEFINI.ConfirmE. The user-info handler takes the C drive serial
' number as the host ID and copies it to the clipboard. It then either reports trial status or
' checks the license term and shows the licensee details. Every message is in English when
' ComAnalysis.Language equals "ENG" and in Japanese otherwise.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices

Partial Friend Class MIVIRO

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the multi-field spot evaluation dialog. It refuses while lens data is closed (EditOpen
    ''' 0) or while a spreadsheet cell holds input not yet confirmed (EditOpen 1 with TempText
    ''' non-empty).
    ''' </summary>
    Public Sub SpotMulti_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SpotMulti.Click

        Dim msg As String
        If ComAnalysis.Language = "ENG" Then
            If EditOpen = 0 Then MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName) : Exit Sub
            If EditOpen = 1 And TempText <> "" Then
                msg = "Before leaving spreadsheet cell, "
                msg = msg & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(msg, MsgBoxStyle.Critical, AppName) : Exit Sub
            End If
        Else
            If EditOpen = 0 Then MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName) : Exit Sub
            If EditOpen = 1 And TempText <> "" Then
                msg = "データセルに入力中です。"
                msg = msg & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(msg, MsgBoxStyle.Critical, AppName) : Exit Sub
            End If
        End If

        Dim ir As Short, ic As Short
        ' If the absolute value is not 1, the handler reports that the image-space medium must be
        ' air and stops. It first moves the grid cursor to column 4 of the second-to-last row,
        ' which is row index 8 when the grid has 10 rows.
        If Math.Abs(Rn(Msurf - 1, 1)) = 1 Then
            GoTo SMCONTI
        Else
            LDrow = Lens.RowCount() - 2 : LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, AppName)
            End If
            Me.Lens.CurrentCell = Lens.Item(LDcol, LDrow) : Exit Sub
        End If
SMCONTI:
        ' ConfirmE runs only after the medium check passes, and any nonzero ir after it ends the
        ' handler without opening the dialog.
        Call DEFINI.ConfirmE(ic, ir)
        If ir <> 0 Then Exit Sub

        ' These values and DefocusZ are written before ShowDialog. ShowDialog blocks until the
        ' dialog closes, so the values stay in place for the whole time it is open.
        RayInterFace = 2                   '計算レンズ
        EvalInterFace = 2                  '計算レンズ
        PlotSingleRayFlag = 0              '計算レンズ
        DefocusZ = 0#                      '計算レンズ

        ' The Manual start position lets the Top and Left offsets take effect. They place the 630
        ' by 320 dialog 30 pixels below and right of the main form's corner, and MultiComaSpot is
        ' set to 1 just before it opens.
        My.Forms.RayEval2G.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        My.Forms.RayEval2G.Top = Me.Top + 30
        My.Forms.RayEval2G.Left = Me.Left + 30
        My.Forms.RayEval2G.Width = 630
        My.Forms.RayEval2G.Height = 320
        ComAnalysis.MultiComaSpot = 1
        My.Forms.RayEval2G.ShowDialog()

    End Sub

    ''' <summary>
    ''' Opens the ray-trace view behind the same open-data, medium and ConfirmE gate as the spot
    ''' command, but without the pending cell-edit check. It then sets both interface values to 0
    ''' instead of 2 and calls RayTraceOpen.
    ''' </summary>
    Private Sub TraButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TraButton.Click

        If EditOpen = 0 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Lens data is not opened.", MsgBoxStyle.Critical, AppName) : Exit Sub
            Else
                MsgBox("レンズデータが開かれていません。", MsgBoxStyle.Critical, AppName) : Exit Sub
            End If
        End If

        Dim ir As Short, ic As Short
        If Math.Abs(Rn(Msurf - 1, 1)) = 1 Then
            GoTo TRCONTI
        Else
            LDrow = Lens.RowCount() - 2 : LDcol = 4
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Medium of image space must be air.", MsgBoxStyle.Critical, AppName)
            Else
                MsgBox("像空間の媒質は空気の必要があります。", MsgBoxStyle.Critical, AppName)
            End If
            Me.Lens.CurrentCell = Lens.Item(LDcol, LDrow) : Exit Sub
        End If
TRCONTI:
        Call DEFINI.ConfirmE(ic, ir)
        If ir <> 0 Then Exit Sub

        RayInterFace = 0
        EvalInterFace = 0
        PlotSingleRayFlag = 0
        Call RayTraceOpen()

    End Sub

    ''' <summary>
    ''' Shows license details. Input still pending in a cell blocks it, as in the spot command.
    ''' </summary>
    Public Sub UserInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UserInfo.Click

        Dim msg1 As String
        If EditOpen = 1 And TempText <> "" Then
            If ComAnalysis.Language = "ENG" Then
                msg1 = "Before leaving spreadsheet cell, "
                msg1 = msg1 & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
            Else
                msg1 = "データセルに入力中です。"
                msg1 = msg1 & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
            End If
            MsgBox(msg1, MsgBoxStyle.Critical, AppName) : Exit Sub
        End If

        ' Trial branch: reports unregistered status with the expiry read from TermLimitV as an OLE
        ' Automation date. It copies the host ID text to the clipboard and returns before the
        ' drive-serial check and term enforcement below.
        If TrialFlag = 1 Then
            Dim fsoishi As Object
            fsoishi = CreateObject("Scripting.FileSystemObject")
            Dim DO3ishi, IDishi, tempishi, IDFishi, idTypeishi
            DO3ishi = fsoishi.GetDrive("C")
            ' The host ID is the absolute value of the C drive's volume serial number from the
            ' Scripting.FileSystemObject COM object, so a serial of -123 shows as 123.
            IDishi = Math.Abs(DO3ishi.SerialNumber)
            IDFishi = IDishi
            tempishi = DateTime.FromOADate(TermLimitV)
            If ComAnalysis.Language = "ENG" Then
                idTypeishi = "Unregistered user."
                idTypeishi = idTypeishi & vbCrLf & "Expiration Date: " & tempishi
            Else
                idTypeishi = "ユーザは未登録です。"
                idTypeishi = idTypeishi & vbCrLf & "有効期限: " & tempishi
            End If

            Dim MSGishi As String
            Dim MSGhostishi As Object
            MSGhostishi = ""
            If ComAnalysis.Language = "ENG" Then
                MSGhostishi = "Host ID : " & IDFishi
            Else
                MSGhostishi = "ホストID : " & IDFishi
            End If
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(MSGhostishi)

            If ComAnalysis.Language = "ENG" Then
                idTypeishi = idTypeishi & vbCrLf & "  Host ID  = " & IDFishi
                idTypeishi = idTypeishi & vbCrLf & vbCrLf & "Saved the above Host ID to Windows Clipboard."
                idTypeishi = idTypeishi & vbCrLf & "Host ID is needed for user registration."
            Else
                idTypeishi = idTypeishi & vbCrLf & "  ホストID  = " & IDFishi
                idTypeishi = idTypeishi & vbCrLf & vbCrLf & "上記ホストIDをWindowsのクリップボードに保存しました。"
                idTypeishi = idTypeishi & vbCrLf & "ホストIDはユーザ登録に必要です。"
            End If

            MSGishi = AppName
            MsgBox(idTypeishi, MsgBoxStyle.OkOnly, MSGishi)
            Exit Sub
        End If

        Dim DO3, DO33, ID, ID2
        Dim temp As String
        Dim MSG, MSGhost As Object
        Dim temp2 As Integer
        Dim fso As Object
        ' DLLflag selects where the drive-serial check runs: 0 uses DEFINI's own routine, and any
        ' other value passes the release stage, language and DEFINI license fields to
        ' CheckDrive.Common. DO33 holds the result tested below.
        If DLLflag = 0 Then
            DO33 = DEFINI.Check2DriveSerial()
        Else
            Dim XX As New CheckDrive.Common()
            DO33 = XX.Check2DriveSerial(RelStageFlag, ComAnalysis.Language, DEFINI.UserInfo1, DEFINI.UserInfo2, DEFINI.UserInfo3, DEFINI.TermDates1, DEFINI.TermDates2, DEFINI.UserRandom, DEFINI.HostEther, DEFINI.IssueDateV, DEFINI.TermLimitV, DEFINI.BaseDateV)
        End If
        temp2 = TermLimitV
        temp = DateTime.FromOADate(TermLimitV)

        fso = CreateObject("Scripting.FileSystemObject")
        DO3 = fso.GetDrive("C")
        ID = Math.Abs(DO3.SerialNumber)
        ID2 = ID

        ' The clipboard is overwritten with the host ID line before the license checks, so it
        ' holds the ID even when the program ends a few lines later.
        MSGhost = ""
        If ComAnalysis.Language = "ENG" Then
            MSGhost = "Hoset ID = " & ID2
        Else
            MSGhost = "ホストID = " & ID2
        End If
        My.Computer.Clipboard.Clear()
        My.Computer.Clipboard.SetText(MSGhost)

        ' A check result below 2 ends the whole application at once through End, with no message
        ' shown.
        If DO33 < 2 Then End
        ' A term earlier than today's date ends the application after a notice. A term at or past
        ' the far-future cutoff counts as open-ended, and temp is replaced by the language's
        ' not-specified text.
        If DateTime.FromOADate(TermLimitV) < DateValue(Now) Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Out of licensed term." & vbCrLf & "Program terminates.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("ライセンスの有効期限が切れています。" & vbCrLf & "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
            End If
            End

        ElseIf DateTime.FromOADate(TermLimitV) >= DateValue("2099/01/01") Then
            If ComAnalysis.Language = "ENG" Then
                temp = "Not Specified"
            Else
                temp = "設定なし"
            End If
        End If

        ' The licensed-term line is left out when temp equals the not-specified text, so these
        ' comparisons must match the exact strings assigned above for each language.
        If ComAnalysis.Language = "ENG" Then
            MSG = "This software is licensed to the following user." & vbCrLf
        Else
            MSG = "このソフトウェアは次の方にライセンスされています。" & vbCrLf
        End If
        MSG = MSG & UserInfo1 & vbCrLf
        MSG = MSG & UserInfo2 & vbCrLf
        MSG = MSG & UserInfo3 & vbCrLf
        If ComAnalysis.Language = "ENG" Then
            MSG = MSG & "Issued date of license: " & DateTime.FromOADate(IssueDateV) & vbCrLf
            If temp <> "Not Specified" Then MSG = MSG & "Licensed Term: " & temp
            MSG = MSG & vbCrLf & "Host ID: " & ID2
        Else
            MSG = MSG & "ライセンス発行日：" & DateTime.FromOADate(IssueDateV) & vbCrLf
            If temp <> "設定なし" Then MSG = MSG & "ライセンス有効期限：" & temp
            MSG = MSG & vbCrLf & "ホストID : " & ID2
        End If
        MsgBox(MSG, MsgBoxStyle.OkOnly, AppName)

    End Sub

    ''' <summary>
    ''' Fills 15 sample X/Y pairs and two starting values in AspTheta. It then reads three header
    ''' numbers and a list of values from c:\MIVIRO\R_data.txt into the static slope array.
    ''' </summary>
    Private Sub Regress()
        Static offsetc, DegreeOfFreedom As Short
        Static slopec As Double, AbsParameter As Object
        Static slope(100) As Double
        Static J As Object
        ' NOBS is set to 15, matching the fifteen pairs below, while NPARM starts at 2 and is read
        ' again from the file.
        NOBS = 15 : NPARM = 2

        offsetc = NPARM : DegreeOfFreedom = offsetc * NPARM
        slopec = 5.6789 : AbsParameter = 8888
        AspTheta(1) = 60 : AspTheta(2) = -0.03
        Ydata(1) = 54 : Ydata(2) = 50 : Ydata(3) = 45 : Ydata(4) = 37
        Ydata(5) = 35 : Ydata(6) = 25 : Ydata(7) = 20 : Ydata(8) = 16
        Ydata(9) = 18 : Ydata(10) = 13 : Ydata(11) = 8 : Ydata(12) = 11
        Ydata(13) = 8 : Ydata(14) = 4 : Ydata(15) = 6
        Xdata(1) = 2 : Xdata(2) = 5 : Xdata(3) = 7 : Xdata(4) = 10
        Xdata(5) = 14 : Xdata(6) = 19 : Xdata(7) = 26 : Xdata(8) = 31
        Xdata(9) = 34 : Xdata(10) = 38 : Xdata(11) = 45 : Xdata(12) = 52
        Xdata(13) = 53 : Xdata(14) = 60 : Xdata(15) = 65

        FileOpen(9, "c:\MIVIRO\R_data.txt", OpenMode.Input)
        ' File number 9 is closed in Finally, so a failed read does not leave it open. The header
        ' replaces offsetc, NPARM and DegreeOfFreedom, and the loop reads DegreeOfFreedom values
        ' into slope(1) onward, leaving slope(0) unused.
        Try
            Input(9, offsetc) : Input(9, NPARM) : Input(9, DegreeOfFreedom)
            J = 0
            While J < DegreeOfFreedom
                J = J + 1
                Input(9, slope(J))
            End While
        Finally
            FileClose(9)
        End Try
        ' The message treats slope as a table NPARM wide, laid out row by row from index 1. With
        ' NPARM read as 2, r11, r12, r21 and r22 come from slope(1), slope(2), slope(3) and
        ' slope(4).
        MsgBox("r11=" & slope(NPARM * 0 + 1) & vbCrLf & "r12= " & slope(NPARM * 0 + 2) & vbCrLf & "r21=" & slope(NPARM * 1 + 1) & vbCrLf & "r22= " & slope(NPARM * 1 + 2) & vbCrLf, MsgBoxStyle.OkOnly, AppName)

    End Sub
End Class
