' Computes aberration data for the lens design held in shared arrays, and handles several menu and
' lens-grid events of the main form. SchemeCalcLongAbe loops over 11 object heights taken from
' PLObjY and over Nwave wavelengths. At the first wavelength it traces the chief ray with
' ChiefTrace and copies its record at surface Msurf into ChiefMemory; later wavelengths and the
' pupil fan traced by TSKEW are measured against that copy. Results and trace error codes go to
' shared PL* arrays, and no error is raised. The grid handlers set and clear TempText, and the
' SplineFit and SysDefault menu handlers check it to refuse to run while a cell edit is pending.
#Region "Imports statements"
Imports System
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6
#End Region

Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

#Region "Variables Declaration"

#End Region

#Region "Ray trace & analyze processing for ray fan diagram "
    '        ******************************************************************
    Private Sub SchemeCalcLongAbe()

        ' Keep the caller's ray-interface mode; it is restored at the end.
        tempRayInterFace = RayInterFace
        '
        Dim StartRay, PrevSurf, CurrSurf, NextNext As Short
        Dim X, Y, U, V As Double
        Dim ObY As Double
        Dim TestEntObjY, TestEntObjZ As Double
        Dim TanW1, TanW2 As Double
        Dim DirCosL, DirCosM, DirCosN As Double
        ' Chief-ray and fan-ray image heights and angle tangents, used only to compute the
        ' longitudinal aberration PLFanLAY.
        Dim yc, yp, tanc, tanp As Double
        Dim AimTanW1, AimTanW2 As Double

        ' 次の Wave を指定する Loop
        For StartRay = 1 To 11
            ' NW : 波長の数
            For WaveIndex As Short = 1 To Nwave
                ' 収差データを０にする
                PLColor(WaveIndex, StartRay) = 0.0#

                ' 注目する波長が最初の場合
                If WaveIndex = 1 Then

                    ' G.Lens
                    ObY = PLObjY(StartRay)
                    ' When ray aiming is on and |Th(0)| is at least 1e8, the object is treated as
                    ' at infinity, and the height comes from TempObjHtRates instead of PLObjY.
                    If RayAiming = 1 And Math.Abs(Th(0)) >= 100000000.0# Then ObY = TempObjHtRates(StartRay)
                    '
                    ' つぎの行は Replay の際に有効となる
                    PLChiefErCode(StartRay) = 0
                    PLChiefErSurf(StartRay) = 0

                    ' Clear.. Aberration
                    PLAstY(StartRay) = 0.0#
                    PLAstX(StartRay) = 0.0#
                    PLDist(StartRay) = 0.0#

                    ' Ray の初期設定
                    RayObjYtemp = ObY
                    RayObjXtemp = 0.0#
                    ' The starting height is the object height scaled by SCY0; X and U start at
                    ' zero, so the chief ray lies in the Y section.
                    Y = ObY * SCY0
                    V = 0.0#
                    U = 0.0#
                    DefocusZ = 0.0#
                    X = DefocusZ

                    ' 次に Chief Ray の座標を求めるため，
                    ' G.Lens に対して Ray を追跡する
                    RayInterFace = 1    ' Not Display Ray-Trace Error of Reason Code
                    PLChiefErCode(StartRay) = 0
                    PLChiefErSurf(StartRay) = 0
                    Nstop = ASTOP
                    ICENT = 1
                    PrevSurf = 0
                    CurrSurf = 1
                    TestEntObjY = 0.0#
                    TestEntObjZ = 0.0#
                    ' MsgEraceState stays 1 only for the duration of this ChiefTrace call.
                    MsgEraceState = 1    ' Sub TraceError 警告メッセージを，消
                    ' 瞳位置での chief ray 計算用の値を設定する
                    Call ChiefTrace(Y, V, U, WaveIndex, TestEntObjY, TestEntObjZ, CurrSurf)
                    ' Resetting to 0 lets later traces report errors through TraceError again.
                    MsgEraceState = 0

                    If IERRAY(1) <> 0 Then
                        PLChiefErCode(StartRay) = 999
                        PLChiefErSurf(StartRay) = 999
                        ' Exit For leaves the wavelength loop, so after a failed chief trace this
                        ' object height gets no colour entries for later wavelengths and no fan,
                        ' and the 999 codes stay in place.
                        Exit For
                    End If

                    ' ChiefTrace leaves the values stored here in TFS, SFS and DIST; they are kept
                    ' once per object height, from the first wavelength only.
                    PLAstY(StartRay) = TFS
                    PLAstX(StartRay) = SFS
                    PLDist(StartRay) = DIST


                    ' Chief Ray の座標を保存する
                    For IChief As Short = 0 To 12
                        ' Thirteen entries (0 to 12) of the chief ray's record at the last surface
                        ' are kept, because later traces overwrite Ray(Msurf, ...). Entry 1 is
                        ' used as a height and entry 4 as an angle in degrees.
                        ChiefMemory(IChief) = Ray(Msurf, IChief)
                    Next IChief
                End If

                '   RayTrace直後の測定用に戻す
                RayInterFace = 0
                Nstop = ASTOP
                '
                PrevSurf = 0
                NextNext = 1
                CurrSurf = 0

                ' With ray aiming, the chief ray is traced again for the current wavelength with
                ' zero entrance offsets, and CurrSurf set to 0 just above.
                If RayAiming = 1 Then

                    TanW1 = 0.0#
                    TanW2 = 0.0#

                    MsgEraceState = 1

                    Call ChiefTrace(Y, V, U, WaveIndex, 0.0#, 0.0#, CurrSurf)
                    MsgEraceState = 0
                Else

                    ' 斜入射の初期設定
                    If IncidentTelecen = 1 And ASTOP = 0 Then           ' 入射瞳に斜入射がない場合
                        ' テレセン
                        TanW1 = Y + 0 * SAY1
                        ' In the telecentric case with the stop at surface 0, the zero multiplier
                        ' leaves TanW1 and TanW2 equal to Y and V.
                        TanW2 = V + 0 * SAY1
                    ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
                        ' In the other three cases the zero multiplier makes both tangents 0, so
                        ' this trace carries no pupil offset.
                        TanW1 = 0 * SAY0                                ' 絞りより物体側にテレセンを入れるケース
                        TanW2 = 0 * SAY0
                    ElseIf ASTOP = 0 Then
                        TanW1 = 0 * SAY1
                        TanW2 = 0 * SAY1
                    Else
                        TanW1 = 0 * SAY0                                ' 絞りより物体側に斜入射平行光線を入れるケース
                        TanW2 = 0 * SAY0
                    End If

                    ' Every non-aiming branch traces here, so IERRAY below holds the result
                    ' for the current wavelength.
                    Call TSKEW(WaveIndex, PrevSurf, Y, V, U, TanW1, TanW2, NextNext, CurrSurf)
                End If

                '
                ' *********************************************************
                ' * Get Entrance Pupil's position (E.P.).                 *
                ' *********************************************************
                '
                If IERRAY(1) = 0 Then

                    ' For example, if the first wavelength gives ChiefMemory(1) = 10.000 and a
                    ' later wavelength leaves DataMemory(Msurf, 1) = 10.002, the later entry is
                    ' 0.002, a difference and not an absolute height.
                    If WaveIndex = 1 Then
                        '
                        ' For the first wavelength.
                        '   ---------------------------------------------
                        PLColor(WaveIndex, StartRay) = ChiefMemory(1)   ' Get E.P.(centre).
                    Else
                        ' 
                        ' For the other wavelengths, get the difference 
                        ' from the first wavelength.
                        '   ------------------------------------------ 
                        PLColor(WaveIndex, StartRay) = DataMemory(Msurf, 1) - ChiefMemory(1)
                    End If

                Else
                    ' Ray Trace Codeを保存
                    PLChiefErCode(StartRay) = IERRAY(1)
                    ' On failure PLColor keeps the 0 set at the start of the loop body, and the
                    ' error code and surface are stored in place of the chief errors.
                    PLChiefErSurf(StartRay) = IERRAY(2)
                End If

                '
                ' **********************************************************
                ' *  Find a initial point for the calculating of the EP1
                ' **********************************************************
                If StartRay = 11 Then

                    ' The fan is computed only for the last object height, at every wavelength.
                    ' The RayAiming branch does no setup here. The aplanatic branch calls
                    ' AplanaticRef to fill YcosUp, YcosCen, XcosCen and the related values used at
                    ' the aplanatic step below.
                    If RayAiming = 1 Then
                        '
                        ' 入射光線が光線追跡で与えられている場合 
                    ElseIf AplanaticAiming = 1 And ObjNA > 0.1 Then
                        '
                        ' 開口数が特定され, かつ入射光線が sine 条件に見合う場合 
                        '        
                        ' Apla.で最周辺の平行光線の方向余弦を返す
                        Call AplanaticRef(0.0#, 0.0#, 0.0#, YcosUp, YcosLo, XcosUp, XcosLo, YcosCen, XcosCen, Ycos0X)

                    End If

                    ' Traces 11 rays across the pupil in Y. PLAxialY(Ix) gives each ray's relative
                    ' pupil coordinate.
                    For Ix As Short = 1 To 11
                        Dim AimErr As Short
                        Dim TanW1Safe As Double
                        ' Ray-Tracing 

                        If RayAiming = 1 Then

                            ' 入射光線が光線追跡で与えられている場合
                            TanW1 = PLAxialY(Ix) * Clap(ASTOP)
                            ' The relative coordinate is scaled by the stop's Clap value. For
                            ' example, 0.5 times 10 gives 5.
                            TanW2 = 0.0#
                            ' 

                        ElseIf IncidentTelecen = 1 And ASTOP = 0 Then

                            ' 入射瞳に斜入射がない場合, テレセン
                            TanW1 = Y + PLAxialY(Ix) * SAY1
                            ' Only this telecentric case adds the chief values Y and V; the other
                            ' cases give an offset scaled by SAY0 or SAY1, with TanW2 = 0.
                            TanW2 = V + 0 * SAY1
                            ' 
                        ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
                            ' 絞りより物体側にテレセンを入れるケース
                            TanW1 = PLAxialY(Ix) * SAY0
                            TanW2 = 0 * SAY0
                            '
                        ElseIf ASTOP = 0 Then
                            ' non-テレセン
                            TanW1 = PLAxialY(Ix) * SAY1
                            TanW2 = 0 * SAY1
                            ' 
                        Else
                            ' 絞りより物体側に斜入射平行光線を入れるケース
                            TanW1 = PLAxialY(Ix) * SAY0
                            TanW2 = 0 * SAY0
                            '
                        End If
                        ' 

                        If RayAiming = 1 Then
                            ' Ray-Tracing using ImageCalc option 
                            AimErr = 0
                            ' AimTanW1 and AimTanW2 hold the requested pupil point. After RayStop,
                            ' the differences PlaneYe - PlaneYeCt and PlaneXe - PlaneXeCt become
                            ' the values passed to TSKEW.
                            AimTanW1 = TanW1
                            AimTanW2 = 0.0#
                            If RayAimingEasy = 0 Or RayAiming = 1 Then
                                Call RayStop(1, Y, V, U, AimTanW1, AimTanW2, AimErr, CurrSurf)
                                TanW1 = PlaneYe - PlaneYeCt
                                TanW2 = PlaneXe - PlaneXeCt
                            Else
                                Call RayStopEasy(AimTanW1, AimTanW2, TanW1, TanW2, AimErr)
                            End If
                        ElseIf AplanaticAiming = 1 And ObjNA > 0.1 Then
                            ' Aplanatic-sine condition.
                            DirCosM = (YcosUp - YcosCen) * PLAxialY(Ix)
                            DirCosL = XcosCen
                            DirCosN = Math.Sqrt(1 - (DirCosL ^ 2 + DirCosM ^ 2))
                            If Th(0) + EntPupil < 0 Then DirCosN = -DirCosN
                            ' TanW1 is that distance times M/N. For example, a distance of 100
                            ' with M = 0.1 and L = 0 gives N ≈ 0.99499 and TanW1 ≈ 10.05.
                            TanW1 = (Th(0) + EntPupil) * DirCosM / DirCosN
                            TanW2 = 0.0#
                        End If

                        ' Ray-Tracing のための設定
                        TanW1Safe = TanW1
                        ' Any |TanW1| below 1e-5 is replaced by +1e-5. A centre ray with PLAxialY
                        ' = 0 is therefore traced just off axis, and a tiny negative value becomes
                        ' positive. Only the traced copy is changed; PLFanYref still receives
                        ' TanW1.
                        If Math.Abs(TanW1Safe) < 0.00001 Then TanW1Safe = 0.00001
                        PrevSurf = 1

                        Call TSKEW(WaveIndex, PrevSurf, Y, V, U, TanW1Safe, TanW2, NextNext, CurrSurf)

                        ' With ray aiming, PLFanYref records the values held in AimTanW1 and
                        ' AimTanW2, not the RayStop offsets that were traced.
                        If RayAiming = 1 Then
                            '
                            ' 入射光線が光線追跡で与えられている場合 
                            TanW1 = AimTanW1
                            TanW2 = AimTanW2
                        End If
                        ' 

                        PLFanYErCode(WaveIndex, Ix) = IERRAY(1)
                        PLFanYErSurf(WaveIndex, Ix) = IERRAY(2)

                        ' 入射光線の高さを PLFanYref(Ix)に書き込む
                        PLFanYref(Ix) = TanW1
                        '
                        ' CP に対する Ray の平均"絶対収差量" に対するデータの編集
                        yc = ChiefMemory(1)
                        yp = Ray(Msurf, 1)
                        ' PLFanDY keeps the ray's absolute height at Msurf, and PLFanDYA keeps its
                        ' angle in degrees. Neither is taken relative to the chief ray.
                        PLFanDY(WaveIndex, Ix) = yp
                        '
                        ' tan の計算不能の点を排除するためのデータ編集
                        ' chief 光線の入射角度
                        tanc = Math.Tan(ChiefMemory(4) * Pi() / 180)
                        ' Angles are in degrees and converted to radians before Tan.
                        tanp = Math.Tan(Ray(Msurf, 4) * Pi() / 180.0#)
                        PLFanDYA(WaveIndex, Ix) = Ray(Msurf, 4)
                        '
                        PLFanLAY(WaveIndex, Ix) = 0.0#
                        ' The ray and chief-ray lines meet where the height difference is
                        ' cancelled by the slope difference. For example, yp = 0.02, yc = 0, tanp
                        ' = 0.1 and tanc = 0 give -0.2. Equal tangents mean parallel lines, so the
                        ' entry stays 0 and no division by zero occurs.
                        If tanp <> tanc Then
                            PLFanLAY(WaveIndex, Ix) = -(yp - yc) / (tanp - tanc)
                        End If
                        ' 

                    Next Ix

                End If

            Next WaveIndex
        Next StartRay

        '
        RayInterFace = tempRayInterFace
        '
    End Sub
#End Region

    Private Sub Spline1_Click(ByRef Index As Short)
        ' The two spline menu items only set SplineType, to 10 or 20.
        SplineType = 10
    End Sub
    Private Sub Spline2_Click(ByRef Index As Short)
        SplineType = 20
    End Sub

    Private Sub NLfit2Menu_Click()

    End Sub

    Public Sub SplineFit_Click(eventSender As Object, eventArgs As EventArgs) Handles SplineFit.Click
        Dim Index As Short = SplineFit.GetIndex(eventSender)
        '
        ' *****************************************************************
        ' * Check the current window before changing to the other windows.*
        ' *****************************************************************
        If EditOpen = 1 And TempText <> "" Then
            ' A non-empty TempText means a grid cell edit is still pending; this text is fixed
            ' Japanese and does not depend on Language.
            Dim Msg As String
            Msg = "データセルに入力中です。"
            Msg = Msg & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
            MsgBox(Msg, MsgBoxStyle.Critical, AppName)
        ElseIf EditOpen = 1 Then
            Dim Msg As String
            Msg = "このメニューを実行するためにはデータエディタを閉じてください。"
            MsgBox(Msg, MsgBoxStyle.Critical, AppName)
        Else
            ' Runs only when the data editor is closed. It resets all data-file and fit-function
            ' state, and the matching AspFit2 text boxes, before showing the window.
            AspSplineMode = 1                           ' Turn on the Spline Mode
            AspgControlOption = 1                       ' Turn on "grid color" AspFit2 window
            AspFunc.Close()
            AspFit.Close()                              ' Deleted the other windows for avoiding
            AspFit2.Left = 0                            ' the possibility of startup in screen
            AspFit2.Top = 0                             ' which can not be seen by user
            ' The width is half of ScrWidth, converted from twips to pixels. The height is 90% of
            ' the primary screen height, converted to twips and back to pixels.
            AspFit2.Width = TwipsToPixelsX(ScrWidth * 0.5)
            AspFit2.Height = TwipsToPixelsY((PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) * 0.9))
            '
            ' *****************************************
            ' *initialize the data for use of Data-Read. *
            ' *****************************************
            AspPlotFlag = -1                            ' 
            AspPNswitch = 0                             ' Initialize the Data-Read 
            AspDataFile = ""                            ' routine in the AspFit2 window 
            Asp_Title = ""                              ' 
            AspD3data = 0                               ' 
            NOBS = 0                                    ' for Data-fitting window.
            AspFit2.Controls("FileFullPath").Text = ""
            AspFit2.Controls("DataName").Text = ""
            AspFit2.Controls("StepS").Text = ""
            AspFit2.Controls("StepE").Text = ""
            ' ************************************************
            ' *initialize the data for use of Function-for-Fit. *
            ' ************************************************
            AspFuncFile = ""                            ' 
            AspFuncTitle = ""                           ' Initialize the Function-word-processor 
            AspD3func = 0                               ' routine in the AspFit2 window. 
            AspFuncVar = ""                             ' 
            AspFuncVar2 = ""                            ' 
            AspStdIn = ""                               ' for Function windows.
            AspFit2.Controls("FuncFullPath").Text = ""
            AspFit2.Controls("FxBox").Text = ""
            AspFit2.Controls("FxName").Text = ""
            AspFit2.Controls("FxVar").Text = ""
            AspFit2.Controls("FxVar2").Text = ""
            NPARM = 0

            ' AspType is set to 999 so that AspFit2 starts with no fit type chosen.
            AspType = 999         ' for avoding the abnormal termination in case Start Aspfit.

            AspFit2.Hide()
            AspFit2.Show()                              ' don't change this sequence Hide --> Show
            '
            AspFit2.HelpProvider1.SetHelpNavigator(AspFit2, HelpNavigator.TopicId)
            ' The help topic is selected by ID, with the keyword given as the string form of the
            ' number.
            AspFit2.HelpProvider1.SetHelpKeyword(AspFit2, CStr(17002))
            '
        End If
    End Sub

    Public Sub SysDefault_Click(eventSender As Object, eventArgs As EventArgs) Handles SysDefault.Click
        Dim Index As Short = SysDefault.GetIndex(eventSender)
        Dim Msg As String
        '
        ' *****************************************************************
        ' * Check the current window before changing to the other windows.*
        ' *****************************************************************
        If EditOpen = 1 And TempText <> "" Then
            ' Only a pending cell edit blocks this menu. With the editor open and TempText empty,
            ' SystemSet is still shown.
            If Language = "ENG" Then
                Msg = "Before leaving spreadsheet cell, "
                Msg = Msg & vbCrLf & "press Enter-key to validate the input, or press Esc-key to cancel the input."
            Else
                Msg = "データセルに入力中です。"
                Msg = Msg & vbCrLf & "Enterキーで入力完了するかEscキーで取り消してください｡ "
            End If
            MsgBox(Msg, MsgBoxStyle.Critical, AppName)
        Else
            SystemSet.Show()
        End If
    End Sub

    Public Sub Version_Click(eventSender As Object, eventArgs As EventArgs) Handles Version.Click
        Dim Index As Short = Version.GetIndex(eventSender)
        Dim Msg As String
        If Language = "ENG" Then
            Msg = "ＥＬＳ Essential Lens design Software " & vbCrLf
        Else
            Msg = "ＥＬＳ 光学レンズ設計･評価ソフトウェア " & vbCrLf
        End If
        ' The version number is appended only when DemoFlag is 0.
        If DemoFlag = 0 Then
            Msg = Msg & VerNbr & vbCrLf & vbCrLf
        End If
        Msg = Msg & "CopyRight(C) 2023 Example Optics Inc., All Rights Reserved." & vbCrLf
        MsgBox(Msg, MsgBoxStyle.OkOnly, AppName)
    End Sub

    Private Sub Aspheric_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Aspheric.Click
        'Calc Aspheric Data
        '
        Dim NSurf As Short
        Dim sWork As String
        Dim WorkS As Double


        ' *****************************************************************
        ' * Check a surface no.                                           *
        ' *****************************************************************
        NSurf = Lens.CurrentCell.RowIndex
        ' OK
        If NSurf < 1 Or NSurf >= Msurf Then
            If Language = "ENG" Then
                MsgBox("Invalid Surf Number", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("面番号が不適切です", MsgBoxStyle.OkOnly, AppName)
            End If
            Exit Sub
        End If
        ' 
        SpecialData.NbrSurf.Text = String.Format("{0,5:0}", NSurf)

        ' *****************************************************************
        ' * Copy Aspheric data to text-car in SpecialData.                *
        ' *****************************************************************
        ' Conic
        WorkS = Conic(NSurf)                                   ' Copy Conic data
        ' Zero is shown as fixed point and anything else in scientific notation, right-aligned in
        ' 16 characters. For example, 0 gives "0.000000" and 1.5e-5 gives "1.50000E-05", each
        ' padded on the left. The same rule repeats for the four ASPV coefficients (indices 1 to
        ' 4).
        If WorkS = 0 Then
            sWork = String.Format("{0,16:0.000000}", WorkS)
        Else
            sWork = String.Format("{0,16:0.00000E+00}", WorkS)
        End If                                                  ' to sWork-string.
        SpecialData.NbrCC.Text = sWork                         ' Store the Aspheric data
        'AD
        WorkS = ASPV(NSurf, 1)                                 ' into SpecialData.
        If WorkS = 0 Then
            sWork = String.Format("{0,16:0.000000}", WorkS)
        Else
            sWork = String.Format("{0,16:0.00000E+00}", WorkS)
        End If                                                  ' into SpecialData
        SpecialData.NbrAD.Text = sWork                         '
        'AE
        WorkS = ASPV(NSurf, 2)                                 '
        If WorkS = 0 Then
            sWork = String.Format("{0,16:0.000000}", WorkS)
        Else
            sWork = String.Format("{0,16:0.00000E+00}", WorkS)
        End If                                                  '
        SpecialData.NbrAE.Text = sWork                         '
        '
        'AF
        WorkS = ASPV(NSurf, 3)                                 '
        If WorkS = 0 Then
            sWork = String.Format("{0,16:0.000000}", WorkS)
        Else
            sWork = String.Format("{0,16:0.00000E+00}", WorkS)
        End If                                                  '
        SpecialData.NbrAF.Text = sWork                         '
        'AG
        WorkS = ASPV(NSurf, 4)                                 '
        If WorkS = 0 Then
            sWork = String.Format("{0,16:0.000000}", WorkS)
        Else
            sWork = String.Format("{0,16:0.00000E+00}", WorkS)
        End If                                                  '
        SpecialData.NbrAG.Text = sWork                         '

        ' *****************************************************************
        ' * Data and form IDs are decided through the rotationally       *
        ' * symetric surface reference number.
        If PickCoef(NSurf, 1) <> 0 Then
            SpecialData.NbrCC.Enabled = False
            SpecialData.NbrAD.Enabled = False
            SpecialData.NbrAE.Enabled = False
            SpecialData.NbrAF.Enabled = False
            SpecialData.NbrAG.Enabled = False
            SpecialData.OK_Button.Enabled = False
            SpecialData.Delete_Button.Enabled = False
        End If
        ' *****************************************************************
        ' * Set new window start position and size.                       *
        ' *****************************************************************
        Me.Enabled = False  ' Disable this window
        SpecialData.StartPosition = FormStartPosition.Manual
        SpecialData.Top = Me.Top + 50
        ' SpecialData opens 50 pixels right of and below this form's corner.
        SpecialData.Left = Me.Left + 50
        SpecialData.Show()                          ' Show the other window(SpecialData) 

    End Sub

    Private Sub Lens_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles Lens.CellBeginEdit
        '

        LDrow = e.RowIndex
        LDcol = e.ColumnIndex

        ' The cell's original value is kept in TempText. The menu handlers read a non-empty
        ' TempText as an edit in progress. An empty cell leaves TempText equal to "", so no edit
        ' is seen as pending.
        TempText = CStr(Lens.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
    End Sub

    Private Sub Lens_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Lens.CellEndEdit
        ''
        ' Puts back the value Lens_CellValidated left, over the typed text that Mono stores after it.
        Dim edited As DataGridViewCell = Lens.Item(e.ColumnIndex, e.RowIndex)
        If edited.Tag IsNot Nothing Then edited.Value = edited.Tag : edited.Tag = Nothing
        ' The cleanup below runs only when an edit was recorded. EnterKeyFlag is reset in every
        ' case.
        If TempText <> "" Then
            ' MessageForESC values 1 to 8 are reset to 0; 0 and any other value are left
            ' unchanged.
            If MessageForESC = 0 Then
            ElseIf MessageForESC = 1 Then
                MessageForESC = 0
            ElseIf MessageForESC = 2 Then
                MessageForESC = 0
            ElseIf MessageForESC = 3 Then
                MessageForESC = 0
            ElseIf MessageForESC >= 4 And MessageForESC <= 7 Then
                MessageForESC = 0
            ElseIf MessageForESC = 8 Then
                MessageForESC = 0
            End If

            ' Clearing TempText here is what lets SplineFit and SysDefault run again.
            Lens.Focus()
            TempText = ""                          ' From ESC discharge Text-clear

            ' Lensを描画している場合描画枠の設定を有効化
            If LensDrawnFlag = 1 Then
                LensDrawG.MnuClose.Enabled = True                        ' Closeを可能な状態に設定
                LensDrawG.DrawOption.Enabled = True                      ' DrawOptionを可能な状態に設定
                LensDrawG.MnuZoom.Enabled = True                         ' Zoomを可能な状態に設定
                LensDrawG.Move_Renamed.Enabled = True                    '  Menu-baerのMovmentを可能な状態に設定 
                LensDrawG.CopyGraph.Enabled = True                       ' Menu-baerのCopyGraph
            End If

            ' Re-enables the main menu and the editing and navigation buttons on this form.
            MainMenu1.Enabled = True
            EditClose.Enabled = True               ' 終了ボタンを再び可能にする
            AspDataName.Enabled = True             ' 非球面データ名称Box
            LensListButton.Enabled = True          ' レンズデータボタン
            Kakunin.Enabled = True                 ' 非球面データボタン
            LensDrawButton.Enabled = True          ' レンズ図形ボタン
            ' 挿入・削除ボタンの使用可能設定
            EditIns.Enabled = True
            EditDel.Enabled = True
            ''
            ' 複写・貼付・切り取りボタンの使用可能設定
            EditCopy.Enabled = True
            EditCut.Enabled = True
            EditPaste.Enabled = True
        End If

        ' Cleared after every edit end, including when no edit was recorded.
        EnterKeyFlag = 0
    End Sub
    '
    Private Sub Lens_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Lens.CellEnter
        ''
        TempText = ""                                   ' Input-Text cancel
        ' 現在のセル位置を退避
        colNo = e.ColumnIndex
        ' The entered cell's position is kept in colNo and rowNo; TempText was cleared above, so
        ' entering a cell alone does not block the menus.
        rowNo = e.RowIndex

        ' IME control
        ' 奇数行の半角英数モード
        ' (面番号、和文面名、面間隔、絞り、非球面マーク、面頂半径、セルノーマル、ミラーの列を対象とする)
        If colNo = 0 Or colNo = 2 Or colNo = 4 Then
            ' IME input is disabled for columns 0, 2 and 4, for the per-wavelength columns 6 to 5
            ' + Nwave, and for the column after them. For example, with Nwave = 3 these are
            ' columns 6 to 8 and column 9.
            Lens.ImeMode = ImeMode.Disable
        ElseIf colNo = 1 Or colNo = 3 Or colNo = 5 Then
            ' Columns 1, 3 and 5 return without changing ImeMode, and so do columns past the
            ' ranges below, so those cells keep whatever mode the previous cell set.
            Exit Sub
        ElseIf colNo >= 6 And colNo <= 5 + Nwave Then
            ' 入射高さ設定ゾーン全体を対象とする
            Lens.ImeMode = ImeMode.Disable
        ElseIf colNo = 5 + Nwave + 1 Then
            ' 光線追跡ゾーン全体を対象とする
            Lens.ImeMode = ImeMode.Disable
        End If

    End Sub

End Class
