Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports CheckDrive
Partial Friend Class MIVIRO
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Returns nothing; its results are side effects on ComAnalysis, DEFINI and this form's fields
    ''' and controls, and several paths stop the process through End instead of returning to the
    ''' caller.
    ''' </summary>
    Private Sub Form_Initialize()
        Dim ReturnFlag As Short
        Dim LicenseMSG, LicenseTitle As String
        ' Declared as Object so the late-bound comparison with MsgBoxResult.Yes compiles under
        ' Option Strict Off; DialogResult.Yes and MsgBoxResult.Yes share the value 6, so a Yes
        ' click matches.
        Dim Clanguage As Object
        Dim Check0Drive As CheckDrive.Common
        BaseDate = "1994/08/29"
        ' Dates in this routine are kept as OLE Automation day numbers (doubles), so a term can be
        ' extended by adding a count of days and two dates can be compared as numbers.
        BaseDateV = DateValue(BaseDate).ToOADate()
        Pgene = -1 'particular gene
        Cgene = -5 'crystal gene
        ' DemoIssue and DemoLimit are given the same day number here.
        DemoIssue = DateValue("2099/08/01").ToOADate()
        DemoLimit = DateValue("2099/08/01").ToOADate()

        AppName = "MIVIRO"
        VerNbr = "Release 5.0.2"
        ' DLLflag 0 uses the check in DEFINI; any other value creates CheckDrive.Common and passes
        ' it the license fields from DEFINI together with the ComAnalysis settings.
        If ComAnalysis.DLLflag = 0 Then
            ReturnFlag = DEFINI.Check0DriveSerial()
        Else
            Check0Drive = New CheckDrive.Common
            ReturnFlag = Check0Drive.Check0DriveSerial(ComAnalysis.RelStageFlag, ComAnalysis.Language, DEFINI.UserInfo1, DEFINI.UserInfo2, DEFINI.UserInfo3, DEFINI.TermDates1, DEFINI.TermDates2, DEFINI.UserRandom, DEFINI.HostEther, DEFINI.IssueDateV, DEFINI.TermLimitV, DEFINI.BaseDateV, DEFINI.USBserial, ComAnalysis.ProgType, ComAnalysis.ProgTypeRan, ComAnalysis.MnuZm)
        End If
        ' Codes below 2, which include the trial code 0 and the registered code 1 handled further
        ' down, let the user choose the language; codes 2 and above take the language and the menu
        ' mode from ProgType instead.
        If ReturnFlag < 2 Then
            LicensePath = My.Application.Info.DirectoryPath & "\"
            ' Both branches ask the same question and give the same result, ENG for Yes and JPN
            ' for any other answer, with MnuZm 0; the branch for a missing license file only
            ' presets JPN before asking.
            If File.Exists(LicensePath & "iyuser.bin") = False Then
                ComAnalysis.MnuZm = 0
                ComAnalysis.Language = "JPN"
                LicenseMSG = "英語版を試用してみますか" & vbCrLf & "Do you look the English Interface ?"
                Clanguage = MessageBox.Show(Me, LicenseMSG, DEFINI.AppName, MessageBoxButtons.YesNo)
                If Clanguage = MsgBoxResult.Yes Then
                    ComAnalysis.MnuZm = 0
                    ComAnalysis.Language = "ENG"
                Else
                    ComAnalysis.MnuZm = 0
                    ComAnalysis.Language = "JPN"
                End If
            Else
                LicenseMSG = "英語版を試用してみますか" & vbCrLf & "Do you look the English Interface ?"
                Clanguage = MessageBox.Show(Me, LicenseMSG, DEFINI.AppName, MessageBoxButtons.YesNo)
                If Clanguage = MsgBoxResult.Yes Then
                    ComAnalysis.MnuZm = 0
                    ComAnalysis.Language = "ENG"
                Else
                    ComAnalysis.MnuZm = 0
                    ComAnalysis.Language = "JPN"
                End If
            End If

        Else
            ' ProgType picks the menu mode and the language: EX gives MnuZm 1 with JPN, BX gives 0
            ' with ENG, EB gives 1 with ENG, and any other value, including an empty one, gives 0
            ' with JPN.
            If ComAnalysis.ProgType = "EX" Then
                ComAnalysis.MnuZm = 1
                ComAnalysis.Language = "JPN"
            ElseIf ComAnalysis.ProgType = "BX" Then
                ComAnalysis.MnuZm = 0
                ComAnalysis.Language = "ENG"
            ElseIf ComAnalysis.ProgType = "EB" Then
                ComAnalysis.MnuZm = 1
                ComAnalysis.Language = "ENG"
            Else
                ComAnalysis.MnuZm = 0
                ComAnalysis.Language = "JPN"
            End If

        End If
        ' In development mode with LanguageU at least 1, English is forced after the choice above,
        ' overriding both the user's answer and the ProgType mapping.
        If ComAnalysis.DevelopMode = 1 And ComAnalysis.LanguageU >= 1 Then
            ComAnalysis.Language = "ENG"
        End If
        ' Only the English path rewrites captions; on the Japanese path the controls keep the text
        ' they already have.
        If ComAnalysis.Language = "ENG" Then
            _Menu_File_0.Text = "File(&F)"
            _Menu_New_Lens_12.Text = "New Lens..."
            _Menu_Open_Lens_32.Text = "Open Lens..."
            _Menu_Wsave_4.Text = "Save Lens"
            _HozonWithNamae_5.Text = "Save Lens As..."
            _SysDefault_6.Text = "System Parameters..."
            _Dentaku_7.Text = "Calculator"
            _Memocho_8.Text = "NotePad"
            _Menu_End_9.Text = "Exit"
            MenuEdit.Text = "Edit(&E)"
            ParaSetOpen.Text = "Paraxial Setup..."
            DrawCondition.Text = "Drawn Rays..."
            DrawOption.Text = "Lens Draw Option..."
            AbeScale.Text = "Evaluation Graph Scale..."
            GeneralCond.Text = "Evaluation Condition..."
            NenuSetMag.Text = ""
            Scaling.Text = "Lens Scaling"

            EflScaling.Text = "Scale Lens to New EFL..."
            FactorScaling.Text = "Scale Lens by Constant..."
            ReferCatalog.Text = "Glass Catalog"
            MyCtlgSave.Text = "Add To MyCatalog..."
            MyCatalog.Text = "MyCatalog..."
            SchottCtlg.Text = "Schott Catalog..."
            HOYActlg.Text = "Hoya Catalog..."
            OHARActlg.Text = "Ohara Catalog..."
            HIKARIctlg.Text = "Hikari Catalog..."
            SumitaCtlg.Text = "Sumita Catalog..."
            Evaluation.Text = "Evaluate(&V)"
            ParaxialTrace.Text = "List Parax."
            Seidel3abe.Text = "Third Aberration"
            RayTrace.Text = "Single Raytrace..."
            CalcRayAbe.Text = "Ray Analysis"
            RayAbeForObj.Text = "Ray Fan Numeric Analysis..."
            RayAbeForObjGraph.Text = "Ray Fan Graphic Analysis..."
            LongiAbe.Text = "Field Analysis..."
            RayAbePlotCond.Text = "Plot Scale for Ray Analysis..."
            OPDmap.Text = "Wavefront Map..."
            SingleSpot.Text = "Spot Diagram Analysis"
            MultipleSpot.Text = "Multiple Spot Diagram..."
            PSF.Text = "Point Spread Function..."
            MultiMTF.Text = "MTF"
            Direct_Psf.Text = "Direct PSF"
            Direct_Mtf.Text = "Direct MTF"
            Direct_Psf.Visible = False
            Direct_Mtf.Visible = False
            Fft_Psf.Visible = False
            FFT_Mtf.Visible = False
            Optim.Text = "Optimize(&O)"
            MenuVariables.Text = "Setup Variables"
            MenuVigSet.Text = "Setup Vignetting"
            MenuOperands.Text = "Setup Merit Function"
            MenuDlsOptim.Text = "D.L.S."
            MenuGE_DLS.Text = "Global Explorer"
            MenuNMsimplexOptim.Text = "Simplex"
            MenuGE_NMS.Text = "Global Explorer(Simplex)"
            Tools.Text = "Tools(&T)"
            MenuSag.Text = "Surface Sag..."
            _BubunLens_1.Text = "Component"
            _BubunTmag.Text = "Indicate Magnification"
            BubunObj.Text = "Indicate Object Distance"
            BubunBack.Text = "Indicate Image Distance"
            BubunAllUnit.Text = "Every Lens Unit"
            Mnu_GraphReport.Text = "Graphic Reports"
            Mnu_GraphFanSpd.Text = "Type-A(Add FAN/SPD)"
            Mnu_GraphSpdMtf.Text = "Type-B(Add SPD/MTF)"
            Mnu_GraphFanMtf.Text = "Type-C(Add FAN/MTF)"

            _KinkyoriHosei_2.Text = "Positioning"
            MenuZenKuri.Text = "Whole Lens Move"
            MenuMaeKuri.Text = "Front Lens Move"
            _InnerFocus_3.Text = "Inner Lens Move"
            _Menu_Zoom_0.Text = "Zoom-Pos(&Z)"
            G2MugenTansaku.Text = "2-group Zoom Lens"
            G3Tansaku.Text = "3-group Zoom Lens"

            _G4Tansaku_6.Text = "4-group Zoom Lens"
            G4TansakuF.Text = "Indicate EFL"
            G4TansakuA.Text = "Indicate G1-G2 space"
            _G4MoveA_0.Text = "Table generation along G1-G2 space"
            _Help_0.Text = "Help(&H)"
            CFVhelp.Text = "MIVIRO Help"
            _LicenseInfo_1.Text = "User License"
            UserInfo.Text = "User Info."
            _Version_2.Text = "Release Info."
            EditCloseLabel.Text = "(Lens Editor)"
            EditClose.Text = "Close"

            EditLabel.Text = "(Line Edit)"
            EditCut.Text = "Cut"
            EditPaste.Text = "Paste"
            EditCopy.Text = "Copy"
            EditDel.Text = "Del"
            EditIns.Text = "Ins"
            LensListButton.Text = "List Lens"
            Kakunin.Text = "List Parax."
            LensDrawButton.Text = "Draw Lens"
            AspDataLabel.Text = "Lens Title"
            EFLlabel.Text = "E.F.L"
            APERTlabel.Text = "Ent Beam Rad "
            FIELDlabel.Text = "Field Angle"
            MagLabel.Text = "Magnification"
            PrimeWavLenLabel.Text = "Primary Wavelength"

            ' The editor hint is split over four lines with vbCrLf so it wraps inside the label.
            EditorComment.Text = "Cell under '*' or 'Special' column will " & vbCrLf & "pop up the optional menu by right-click." & vbCrLf & _
                    "Glass beginning with '_' means user-defined " & vbCrLf & "glass, not quoted from manufacturer catalog."
            MnuCvSolve.Text = "Curvature Solve"
            PikShape.Text = "PickUp of Surface Shape"
            PikShapeNegative.Text = "Negative PickUp of Surface Shape"
            MnuThSolve.Text = "Thickness Solve"
            PikTh.Text = "PickUp of Thickness"
            PikThNegative.Text = "Negative PickUp of Thickness"
            PikRN.Text = "PickUp of Glass"
            PikRNnegative.Text = "Negative PickUp of Refractive Index"
            PikRNnegative.Visible = False
            Aspheric.Text = "Aspheric"
            Obstruct.Text = "Obstruct"
            DAT.Text = "Decenter"
            SelectON.Text = "CheckAperture On"
            SelectOFF.Text = "CheckAperture Off"

        Else
            Direct_Psf.Visible = False
            Direct_Mtf.Visible = False
            Fft_Psf.Visible = False
            FFT_Mtf.Visible = False
        End If
        If ComAnalysis.Language = "ENG" Then
            DEFINI.CopyRight = "MIVIRO - " + ComAnalysis.ProgType + "  Essential Lens Software for design and evaluation"
        Else
            DEFINI.CopyRight = "ＥＬＳ - " + ComAnalysis.ProgType + " 光学レンズ設計･評価ソフトウェア"
        End If

        ' MnuDirect is reset to 0 in the same step that hides the direct and FFT menu items.
        ComAnalysis.MnuDirect = 0
        Fft_Psf.Visible = False
        Direct_Psf.Visible = False
        FFT_Mtf.Visible = False
        Direct_Mtf.Visible = False

        Call Readmss()
        '================================ Setting trial limit =============================
        TrialFlag = 0
        DemoFlag = 0
        TutorialFlag = 0
        If TutorialFlag Then
            G4MoveA(0).Enabled = False
        End If
        ' Data and lens count limits are set for every user here, whatever the license code turns
        ' out to be.
        DemoLimDataNbr1 = 10
        DemoLimDataNbr2 = 20

        DemoLimLensNbr1 = 11
        DemoLimLensNbr2 = 11
        ' Code 0 is a trial: CreateTrialLi runs first, then TermLimitV is the issue day plus the
        ' day count in TermDates2, e.g. IssueDateV 40000 and TermDates2 "30" give 40030; Val
        ' yields 0 for text that does not start with a number, which makes the limit the issue day
        ' itself.
        If ReturnFlag = 0 Then 'trial user
            CreateTrialLi()
            TermLimitV = IssueDateV + Val(TermDates2)
            TrialFlag = 1
        ElseIf ReturnFlag = 1 Then 'registered user
            TrialFlag = 0
            ' A registered code with an empty UserRandom is still treated as a trial, so it gets
            ' the trial limits and the trial date checks below.
            If (UserRandom = "") Then 'render into trial user
                TrialFlag = 1
            End If
        ElseIf ReturnFlag = 3 Then
            ' End stops the process at once, so no code after this point runs for code 3; code 5
            ' below ends the same way.
            TrialFlag = 1
            If ComAnalysis.Language = "ENG" Then
                MsgBox("User License is invalid for this computer equipment." + vbCrLf + _
                "MIVIRO program terminates.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("ライセンスファイルが所定外のコンピュータで使われました" + vbCrLf + _
               "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
            End If
            End
        ElseIf ReturnFlag = 4 Then
            ' Code 4 and any code not listed, including 2, count as registered and go to the
            ' registered date checks further down.
            TrialFlag = 0
        ElseIf ReturnFlag = 5 Then 'abnormal
            TrialFlag = 0
            If ComAnalysis.Language = "ENG" Then
                MsgBox("User License is invalid for this computer equipment." + vbCrLf + _
                "Program terminates.", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("ELS実行環境がライセンスファイルと矛盾しています" + vbCrLf + _
               "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
            End If
            End
        Else
            TrialFlag = 0
        End If
        ComAnalysis.DLSflag = 0
        ComAnalysis.DlsMuval = ComAnalysis.DlsMuvalDefault
        ' Optimizer capacity is 100 variables and 50 operands, cut to 10 and 10 for a trial.
        MaxVariab = 100
        MaxOperand = 50
        If TrialFlag = 1 Then
            MaxVariab = 10
            MaxOperand = 10
        End If
        Dim fs As Object
        fs = CreateObject("Scripting.FileSystemObject")
        Dim HostIDserial As Object
        Dim HostIDpn, HostIDpnF, HostIDpnB, HostIDpnE As String
        Dim HostIDpnL As Short
        ' Reads the volume serial of drive C through the late-bound FileSystemObject; Math.Abs
        ' drops any minus sign so the host ID shown to the user is a plain positive number.
        HostIDserial = Math.Abs(fs.GetDrive("C").SerialNumber)
        HostIDpn = HostIDserial
        HostIDpnL = Len(HostIDpn)
        HostIDpnF = Mid(HostIDpn, 1, 1)
        HostIDpnB = Mid(HostIDpn, HostIDpnL, 1)
        ' Built from the first and last digits of the serial, e.g. 123456789 gives first "1" and
        ' last "9", so the value is "1" & "1" & "9" & "10" = "11910".
        HostIDpnE = HostIDpnF & "1" & HostIDpnB & CStr(Val(HostIDpnF) + Val(HostIDpnB))

        ' MiviroExt follows the zoom menu visibility. Either MnuZm 1 or development mode turns both
        ' on.
        If ComAnalysis.MnuZm = 1 Or ComAnalysis.DevelopMode = 1 Then
            _Menu_Zoom_0.Visible = True
            ComAnalysis.MiviroExt = 1
        Else
            _Menu_Zoom_0.Visible = False
            ComAnalysis.MiviroExt = 0
        End If
        ' The DLS and its Global Explorer items are always shown, while the simplex Global
        ' Explorer item stays visible only in development mode.
        MenuDlsOptim.Visible = True 'DLS
        MenuGE_DLS.Visible = True
        If Not ComAnalysis.DevelopMode = 1 Then
            MenuGE_NMS.Visible = False
        End If

        ' Or acts on the two numeric flags and any nonzero result counts as True, so either flag
        ' being nonzero shows both catalog items.
        If ComAnalysis.MyCtlgFlg Or ComAnalysis.DevelopMode Then
            MyCtlgSave.Visible = True
            MyCatalog.Visible = True
        Else
            MyCtlgSave.Visible = False
            MyCatalog.Visible = False
        End If
        ' These submenus start hidden, and LensDrawnFlag 0 records that no lens has been drawn
        ' yet.
        MnuSP.Visible = False
        MnuCA.Visible = False
        MnuShape.Visible = False
        MnuThick.Visible = False
        MnuIndex.Visible = False
        ComAnalysis.LensDrawnFlag = 0

        ' Trial dates: RelStageFlag 777888 skips both date checks through the empty branch;
        ' otherwise the run ends when the limit day is before today or today is before the issue
        ' day. DateValue(Now) drops the time, so the limit day itself still passes.
        If TrialFlag = 1 Then
            If ComAnalysis.RelStageFlag = 777888 Then
            ElseIf Date.FromOADate(TermLimitV) < DateValue(Now) Then
                'range against limit data
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Out of licensed term for unregistered user." + vbCrLf + _
                   "Program terminates.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("未登録版の有効期限が切れています。" + vbCrLf + _
                   "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
                End If
                End
            ElseIf DateValue(Now) < Date.FromOADate(IssueDateV) Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Out of licensed term for unregistered user." + vbCrLf + _
                   "Program terminates.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("未登録版の有効期間外です。" + vbCrLf + _
                   "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
                End If
                End
            End If


            ' Every trial run that survives the date checks shows this notice with the expiry date
            ' and the host ID read from drive C above.
            If ComAnalysis.Language = "ENG" Then
                LicenseMSG = "Unregistered user license works."
                LicenseMSG = LicenseMSG + vbCrLf + "Expiration date is" + CStr(Date.FromOADate(TermLimitV))
                LicenseMSG = LicenseMSG + vbCrLf + "Host ID of this PC is " & HostIDserial & ""
                LicenseTitle = AppName & " for unregistered user"
            Else
                LicenseMSG = "ユーザは未登録です。このソフトウェアはELSの未登録版として動作します。"
                LicenseMSG = LicenseMSG + vbCrLf + "使用期限は " + CStr(Date.FromOADate(TermLimitV)) + "です。"
                LicenseMSG = LicenseMSG + vbCrLf + "このPCのホストIDは、" & HostIDserial & "です。"
                LicenseTitle = AppName & "未登録版"
            End If
            MsgBox(LicenseMSG, MsgBoxStyle.OkOnly, LicenseTitle)

        End If

        '========================================================================
        If ComAnalysis.RelStageFlag = 777888 Then Exit Sub
        ' With RelStageFlag 777888 the routine has already returned above, so neither the
        ' registered date checks nor the help file setup run in that case.
        If TrialFlag = 0 Then 'Registered user
            If ReturnFlag = 0 Then
                End
            ElseIf ReturnFlag = 1 Then
                ' The registered checks use the same rule as the trial ones, a limit day before
                ' today or an issue day after today ends the run; only the message text depends on
                ' the language.
                If ComAnalysis.Language = "ENG" Then
                    If Date.FromOADate(TermLimitV) < DateValue(Now) Then
                        MsgBox("Out of the licensed term." + vbCrLf + _
                       "Program terminates.", MsgBoxStyle.OkOnly, AppName)
                        End
                    End If
                    If DateValue(Now) < Date.FromOADate(IssueDateV) Then
                        MsgBox("Out of the licensed term." + vbCrLf + _
                       "Program terminates.", MsgBoxStyle.OkOnly, AppName)
                        End
                    End If
                Else
                    If Date.FromOADate(TermLimitV) < DateValue(Now) Then
                        MsgBox("ライセンスの有効期限が切れています。" + vbCrLf + _
                       "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
                        End
                    End If
                    If DateValue(Now) < Date.FromOADate(IssueDateV) Then
                        MsgBox("ライセンスの有効期間外です。" + vbCrLf + _
                       "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
                        End
                    End If
                End If
            ElseIf ReturnFlag = 4 Or ReturnFlag = 5 Then
                If ComAnalysis.Language = "ENG" Then
                    If Date.FromOADate(TermLimitV) < DateValue(Now) Then
                        MsgBox("Out of the licensed term." + vbCrLf + _
                       "Program terminates.", MsgBoxStyle.OkOnly, AppName)
                        End
                    End If
                    If DateValue(Now) < Date.FromOADate(IssueDateV) Then
                        MsgBox("Out of the licensed term." + vbCrLf + _
                       "Program terminates.", MsgBoxStyle.OkOnly, AppName)
                        End
                    End If
                Else
                    If Date.FromOADate(TermLimitV) < DateValue(Now) Then
                        MsgBox("ライセンスの有効期限が切れています。" + vbCrLf + _
                       "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
                        End
                    End If
                    If DateValue(Now) < Date.FromOADate(IssueDateV) Then
                        MsgBox("ライセンスの有効期間外です。" + vbCrLf + _
                       "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
                        End
                    End If
                End If
                ' ShowDialog blocks until the license dialog closes, and only after that is the
                ' main form hidden.
                LicenseDialog.ShowDialog()
                Me.Hide()
            ElseIf ReturnFlag = 2 Then
                ' Code 2 gets the same date checks, after which the main form is shown instead of
                ' the license dialog.
                If ComAnalysis.Language = "ENG" Then
                    If Date.FromOADate(TermLimitV) < DateValue(Now) Then
                        MsgBox("Out of the licensed term." + vbCrLf + _
                       "Program terminates.", MsgBoxStyle.OkOnly, AppName)
                        End
                    End If
                    If DateValue(Now) < Date.FromOADate(IssueDateV) Then
                        MsgBox("Out of the licensed term." + vbCrLf + _
                       "Program terminates.", MsgBoxStyle.OkOnly, AppName)
                        End
                    End If
                Else
                    If Date.FromOADate(TermLimitV) < DateValue(Now) Then
                        MsgBox("ライセンスの有効期限が切れています。" + vbCrLf + _
                       "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
                        End
                    End If
                    If DateValue(Now) < Date.FromOADate(IssueDateV) Then
                        MsgBox("ライセンスの有効期間外です。" + vbCrLf + _
                       "プログラムを終了します。", MsgBoxStyle.OkOnly, AppName)
                        End
                    End If
                End If
                Me.Show()
            End If
        End If
        '----------------------- Initialize CFV---------------------

        Dim AppRootPath As String
        ' Help file paths are built from the executable's directory, not from the current working
        ' directory.
        AppRootPath = My.Application.Info.DirectoryPath
        Dim chmWorkPath As String
        Dim chmLogPrimalFN As String
        Dim LinkAttributes As FileAttributes

        ' MIVIRO.chm is overwritten on every start so the help matches the interface language. The
        ' ReadOnly flag is cleared first because File.Copy with overwrite throws
        ' UnauthorizedAccessException on a read-only target.
        chmWorkPath = AppRootPath & "\Hlp\MIVIRO.chm"
        If File.Exists(chmWorkPath) = True Then
            LinkAttributes = File.GetAttributes(chmWorkPath)
            ' And Not clears only the ReadOnly bit, leaving every other attribute of the file as
            ' it was.
            LinkAttributes = LinkAttributes And Not FileAttributes.ReadOnly
            File.SetAttributes(chmWorkPath, LinkAttributes)
        End If

        ' brst feeds the English help and nist the Japanese help. Both are copied onto the same
        ' MIVIRO.chm path. A missing source is reported and the start goes on without the copy.
        If ComAnalysis.Language = "ENG" Then
            chmLogPrimalFN = AppRootPath & "\brst"
            If File.Exists(chmLogPrimalFN) = True Then
                File.Copy(chmLogPrimalFN, chmWorkPath, True)
            Else
                ' The message names no path, and the start continues with whatever help file is
                ' already in place.
                MessageBox.Show("Illegal File Access(MIVIRO-Form_Initialize-bs)")
            End If
        Else
            chmLogPrimalFN = AppRootPath & "\nist"
            If File.Exists(chmLogPrimalFN) = True Then
                File.Copy(chmLogPrimalFN, chmWorkPath, True)
            Else
                MessageBox.Show("ファイルアクセスが不正です(ELSのForm_Initialize-ns)")
            End If
        End If
    End Sub
End Class
