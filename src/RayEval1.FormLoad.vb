' Sets up a ray-evaluation input dialog when it loads. The shared value RayInterFace (2, 3, 4, 5,
' 51, 6, 61 or 7) chooses the layout, and Language chooses the wording: "ENG" gives English and
' any other value gives Japanese. The load handler makes two passes over the same modes. The first
' sets the window title, the help topic and the wavelength-number prompt and default; the second
' shows, hides and fills each mode's own input boxes and grid-size option buttons. Between the
' passes it resets several shared calculation settings and writes the object position and focus
' shift into right-aligned text boxes. At the end it disables the main window.
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' This runs on every load, so each opening of the form overwrites shared values such as Nstop,
    ''' WaveNbrV and, in six of the eight modes, SPDwaveNbr, instead of keeping what a previous run
    ''' left.
    ''' </summary>
    Private Sub RayEval1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim FI As New System.IO.FileInfo(Application.ExecutablePath)

        ' The help file is found relative to the executable's own folder, so a program running
        ' from folder D uses D\hlp\MIVIRO.chm.
        HelpProvider1.HelpNamespace = FI.Directory.FullName & "\hlp\MIVIRO.chm" ''HTML Help
        ' Keeps this dialog above other windows while the rest of the application is disabled at
        ' the end of the handler.
        TopMost = True

        MenuClose.Visible = True
        ' Only the exact string "ENG" switches these four captions to English; any other Language
        ' value keeps the captions set in the designer.
        If Language = "ENG" Then
            MenuClose.Text = "Close"
            Help.Text = "Help"
            ExeButton.Text = "Execute"
            CloseButton.Text = "Cancel"
        End If

        ' All five grid-size buttons are made visible first so that each mode below only has to
        ' hide the ones it does not use; for example, mode 2 later hides buttons 2 to 4 and leaves
        ' 0 and 1.
        OptionButton(0).Visible = True
        OptionButton(1).Visible = True
        OptionButton(2).Visible = True
        OptionButton(3).Visible = True
        OptionButton(4).Visible = True

        ' In the first pass, each branch sets only the title, the F1 help topic, the wavelength
        ' prompt and, where given, the starting wavelength number. A RayInterFace value outside
        ' the eight handled ones skips both passes and leaves the designer's title and controls.
        If RayInterFace = 2 Then
            If Language = "ENG" Then
                Text = "Single Spot Diagram"
            Else
                Text = "スポットダイアグラム"
            End If
            ' With the TopicId navigator, F1 on this form opens the help topic whose numeric ID is
            ' the keyword string, here 130061; modes 5, 51, 6 and 61 all share topic 13007.
            HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
            HelpProvider1.SetHelpKeyword(Me, CStr(130061))
            If Language = "ENG" Then
                WvNbrLabel.Text = "Wavelength Nbr: 0(All) or 1"
            Else
                WvNbrLabel.Text = "波長番号：0なら多色光"
            End If
            ' Zero is the default here because the prompt offers 0 for all wavelengths; mode 3
            ' instead starts at 1, and its prompt has no all-wavelength choice.
            SPDwaveNbr = 0
        ElseIf RayInterFace = 3 Then    '波面収差マップ
            If Language = "ENG" Then
                Text = "Wavefront Map"
            Else
                Text = "波面収差マップ"
            End If
            HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
            HelpProvider1.SetHelpKeyword(Me, CStr(13005))
            If Language = "ENG" Then
                WvNbrLabel.Text = "Wavelength Nbr"
            Else
                WvNbrLabel.Text = "波長番号"
            End If
            SPDwaveNbr = 1
        ElseIf RayInterFace = 4 Then    'Geometric MTF
            If Language = "ENG" Then
                Text = "Geometric MTF"
            Else
                Text = "幾何光学的MTF"
            End If
            HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
            HelpProvider1.SetHelpKeyword(Me, CStr(13006))
            If Language = "ENG" Then
                WvNbrLabel.Text = "Wavelength Nbr: 0(All) or 1"
            Else
                WvNbrLabel.Text = "波長番号：0(多色光)か 1"
            End If
            SPDwaveNbr = 0

        ElseIf RayInterFace = 5 Then   'PSF by Kirchhoff
            If Language = "ENG" Then
                Text = "Point Spread Function(Kirchhoff)"
            Else
                Text = "点像強度分布(Kirchhoff)"
            End If
            HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
            HelpProvider1.SetHelpKeyword(Me, CStr(13007))
            If Language = "ENG" Then
                WvNbrLabel.Text = "Wavelength Nbr: 0(All) or 1"
            Else
                WvNbrLabel.Text = "波長番号：0(多色光)か 1"
            End If
            SPDwaveNbr = 0
        ElseIf RayInterFace = 51 Then   ' PSF by Conv
            ' MnuDirect is set to 1 just before the tests, so the title depends only on
            ' FftDirectFlag: 0 adds "(FFT)", 1 adds "(Direct Integral)", and any other value keeps
            ' the plain title.
            MnuDirect = 1
            If Language = "ENG" Then
                Text = "PSF: Point Spread Function"
                If MnuDirect = 1 And FftDirectFlag = 0 Then
                    Text = "PSF: Point Spread Function (FFT)"
                ElseIf MnuDirect = 1 And FftDirectFlag = 1 Then
                    Text = "PSF: Point Spread Function (Direct Integral)"
                End If
            Else
                Text = "点像強度分布"
                If MnuDirect = 1 And FftDirectFlag = 0 Then
                    Text = "点像強度分布 (FFT)"
                ElseIf MnuDirect = 1 And FftDirectFlag = 1 Then
                    Text = "点像強度分布 (直接積分)"
                End If
            End If
            HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
            HelpProvider1.SetHelpKeyword(Me, CStr(13007))
            ' Mode 51 does not set SPDwaveNbr in this pass, so the wavelength box later shows
            ' whatever value SPDwaveNbr held before this load.
            If Language = "ENG" Then
                WvNbrLabel.Text = "Wavlength Nbr : 0(All) or 1"
            Else
                WvNbrLabel.Text = "波長番号：0(多色光)か 1"
            End If
        ElseIf RayInterFace = 6 Then    'Diffraction MTF
            If Language = "ENG" Then
                Text = "Diffraction MTF(Kirchhoff)"
            Else
                Text = "波動光学的MTF(Kirchhoff)"
            End If
            HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
            HelpProvider1.SetHelpKeyword(Me, CStr(13007))
            If Language = "ENG" Then
                WvNbrLabel.Text = "Wavelength Nbr: 0(All) or 1"
            Else
                WvNbrLabel.Text = "波長番号：0(多色光)か 1"
            End If
            SPDwaveNbr = 0
        ElseIf RayInterFace = 61 Then    'Diffraction MTF by Conv
            If Language = "ENG" Then
                Text = "Diffraction MTF"
            Else
                Text = "波動光学的MTF"
            End If
            HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
            HelpProvider1.SetHelpKeyword(Me, CStr(13007))
            If Language = "ENG" Then
                WvNbrLabel.Text = "Wavelength Nbr: 0(All) or 1"
            Else
                WvNbrLabel.Text = "波長番号：0(多色光)か 1"
            End If
            SPDwaveNbr = 0
        ElseIf RayInterFace = 7 Then    'Coherent MTF
            ' As in mode 51, MnuDirect is set to 1 first, so only FftDirectFlag chooses between
            ' the FFT, direct-integral and plain titles.
            MnuDirect = 1
            If Language = "ENG" Then
                Text = "MTF"
                If MnuDirect = 1 And FftDirectFlag = 0 Then
                    Text = "MTF (FFT)"
                ElseIf MnuDirect = 1 And FftDirectFlag = 1 Then
                    Text = "MTF (Direct Integral)"
                End If
            Else
                Text = "MTF"
                If MnuDirect = 1 And FftDirectFlag = 0 Then
                    Text = "MTF (FFT)"
                ElseIf MnuDirect = 1 And FftDirectFlag = 1 Then
                    Text = "MTF (直接積分)"
                End If
            End If
            HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
            HelpProvider1.SetHelpKeyword(Me, CStr(13008))
            ' Like mode 51, mode 7 leaves SPDwaveNbr untouched, so the wavelength box shows its
            ' earlier value.
            If Language = "ENG" Then
                WvNbrLabel.Text = "Wavelength Nbr: 0(All) or 1"
            Else
                WvNbrLabel.Text = "波長番号：0(多色光)か 1"
            End If
        End If

        ' These shared settings get the same fixed values on every load, whatever the mode, so
        ' anything a previous run left in them is discarded.
        Nstop = 1
        Dim Ncode As Short = 10000
        RayRefDelta = 0.01
        RayRefEps = 0.00001
        WaveNbrV = 1
        ' Zero is tested first because it also passes the < 0.00001 test and would otherwise show
        ' as 0.000000E+00. For example, 0.5 gives 0.500000; -250000 gives -2.500000E+05 because
        ' the test uses the absolute value; and 0.000002 gives 2.000000E-06.
        If RayObjYV = 0 Then
            RayObjY.Text = VB6.Format(RayObjYV, "0.000000")
        ElseIf Math.Abs(RayObjYV) >= 100000 Or Math.Abs(RayObjYV) < 0.00001 Then
            RayObjY.Text = VB6.Format(RayObjYV, "0.000000E+00")
        Else
            RayObjY.Text = VB6.Format(RayObjYV, "0.000000")
        End If
        ' The @ placeholders right-align the formatted text in a 16-character field by padding
        ' spaces on the left, so 0.500000 (8 characters) becomes 8 spaces followed by the number.
        RayObjY.Text = VB6.Format(RayObjY.Text, "@@@@@@@@@@@@@@@@")
        ' X uses the same three-way choice as Y; testing Math.Abs(RayObjXV) = 0 gives the same
        ' result as testing the value itself for zero.
        If Math.Abs(RayObjXV) = 0 Then
            RayObjX.Text = VB6.Format(RayObjXV, "0.000000")
        ElseIf Math.Abs(RayObjXV) >= 100000 Or Math.Abs(RayObjXV) < 0.00001 Then
            RayObjX.Text = VB6.Format(RayObjXV, "0.000000E+00")
        Else
            RayObjX.Text = VB6.Format(RayObjXV, "0.000000")
        End If
        RayObjX.Text = VB6.Format(RayObjX.Text, "@@@@@@@@@@@@@@@@")
        If RayObjZV = 0 Then
            RayObjZ.Text = VB6.Format(RayObjZV, "0.000000")
        ElseIf Math.Abs(RayObjZV) >= 100000 Or Math.Abs(RayObjZV) < 0.00001 Then
            RayObjZ.Text = VB6.Format(RayObjZV, "0.000000E+00")
        Else
            RayObjZ.Text = VB6.Format(RayObjZV, "0.000000")
        End If
        RayObjZ.Text = VB6.Format(RayObjZ.Text, "@@@@@@@@@@@@@@@@")
        If RayObjZV = 0 Then
            RayObjZ.Text = VB6.Format(RayObjZV, "0.000000")
        ElseIf Math.Abs(RayObjZV) >= 100000 Or Math.Abs(RayObjZV) < 0.00001 Then
            RayObjZ.Text = VB6.Format(RayObjZV, "0.000000E+00")
        Else
            RayObjZ.Text = VB6.Format(RayObjZV, "0.000000")
        End If
        RayObjZ.Text = VB6.Format(RayObjZ.Text, "@@@@@@@@@@@@@@@@")
        If Language = "ENG" Then
            LabelP1.Text = "Focus Shift"
        Else
            LabelP1.Text = "デフォーカス量"
        End If
        ' The focus shift DefocusZ is shown with the same zero, scientific or fixed rule as the
        ' object coordinates, then padded to 16 characters.
        If Math.Abs(DefocusZ) = 0 Then
            Parm1Box.Text = VB6.Format(DefocusZ, "0.000000")
        ElseIf Math.Abs(DefocusZ) >= 100000 Or Math.Abs(DefocusZ) < 0.00001 Then
            Parm1Box.Text = VB6.Format(DefocusZ, "0.000000E+00")
        Else
            Parm1Box.Text = VB6.Format(DefocusZ, "0.000000")
        End If
        Parm1Box.Text = VB6.Format(Parm1Box.Text, "@@@@@@@@@@@@@@@@")
        ' The wavelength number gets a 5-character right-aligned field, so 0 shows as four spaces
        ' followed by 0.
        SPDwaveNbrBox.Text = VB6.Format(SPDwaveNbr, "@@@@@")
        ' vNum carries each value into the repeated format blocks below; because it is declared As
        ' Object, the comparisons and Math.Abs calls on it are resolved at run time.
        Dim vNum As Object
        ' In the second pass, each branch decides which input boxes and labels are visible, fills
        ' them from shared values and picks the starting grid-size button; controls a branch does
        ' not mention keep the visibility and text they already had.
        If RayInterFace = 2 Then    'SPD
            LabelN2.Visible = False
            Num2Box.Visible = False
            LabelN3.Visible = False
            Num3Box.Visible = False
            FFTgridFrame.Visible = True
            If Language = "ENG" Then
                FFTgridFrame.Text = "Aperture Grid"
            Else
                FFTgridFrame.Text = "開口グリッドサイズ"
            End If
            ' Mode 2 starts with a pupil grid of 16 and button 0 checked, then hides buttons 2 to
            ' 4 so only buttons 0 and 1 can be chosen.
            NpupilSPD = 16
            OptionButton(0).Checked = True

            OptionButton(2).Visible = False
            OptionButton(3).Visible = False
            OptionButton(4).Visible = False
            LabelA3.Visible = False
            Arg3Box.Visible = False

        ElseIf RayInterFace = 3 Then    '波面収差マップ
            LabelN2.Visible = False
            Num2Box.Visible = False
            LabelN3.Visible = False
            Num3Box.Visible = False
            FFTgridFrame.Visible = True
            If Language = "ENG" Then
                FFTgridFrame.Text = "Aperture Grid Size"
            Else
                FFTgridFrame.Text = "開口グリッドサイズ"
            End If
            ' Modes 3 and 4 start at 64 with button 2 checked; this code pairs 16 with button 0
            ' and 64 with button 2, but it does not set the button captions for these modes.
            NpupilSPD = 64
            OptionButton(2).Checked = True
            LabelA3.Visible = False
            Arg3Box.Visible = False
        ElseIf RayInterFace = 4 Then    'Geometric MTF
            If Language = "ENG" Then
                LabelN2.Text = "Max Freequency"
            Else
                LabelN2.Text = "最大周波数"
            End If
            LabelN2.Visible = True
            Num2Box.Visible = True
            ' The "#####0.000000" pattern prints at least one integer digit and six decimals, so
            ' an MTFfrqMax of 50 shows as 50.000000; values of 100000 or more, or below 0.00001,
            ' switch to scientific form as above.
            vNum = MTFfrqMax
            If vNum = 0 Then
                Num2Box.Text = VB6.Format(vNum, "0.000000")
            ElseIf Math.Abs(vNum) >= 100000 Or Math.Abs(vNum) < 0.00001 Then
                Num2Box.Text = VB6.Format(vNum, "0.000000E+00")
            Else
                Num2Box.Text = VB6.Format(vNum, "#####0.000000")
            End If
            Num2Box.Text = VB6.Format(Num2Box.Text, "@@@@@@@@@@@@@@@@")
            If Language = "ENG" Then
                LabelN3.Text = "Frequency Interval"
            Else
                LabelN3.Text = "周波数間隔"
            End If
            LabelN3.Visible = True
            Num3Box.Visible = True
            vNum = MTFfrqInterval
            If vNum = 0 Then
                Num3Box.Text = VB6.Format(vNum, "0.000000")
            ElseIf Math.Abs(vNum) >= 100000 Or Math.Abs(vNum) < 0.00001 Then
                Num3Box.Text = VB6.Format(vNum, "0.000000E+00")
            Else
                Num3Box.Text = VB6.Format(vNum, "#####0.000000")
            End If
            Num3Box.Text = VB6.Format(Num3Box.Text, "@@@@@@@@@@@@@@@@")
            FFTgridFrame.Visible = True
            If Language = "ENG" Then
                FFTgridFrame.Text = "Aperture Grid"
            Else
                FFTgridFrame.Text = "開口グリッドサイズ"
            End If
            NpupilSPD = 64
            OptionButton(2).Checked = True
            LabelA3.Visible = False
            Arg3Box.Visible = False
        ElseIf RayInterFace = 5 Then   'PSF
            ' Mode 5 only fills the patch-size box from IntensityPatch; it leaves the frequency
            ' boxes, grid frame and option buttons as they already were.
            If Language = "ENG" Then
                LabelA1.Text = "Patch Size"
            Else
                LabelA1.Text = "パッチサイズ"
            End If
            LabelA1.Visible = True
            If Math.Abs(IntensityPatch) = 0 Then
                Arg1Box.Text = VB6.Format(IntensityPatch, "0.000000")
            ElseIf Math.Abs(IntensityPatch) >= 100000 Or Math.Abs(IntensityPatch) < 0.00001 Then
                Arg1Box.Text = VB6.Format(IntensityPatch, "0.000000E+00")
            Else
                Arg1Box.Text = VB6.Format(IntensityPatch, "#####0.000000")
            End If
            Arg1Box.Text = VB6.Format(Arg1Box.Text, "@@@@@@@@@@@@@@@@")
            Arg1Box.Visible = True

        ElseIf RayInterFace = 51 Then   'PSF
            LabelN2.Visible = False
            Num2Box.Visible = False
            LabelN3.Visible = False
            Num3Box.Visible = False
            FFTgridFrame.Visible = True
            If Language = "ENG" Then
                FFTgridFrame.Text = "Aperture Grid Size"
            Else
                FFTgridFrame.Text = "開口グリッドサイズ"
            End If
            ' In FFT mode (flag 0), buttons 3 and 4 are captioned 128 and 256 and button 4 is
            ' hidden, so 256 cannot be picked. Any nonzero flag captions them 96 and 128 and shows
            ' both. Button 1 is checked either way.
            If FftDirectFlag = 0 Then '開口グリッドサイズFFTモード : 128,256
                OptionButton(3).Text = "128"
                OptionButton(4).Text = "256"
                OptionButton(1).Checked = True
                OptionButton(4).Visible = False
            Else    '開口グリッドサイズ直接積分モード:  96,128
                OptionButton(3).Text = "96"
                OptionButton(4).Text = "128"
                OptionButton(1).Checked = True
                OptionButton(4).Visible = True
            End If

            LabelA2.Visible = False
            Arg2Box.Visible = False
            If Language = "ENG" Then
                LabelA3.Text = "Image spread Size(0 Means Auto)"
            Else
                LabelA3.Text = "点像分布サイズ(0は自動)"
            End If
            ' IntensityPatch is forced to 0 before display, so the spread-size box always opens at
            ' zero, which its label calls automatic. DEFINI.LenDot6format builds the text, and
            ' RSet pads it on the left to 16 characters.
            IntensityPatch = 0
            vNum = IntensityPatch
            Arg3Box.Text = RSet(DEFINI.LenDot6format(vNum), 16)
            ' The spread-size row is shown only when PsfSize or DevelopMode is nonzero; when both
            ' are 0, this code leaves its visibility as it was.
            If PsfSize <> 0 Or DevelopMode <> 0 Then
                LabelA3.Visible = True
                Arg3Box.Visible = True
            End If
        ElseIf RayInterFace = 6 Then    'Diffraction MTF
            ' Mode 6 fills only the two frequency boxes; the grid frame, option buttons and
            ' argument boxes keep whatever state they had.
            If Language = "ENG" Then
                LabelN2.Text = "Max Freqency"
            Else
                LabelN2.Text = "最大周波数"
            End If
            LabelN2.Visible = True
            Num2Box.Visible = True
            vNum = MTFfrqMax
            If vNum = 0 Then
                Num2Box.Text = VB6.Format(vNum, "0.000000")
            ElseIf Math.Abs(vNum) >= 100000 Or Math.Abs(vNum) < 0.00001 Then
                Num2Box.Text = VB6.Format(vNum, "0.000000E+00")
            Else
                Num2Box.Text = VB6.Format(vNum, "#####0.000000")
            End If
            Num2Box.Text = VB6.Format(Num2Box.Text, "@@@@@@@@@@@@@@@@")
            If Language = "ENG" Then
                LabelN3.Text = "Frequency Interval"
            Else
                LabelN3.Text = "周波数間隔"
            End If
            LabelN3.Visible = True
            Num3Box.Visible = True
            vNum = MTFfrqInterval
            If vNum = 0 Then
                Num3Box.Text = VB6.Format(vNum, "0.000000")
            ElseIf Math.Abs(vNum) >= 100000 Or Math.Abs(vNum) < 0.00001 Then
                Num3Box.Text = VB6.Format(vNum, "0.000000E+00")
            Else
                Num3Box.Text = VB6.Format(vNum, "#####0.000000")
            End If
            Num3Box.Text = VB6.Format(Num3Box.Text, "@@@@@@@@@@@@@@@@")
        ElseIf RayInterFace = 61 Then    'Diffraction MTF
            If Language = "ENG" Then
                LabelP1.Text = "Focus Shift"
            Else
                LabelP1.Text = "デフォーカス量"
            End If
            If Language = "ENG" Then
                LabelN2.Text = "Max Frequency"
            Else
                LabelN2.Text = "最大周波数"
            End If
            LabelN2.Visible = True
            Num2Box.Visible = True
            vNum = MTFfrqMax
            If vNum = 0 Then
                Num2Box.Text = VB6.Format(vNum, "0.000000")
            ElseIf Math.Abs(vNum) >= 100000 Or Math.Abs(vNum) < 0.00001 Then
                Num2Box.Text = VB6.Format(vNum, "0.000000E+00")
            Else
                Num2Box.Text = VB6.Format(vNum, "#####0.000000")
            End If
            Num2Box.Text = VB6.Format(Num2Box.Text, "@@@@@@@@@@@@@@@@")
            If Language = "ENG" Then
                LabelN3.Text = "Frequency Interval"
            Else
                LabelN3.Text = "周波数間隔"
            End If
            LabelN3.Visible = True
            Num3Box.Visible = True
            vNum = MTFfrqInterval
            If vNum = 0 Then
                Num3Box.Text = VB6.Format(vNum, "0.000000")
            ElseIf Math.Abs(vNum) >= 100000 Or Math.Abs(vNum) < 0.00001 Then
                Num3Box.Text = VB6.Format(vNum, "0.000000E+00")
            Else
                Num3Box.Text = VB6.Format(vNum, "#####0.000000")
            End If
            Num3Box.Text = VB6.Format(Num3Box.Text, "@@@@@@@@@@@@@@@@")
            FFTgridFrame.Visible = True
            If Language = "ENG" Then
                FFTgridFrame.Text = "FFT Grid Size"
            Else
                FFTgridFrame.Text = "FFTグリッドサイズ"
            End If
            ' Mode 61 sets NfftGrid rather than NpupilSPD, starting at 64 with button 2 checked.
            NfftGrid = 64
            OptionButton(2).Checked = True
            ' LabelA3 gets its caption and Arg3Box gets PVopdLim, but the label is hidden here and
            ' this branch does not change Arg3Box visibility.
            LabelA3.Visible = False
            If Language = "ENG" Then
                LabelA3.Text = "Max P-V OPD"
            Else
                LabelA3.Text = "上限P-V OPD"
            End If
            Arg2Box.Visible = False
            vNum = PVopdLim
            ' The P-V limit uses two decimals and an 8-character field, so 0.25 shows as four
            ' spaces followed by 0.25, and 123456 shows as 1.23E+05.
            If vNum = 0 Then
                Arg3Box.Text = VB6.Format(vNum, "0.00")
            ElseIf Math.Abs(vNum) >= 100000 Or Math.Abs(vNum) < 0.00001 Then
                Arg3Box.Text = VB6.Format(vNum, "0.00E+00")
            Else
                Arg3Box.Text = VB6.Format(vNum, "0.00")
            End If
            Arg3Box.Text = VB6.Format(Arg3Box.Text, "@@@@@@@@")
        ElseIf RayInterFace = 7 Then    'Coherent MTF
            If Language = "ENG" Then
                LabelP1.Text = "Focus Shift"
            Else
                LabelP1.Text = "デフォーカス量"
            End If
            If Language = "ENG" Then
                LabelN2.Text = "Max Frequency"
            Else
                LabelN2.Text = "最大周波数"
            End If
            LabelN2.Visible = True
            Num2Box.Visible = True
            vNum = MTFfrqMax
            If vNum = 0 Then
                Num2Box.Text = VB6.Format(vNum, "0.000000")
            ElseIf Math.Abs(vNum) >= 100000 Or Math.Abs(vNum) < 0.00001 Then
                Num2Box.Text = VB6.Format(vNum, "0.000000E+00")
            Else
                Num2Box.Text = VB6.Format(vNum, "#####0.000000")
            End If
            Num2Box.Text = VB6.Format(Num2Box.Text, "@@@@@@@@@@@@@@@@")
            If Language = "ENG" Then
                LabelN3.Text = "Frequency Interval"
            Else
                LabelN3.Text = "周波数間隔"
            End If
            LabelN3.Visible = True
            Num3Box.Visible = True
            vNum = MTFfrqInterval
            If vNum = 0 Then
                Num3Box.Text = VB6.Format(vNum, "0.000000")
            ElseIf Math.Abs(vNum) >= 100000 Or Math.Abs(vNum) < 0.00001 Then
                Num3Box.Text = VB6.Format(vNum, "0.000000E+00")
            Else
                Num3Box.Text = VB6.Format(vNum, "#####0.000000")
            End If
            Num3Box.Text = VB6.Format(Num3Box.Text, "@@@@@@@@@@@@@@@@")
            ' The grid frame caption is the same whichever FftDirectFlag value is set, in both
            ' languages.
            FFTgridFrame.Visible = True
            If Language = "ENG" Then
                If FftDirectFlag = 0 Then
                    FFTgridFrame.Text = "Aperture Grid Size"
                Else
                    FFTgridFrame.Text = "Aperture Grid Size"
                End If
            Else
                If FftDirectFlag = 0 Then
                    FFTgridFrame.Text = "開口グリッドサイズ"
                Else
                    FFTgridFrame.Text = "開口グリッドサイズ"
                End If
            End If
            ' The captions are the same as in mode 51, but here the direct-integral case checks
            ' button 2 instead of button 1.
            If FftDirectFlag = 0 Then '開口グリッドサイズFFTモード : 128,256
                OptionButton(3).Text = "128"
                OptionButton(4).Text = "256"
                OptionButton(1).Checked = True
                OptionButton(4).Visible = False
            Else    '開口グリッドサイズ直接積分モード:  96,128
                OptionButton(3).Text = "96"
                OptionButton(4).Text = "128"
                OptionButton(2).Checked = True
                OptionButton(4).Visible = True
            End If

            LabelA2.Visible = True
            If Language = "ENG" Then
                LabelA2.Text = "P-V OPD for D/G Switchover"
            Else
                LabelA2.Text = "D/G切替P-V OPD"
            End If
            Arg2Box.Visible = True
            ' The switchover box starts from PVopdLimDefault, not from PVopdLim as mode 61 uses,
            ' and IntensityPatch is zeroed afterwards, as in mode 51.
            vNum = PVopdLimDefault
            Arg2Box.Text = RSet(DEFINI.LenDot6format(vNum), 16)
            IntensityPatch = 0
        End If
        ' Puts the caret in the Y coordinate box with its text selected, so typing replaces the
        ' whole value, padding spaces included.
        RayObjY.Focus()
        RayObjY.SelectAll()
        ' This method never re-enables the main window. MIVIRO stays disabled until something else
        ' turns it back on. LensDrawG is only touched when LensDrawnFlag is 1.
        My.Forms.MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then My.Forms.LensDrawG.Enabled = False
    End Sub
End Class
