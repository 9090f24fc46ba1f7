' Sets up and tears down a report window of aberration graphs and lens drawings, and pans or zooms
' the lens drawing on demand. Load hides the drawing panels, localizes captions, points help at a
' file beside the executable, closes an open lens drawing window while remembering where it was,
' runs the calculations chosen by GraphReportFlag and stamps creator and time text. FormClosed
' undoes this: it resets the flags, re-enables MIVIRO and reshows the lens drawing. Each pan and
' zoom handler checks the same stop condition, changes shared offset or scale globals, then
' redraws in one fixed order.
Option Strict Off
Option Explicit On
Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once as the form loads; its results go into shared globals and controls rather than a
    ''' return value, and a nonzero code from SchemeCalcMultiFanSpot ends it early at gaibuError.
    ''' </summary>
    Private Sub GraphReport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Status code filled in by the calculation calls; it starts at 0, and a nonzero value
        ' after SchemeCalcMultiFanSpot sends control to gaibuError, which appends the number to
        ' the message shown to the user.
        Dim j As Short

        '光路図用隠し
        DrawP.Visible = False
        DrawR.Visible = False
        DrawQ.Visible = False

        DrawU.Visible = False
        DrawT.Visible = False

        '解説用テキスト
        FreeText.Visible = False

        ' Only the vertical position is fixed here, so the report opens against the top edge of
        ' the screen while its left edge stays wherever Windows places it.
        Me.Top = 0

        'User Scale
        AbeScale.Visible = True


        '最大サイズでは表示せず、ウィンドウに収める。必ずWindow State= Maximulezedで起動する
        Me.MaximizeBox = Not Me.MaximizeBox

        'HELPが呼び出された場合
        Dim DestFile1 As System.IO.FileInfo

        DestFile1 = New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)


        ' The help file is looked up in an hlp folder next to the running executable; an
        ' executable in folder X gives X\hlp\MIVIRO.chm.
        HelpProvider1.HelpNamespace = DestFile1.Directory.FullName & "\hlp\MIVIRO.chm"

        ' TopicId navigation makes the keyword set on the next line be treated as a numeric topic
        ' ID rather than as search text.
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TopicId)
        ' F1が押された場合に表示するトピックのIDを設定する
        HelpProvider1.SetHelpKeyword(Me, CStr(18001))

        HelpMenu.Visible = True
        DrawOption.Visible = True

        '光路図が描画されていたら一時閉じる
        '光路図一時クローズフラグ
        If LensDrawnFlag = 1 Then
            ' The flag and the saved position let FormClosed reopen the lens drawing where it was;
            ' once LensDrawG is closed, only these globals hold its place.
            LensDrawnOrigFlag = 1
            LensDrawnOrigTop = LensDrawG.Top
            LensDrawnOrigLeft = LensDrawG.Left
            LensDrawG.Close()
        End If
        '英語対応
        If Language = "ENG" Then

            Me.Text = "Graphic Report"

            MnuClose.Text = "Close"
            DrawOption.Text = "Lens Drawing Option"
            CopyGraph.Text = "Copy"
            AbeScale.Text = "Graph Scale"
            HelpMenu.Text = "Help"

        Else

            Me.Text = "一覧グラフ"

            MnuClose.Text = "閉じる"
            DrawOption.Text = "光路図描画条件"
            CopyGraph.Text = "コピー"
            AbeScale.Text = "グラフスケール"
            HelpMenu.Text = "ヘルプ"

        End If

        ' Surfaces run from 1 up to Msurf - 1; for example Msurf = 8 gives surfaces 1 to 7.
        LenStaSurf = 1
        LenEndSurf = Msurf - 1

        '------------------------------------
        'fylおよびCv最適化用
        DrawU.Height = DrawP.Height
        DrawU.Top = 30
        ' DrawU takes the right half of the client area: with a client width of 900, Left and
        ' Width both become 450, and its height copies DrawP's.
        DrawU.Left = Me.ClientRectangle.Width * 0.5
        DrawU.Width = Me.ClientRectangle.Width * 0.5


        ' GraphReportFlag picks two calculation passes: flag 1 runs SchemeCalcMultiFanSpot with
        ' MultiComaSpot 0 and then 1; flag 2 runs it with 1 and then ExeMMTF; flag 3 runs it with
        ' 0 and then ExeMMTF. Any other value skips both passes and only lays out and labels the
        ' form.
        If GraphReportFlag = 1 Or GraphReportFlag = 3 Then
            '３次収差計算による収差計算

            MultiComaSpot = 0
            ' MultiComaSpot is set just before each call, since the call takes only the status
            ' argument; the second pass sets it again before calling once more.
            Call SchemeCalcMultiFanSpot(j)
            If j <> 0 Then GoTo gaibuError

        ElseIf GraphReportFlag = 2 Then
            '二次収差計算による収差計算

            MultiComaSpot = 1
            Call SchemeCalcMultiFanSpot(j)
            If j <> 0 Then GoTo gaibuError

        End If

        ' DrawT shares DrawR's vertical band and, like DrawU, fills the right half of the client
        ' width.
        DrawT.Top = DrawR.Top
        DrawT.Height = DrawR.Height
        DrawT.Left = Me.ClientRectangle.Width * 0.5
        DrawT.Width = Me.ClientRectangle.Width * 0.5

        ' Second pass: for flag 1 the same calculation is repeated with MultiComaSpot switched to
        ' 1.
        If GraphReportFlag = 1 Then 'Coma fullflag=1 対称コマ Spotflag=1 ４視野スポット

            ' 対称コマのフラグをセット
            MultiComaSpot = 1
            Call SchemeCalcMultiFanSpot(j)
            If j <> 0 Then GoTo gaibuError

        ElseIf GraphReportFlag = 2 Or GraphReportFlag = 3 Then '単収差f-y線図　FULLFLAG=0でphase corrector 補正の効果
            'チルト補正レンズの場合、非対称コマは収差をT面、収差Rは補正後を計算する

            RayInterFace = 7    ' 1=Touch rays for Emission Font =7 USer　
            EvalInterFace = 7

            FftDirectFlag = 0
            ' FftDirectFlag is reset to 0 on every load and becomes 1 only when GRMMTF is nonzero:
            ' GRMMTF = 0 leaves 0, GRMMTF = 2 gives 1.
            If GRMMTF <> 0 Then FftDirectFlag = 1

            ' PaintOrResize is a shared string set ahead of ExeMMTF, and it keeps the value
            ' "Paint" after Load returns.
            PaintOrResize = "Paint"

            Call ExeMMTF(j)

        End If

        '-------------------------------------------

        Call DispPxtGrep()
        ' ParaxText.Text is read after DispPxtGrep, so ParaText receives whatever that call left
        ' in the box.
        ParaText = ParaxText.Text

        '作成日時
        Dim NowTime As Date = Date.Now
        ' In a .NET custom format, / and : are replaced by the current culture's date and time
        ' separators, so the stamp can look different between machines; HH gives a 24-hour clock,
        ' as in 14:05:09.
        Dim TimeYXIkitu As String = NowTime.ToString("yyyy/MM/dd HH:mm:ss")

        If Language = "ENG" Then
            ' TrialFlag = 1 replaces the user name with a fixed unregistered label; otherwise
            ' UserInfo2 is printed before UserInfo1, then the timestamp on a second line.
            If TrialFlag = 1 Then
                FreeText.Text = "Designer: Not Official User  " & ControlChars.NewLine & _
               " Date Time: " & TimeYXIkitu
            Else
                FreeText.Text = " Designer: " & UserInfo2 & "  " & UserInfo1 & ControlChars.NewLine & _
                " Date Time: " & TimeYXIkitu
            End If

        Else

            If TrialFlag = 1 Then

                FreeText.Text = " 作成者：未登録ユーザ  " & ControlChars.NewLine & _
               " Date Time:" & TimeYXIkitu
            Else

                FreeText.Text = " 作成者：" & UserInfo2 & "  " & UserInfo1 & ControlChars.NewLine & _
                " 作成日時：" & TimeYXIkitu

            End If

        End If

        ' UserText keeps the same creator and time text as FreeText, which stays hidden.
        UserText = FreeText.Text
        ' TopMost keeps this report above other windows until it closes.
        Me.TopMost = True
        ' Exit Sub keeps the normal path from falling through into the error label.
        Exit Sub

' Reached only when j is nonzero; the DrawT layout, any later calculation pass, the creator text
' and TopMost are all skipped, and only the message with the code is shown.
gaibuError:
        If Language = "ENG" Then
            MsgBox("Unexpected Error.--GraphReport_Load--" & j, MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました--GraphReport_Load--" & j, MsgBoxStyle.OkOnly, AppName)
        End If


    End Sub

    ''' <summary>
    ''' Runs after the form closes, whether through MnuClose or otherwise, and hands control back to
    ''' MIVIRO.
    ''' </summary>
    Private Sub GraphReport_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


        ' Offsets are measured from MIVIRO's top-left corner; for example, this form at Top 150
        ' with MIVIRO at Top 100 gives OutLY = 50.
        OutLY = Me.Top - MIVIRO.Top
        OutLX = Me.Left - MIVIRO.Left

        ' Clearing both flags marks that no graph report is active any longer.
        GraphReportFlag = 0
        GraphInterface = 0
        MIVIRO.Enabled = True

        ' True only when Load closed the lens drawing window; OutLY and OutLX are then overwritten
        ' with that window's saved offsets, so the final values describe the lens drawing, not
        ' this report.
        If LensDrawnOrigFlag = 1 Then

            LensDrawG.TopMost = True
            ' Resetting the flag means a later close with no lens drawing open will not reshow
            ' one.
            LensDrawnOrigFlag = 0
            LensDrawG.Enabled = True

            OutLY = LensDrawnOrigTop - MIVIRO.Top
            OutLX = LensDrawnOrigLeft - MIVIRO.Left

            LensDrawG.Show()

        End If

        ' Focus returns to the Lens grid at the cell given by LDcol and LDrow, with the column
        ' argument passed first.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens(LDcol, LDrow)
        MIVIRO.Lens.Focus()

    End Sub


    ''' <summary>
    ''' Zooms in for one redraw only: the scale is multiplied by 1 + DrawZoomFactor while drawing
    ''' and then put back, so this handler leaves DrawScaleFactor as it found it. For example, a
    ''' scale of 1 with a factor of 0.25 draws at 1.25 and returns to 1.
    ''' </summary>
    Public Sub MnuZoomIn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuZoomIn.Click
        Dim s As String, tempScaleFactor As Double

        ' Guard shared by every pan and zoom handler: when Th(0) + EntPupil lies within 1e-6 of
        ' zero, the handler shows a message, sets SCY1 to 0 and draws nothing. For example, Th(0)
        ' = 50 with EntPupil = -50 trips it.
        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If
            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0
            Exit Sub
        End If

        tempScaleFactor = DrawScaleFactor
        DrawScaleFactor = DrawScaleFactor * (1 + DrawZoomFactor)
        '10/1/26
        DrawBase()
        ' Every handler here redraws in the same order: DrawBase, DrawBaseQ and DrawLensData, then
        ' the rays; keep that order when adding steps.
        DrawBaseQ()
        DrawLensData()

        ' Rays are drawn only when LenRayPlot is 1. DrawRaysAplanatic is used only when RayAiming
        ' is not 1 and AplanaticAiming is nonzero; every other case uses DrawRays.
        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If

        ' Restoring the saved value after all the drawing calls is what limits the enlarged factor
        ' to this one redraw.
        DrawScaleFactor = tempScaleFactor

    End Sub

    ''' <summary>
    ''' Mirror of MnuZoomIn_Click using 1 - DrawZoomFactor; a scale of 1 with a factor of 0.25 draws
    ''' once at 0.75. A DrawZoomFactor of 1 or more would give a zero or negative scale.
    ''' </summary>
    Public Sub MnuZoomOut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuZoomOut.Click
        Dim s As String, tempScaleFactor As Double
        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then

                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If
            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0
            Exit Sub
        End If

        tempScaleFactor = DrawScaleFactor
        DrawScaleFactor = DrawScaleFactor * (1 - DrawZoomFactor)
        '10/1/26
        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If

            End If
        End If


        DrawScaleFactor = tempScaleFactor

    End Sub

    ''' <summary>
    ''' Full reset: clears both pan offsets, sets the scale to 1 and restores LenSca from
    ''' LenScaOrigin before redrawing; DrawP_DoubleClick and ToOrig do the same.
    ''' </summary>
    Public Sub MnuZoomOutDefault_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuZoomOutDefault.Click
        Dim s As String

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If

            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0

            Exit Sub
        End If

        as_xzero_move = 0
        as_yzero_move = 0
        DrawScaleFactor = 1

        LenSca = LenScaOrigin
        '10/1/26
        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If

            End If
        End If

    End Sub


    ''' <summary>
    ''' Pans by a fraction of the drawing box: as_yzero_move grows by DrawP.Height * DrawMoveFactor,
    ''' so 400 * 0.1 adds 40 per click, and the offset keeps accumulating across clicks.
    ''' </summary>
    Public Sub MoveDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveDown.Click
        Dim s As String

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If

            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0
            Exit Sub
        End If

        as_yzero_move = as_yzero_move + DrawP.Height * DrawMoveFactor
        ' Panning also resets DrawScaleFactor to 1, so a pan made after a zoom redraws at unit
        ' scale.
        DrawScaleFactor = 1
        ' 10/1/26
        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' Subtracts DrawP.Width * DrawMoveFactor from as_xzero_move; MoveRight adds the same step, so
    ''' one click each way returns to the same offset.
    ''' </summary>
    Public Sub MoveLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveLeft.Click
        Dim s As String

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If
            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0
            Exit Sub
        End If



        as_xzero_move = as_xzero_move - DrawP.Width * DrawMoveFactor
        DrawScaleFactor = 1
        '10/1/26
        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds one horizontal step to as_xzero_move, the opposite sign of MoveLeft_Click.
    ''' </summary>
    Public Sub MoveRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveRight.Click
        Dim s As String

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If
            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0
            Exit Sub
        End If


        as_xzero_move = as_xzero_move + DrawP.Width * DrawMoveFactor
        DrawScaleFactor = 1
        '10/1/26
        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' Subtracts one DrawP.Height step from as_yzero_move, the opposite sign of MoveDown_Click.
    ''' </summary>
    Public Sub MoveUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveUp.Click
        Dim s As String

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If
            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0
            Exit Sub
        End If


        as_yzero_move = as_yzero_move - DrawP.Height * DrawMoveFactor
        DrawScaleFactor = 1
        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Clears the pan offsets and the scale factor but, unlike MnuZoomOutDefault_Click, leaves
    ''' LenSca untouched, so a changed LenSca survives this reset.
    ''' </summary>
    Public Sub MoveOrigin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveOrigin.Click
        Dim s As String

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If

            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0

            Exit Sub
        End If
        as_xzero_move = 0
        as_yzero_move = 0
        DrawScaleFactor = 1
        ' 10/1/26
        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Closing the form raises FormClosed, which handles the hand-back to MIVIRO.
    ''' </summary>
    Private Sub MnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sends two KeybdEvent calls for the same key code, the second differing only in the flag
    ''' &amp;H2; help is then left to whatever handles that key rather than being opened here.
    ''' </summary>
    Private Sub HelpMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpMenu.Click

        Win7IntFace.KeybdEvent(&H70, 0, 0, 0)
        Win7IntFace.KeybdEvent(&H70, 0, &H2, 0)

    End Sub

    '----------------
    Private Sub DrawP_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawP.DoubleClick
        '倍率等をOPTICSTYLEの値に戻す
        Dim s As String

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If

            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0

            Exit Sub
        End If
        ' Double-clicking the drawing restores the offsets, scale and LenSca exactly as
        ' MnuZoomOutDefault_Click does.
        as_xzero_move = 0   '10/1/26
        as_yzero_move = 0
        DrawScaleFactor = 1

        LenSca = LenScaOrigin

        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If

            End If
        End If


    End Sub
    '----------------
    Private Sub ZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomIn.Click


        ' Same temporary zoom as MnuZoomIn_Click, triggered from a separate control; the two must
        ' be changed together to stay alike.
        Dim s As String, tempScaleFactor As Double

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If
            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0
            Exit Sub
        End If

        tempScaleFactor = DrawScaleFactor
        DrawScaleFactor = DrawScaleFactor * (1 + DrawZoomFactor)

        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If

        DrawScaleFactor = tempScaleFactor

    End Sub
    '----------------
    Private Sub ZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomOut.Click

        ' Same as MnuZoomOut_Click: draws once at DrawScaleFactor * (1 - DrawZoomFactor), then
        ' restores the saved value.
        Dim s As String, tempScaleFactor As Double
        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then

            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If
            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0
            Exit Sub
        End If

        tempScaleFactor = DrawScaleFactor
        DrawScaleFactor = DrawScaleFactor * (1 - DrawZoomFactor)

        DrawBase()
        DrawBaseQ()   '10/1/26
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If

            End If
        End If


        DrawScaleFactor = tempScaleFactor

    End Sub
    '----------------
    Private Sub ToOrig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToOrig.Click

        ' Same full reset as MnuZoomOutDefault_Click, including LenSca.
        Dim s As String

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If

            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0

            Exit Sub
        End If
        as_xzero_move = 0
        as_yzero_move = 0

        DrawScaleFactor = 1
        LenSca = LenScaOrigin

        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If


    End Sub
    '----------------
    Private Sub ToLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToLeft.Click

        ' Same step as MoveLeft_Click: one DrawP.Width * DrawMoveFactor to the left, with the
        ' scale set back to 1.
        Dim s As String

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If
            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0
            Exit Sub
        End If


        as_xzero_move = as_xzero_move - DrawP.Width * DrawMoveFactor
        DrawScaleFactor = 1
        ' 10/1/26
        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If

            End If
        End If

    End Sub

    '----------------
    Private Sub ToRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToRight.Click

        ' Same step as MoveRight_Click, moving the offset the other way from ToLeft.
        Dim s As String

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If
            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0
            Exit Sub
        End If


        as_xzero_move = as_xzero_move + DrawP.Width * DrawMoveFactor
        DrawScaleFactor = 1
        '10/1/26
        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If

            End If
        End If


    End Sub
    '----------------
    Private Sub ToUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToUp.Click

        ' Same step as MoveUp_Click: subtracts DrawP.Height * DrawMoveFactor from as_yzero_move.
        Dim s As String

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If
            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0
            Exit Sub
        End If

        as_yzero_move = as_yzero_move - DrawP.Height * DrawMoveFactor
        DrawScaleFactor = 1
        '10/1/26
        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If

            End If
        End If


    End Sub
    '----------------
    Private Sub ToDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToDown.Click

        ' Same as MoveDown_Click; after two clicks with a 400-high DrawP and a DrawMoveFactor of
        ' 0.1, as_yzero_move is 80 more than before.
        Dim s As String

        If System.Math.Abs(Th(0) + EntPupil) <= 0.000001 Then
            If Language = "ENG" Then
                s = "Invalid STOP position."
                s = s & ControlChars.NewLine & "'Entrance pupil' and 'Object surface' have same position."
            Else
                s = "絞り面の指定が不適切です"
                s = s & ControlChars.NewLine & "入射瞳が物体面に重なります"
            End If
            MsgBox(s, MsgBoxStyle.OkOnly, AppName)
            SCY1 = 0
            Exit Sub
        End If

        as_yzero_move = as_yzero_move + DrawP.Height * DrawMoveFactor
        DrawScaleFactor = 1
        '10/1/26
        DrawBase()
        DrawBaseQ()
        DrawLensData()

        If LenRayPlot = 1 Then
            If RayAiming = 1 Then
                DrawRays()
            Else
                If AplanaticAiming = 0 Then
                    DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If


    End Sub

End Class
